Imports ElectricUI

''' <summary>
''' Turns game numbers into display text and values: ratings and prestige become strings of star
''' icon markup, facility levels become spend amounts, visit outcomes become recruit reply messages,
''' and numbers and colours become formatted strings. Each star and spend function picks its result
''' from an If/ElseIf ladder with one branch per value or band, so the ladders differ only in class
''' names, colour and the fallback for out-of-range input. The two visit reply functions read the
''' shared RecruitList and pick a line with RandomRange. ClearCardOrder writes the shared CardOrder
''' array, and BackupAndClean works through the database wrapper it is given. The remaining
''' functions work only from their arguments, and the file ends with MyState, a small subclass of
''' EuiApp.
''' </summary>
Module ModGlobals
    '--------------------
    '| GUI Subroutines  |
    '--------------------
    Function GetRatingTinyStarCode(ByVal iRating As Integer) As String
        ' sCode collects the icon markup chosen below and is handed back through the function name
        ' at the end.
        Dim sCode As String
        ' Every branch of the ladder, the Else included, overwrites sCode, so this starting value
        ' never reaches the caller.
        sCode = ""

        ' Each rating point is half a star: Int(iRating / 2) full stars, plus one half star when
        ' the rating is odd. Rating 7 gives Int(7 / 2) = 3 full stars and a half. Ratings are
        ' compared exactly, so only 1 to 10 get their own branch.
        If iRating = 10 Then
            ' Rating 10 is the top of the scale: five full stars and no half.
            sCode = "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i>"
        ElseIf iRating = 9 Then
            ' The half star is the same icon with an extra 'half' class, always placed last in the
            ' string.
            sCode = "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star half yellow tiny icon'></i>"
        ElseIf iRating = 8 Then
            ' Even ratings give full stars only and no empty placeholders, so rating 8 returns
            ' four icons and the string's length varies with the rating.
            sCode = "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i>"
        ElseIf iRating = 7 Then
            sCode = "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star half yellow tiny icon'></i>"
        ElseIf iRating = 6 Then
            ' Rating 6 gives three full stars and no half.
            sCode = "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i>"
        ElseIf iRating = 5 Then
            sCode = "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star half yellow tiny icon'></i>"
        ElseIf iRating = 4 Then
            sCode = "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i>"
        ElseIf iRating = 3 Then
            ' Rating 3 gives one full star and a half.
            sCode = "<i class='star yellow tiny icon'></i><i class='star half yellow tiny icon'></i>"
        ElseIf iRating = 2 Then
            ' Rating 2 is the lowest rating with a whole star, and ratings 1 and 2 differ only by
            ' the half class.
            sCode = "<i class='star yellow tiny icon'></i>"
        ElseIf iRating = 1 Then
            sCode = "<i class='star half yellow tiny icon'></i>"
        Else
            ' A rating of 0, a negative rating or one above 10 shows the same single half star as
            ' rating 1, so this function never returns a string without an icon.
            sCode = "<i class='star half yellow tiny icon'></i>"
        End If

        ' Assigning to the function name sets the return value, and nothing runs after it before
        ' End Function.
        GetRatingTinyStarCode = sCode

    End Function
    ''' <summary>
    ''' This uses the same half-star mapping as GetRatingTinyStarCode, but in blue.
    ''' </summary>
    Function GetRatingTinyStarCodeRec(ByVal iRating As Integer) As String
        ' As in the yellow version, exactly one branch replaces sCode before it is returned.
        Dim sCode As String
        sCode = ""

        ' The ladder repeats GetRatingTinyStarCode branch for branch with 'blue' in place of
        ' 'yellow', so a change to the rating scale must be made in both to keep the two displays
        ' in step.
        If iRating = 10 Then
            sCode = "<i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star blue tiny icon'></i>"
        ElseIf iRating = 9 Then
            ' Rating 9 in blue gives four full stars, then the half star last.
            sCode = "<i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star half blue tiny icon'></i>"
        ElseIf iRating = 8 Then
            sCode = "<i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star blue tiny icon'></i>"
        ElseIf iRating = 7 Then
            sCode = "<i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star half blue tiny icon'></i>"
        ElseIf iRating = 6 Then
            sCode = "<i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star blue tiny icon'></i>"
        ElseIf iRating = 5 Then
            sCode = "<i class='star blue tiny icon'></i><i class='star blue tiny icon'></i><i class='star half blue tiny icon'></i>"
        ElseIf iRating = 4 Then
            sCode = "<i class='star blue tiny icon'></i><i class='star blue tiny icon'></i>"
        ElseIf iRating = 3 Then
            sCode = "<i class='star blue tiny icon'></i><i class='star half blue tiny icon'></i>"
        ElseIf iRating = 2 Then
            sCode = "<i class='star blue tiny icon'></i>"
        ElseIf iRating = 1 Then
            ' Rating 1 and the Else share this markup, so a single blue half star can mean a
            ' rating of 1 or a rating out of range.
            sCode = "<i class='star half blue tiny icon'></i>"
        Else
            ' Out-of-range ratings fall back to one blue half star, the same fallback the yellow
            ' version uses.
            sCode = "<i class='star half blue tiny icon'></i>"
        End If

        ' The result is plain markup with no surrounding element, so the caller decides where it
        ' is placed.
        GetRatingTinyStarCodeRec = sCode
    End Function
    ''' <summary>
    ''' This uses the same half-star scale with big icons. sColor goes as is into a single-quoted
    ''' inline style, so it should be a plain CSS colour value such as "#1E90FF".
    ''' </summary>
    Function GetPCRatingStarCode(ByVal iRating As Integer, ByVal sColor As String) As String
        ' One branch below sets sCode. sColor is copied into every icon, so rating 10 repeats it
        ' five times.
        Dim sCode As String
        sCode = ""

        ' Only the 'big' size class and the inline colour differ from the tiny ladders. The
        ' counting rule is the same, so rating 6 gives three big full stars.
        If iRating = 10 Then
            sCode = "<i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 9 Then
            ' Rating 9 writes sColor into five style attributes: four on full icons and one on the
            ' half icon.
            sCode = "<i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star half big icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 8 Then
            sCode = "<i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 7 Then
            sCode = "<i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star half big icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 6 Then
            sCode = "<i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 5 Then
            sCode = "<i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i><i class='star half big icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 4 Then
            sCode = "<i class='star big icon' style='color:" & sColor & "'></i><i class='star big icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 3 Then
            sCode = "<i class='star big icon' style='color:" & sColor & "'></i><i class='star half big icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 2 Then
            ' Rating 2 gives one big full star with no half.
            sCode = "<i class='star big icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 1 Then
            ' Rating 1 gives a single half star, and the Else below returns the same markup.
            sCode = "<i class='star half big icon' style='color:" & sColor & "'></i>"
        Else
            ' Unlike GetPCRatingStarCodeMed, any rating outside 1 to 10 still yields one half star
            ' here.
            sCode = "<i class='star half big icon' style='color:" & sColor & "'></i>"
        End If

        ' The colour text passes through unchanged, so whatever sColor holds appears verbatim
        ' inside each style attribute.
        GetPCRatingStarCode = sCode
    End Function
    ''' <summary>
    ''' This is the medium-size version of GetPCRatingStarCode, using the same scale and the same
    ''' sColor rule.
    ''' </summary>
    Function GetPCRatingStarCodeMed(ByVal iRating As Integer, ByVal sColor As String) As String
        Dim sCode As String
        sCode = ""

        ' The class list has no size word, unlike 'big' and 'tiny' in the other ladders. The full
        ' and half star counts otherwise follow the same rule as the other rating ladders.
        If iRating = 10 Then
            sCode = "<i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 9 Then
            ' The double space in "star half  icon" has no effect, because class lists split on
            ' whitespace.
            sCode = "<i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star half  icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 8 Then
            sCode = "<i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 7 Then
            ' Rating 7 gives three full stars and a half, with single spaces in the class list.
            sCode = "<i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star half icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 6 Then
            sCode = "<i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 5 Then
            sCode = "<i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i><i class='star half icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 4 Then
            sCode = "<i class='star icon' style='color:" & sColor & "'></i><i class='star icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 3 Then
            sCode = "<i class='star icon' style='color:" & sColor & "'></i><i class='star half icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 2 Then
            sCode = "<i class='star icon' style='color:" & sColor & "'></i>"
        ElseIf iRating = 1 Then
            ' Rating 1 is a lone half star, written with the same double space as rating 9.
            sCode = "<i class='star half  icon' style='color:" & sColor & "'></i>"
        Else
            ' This is the only rating ladder with no icon for out-of-range input. Ratings of 0,
            ' negatives and ratings above 10 all give an empty string, so nothing is drawn for
            ' them.
            sCode = ""
        End If

        ' A caller that needs at least one icon must keep iRating within 1 to 10 for this version.
        GetPCRatingStarCodeMed = sCode
    End Function
    ''' <summary>
    ''' Prestige is banded in steps of 10, with each band adding half a star. For example, 65 falls
    ''' in the 60 band and shows three and a half stars. Values of 100 or more still show five.
    ''' </summary>
    Function GetPrestigeStarCode(ByVal iRating As Integer) As String
        ' Exactly one band below sets sCode, since the final Else covers every value the ElseIf
        ' tests miss.
        Dim sCode As String
        sCode = ""
        ' The tests run from the top with >=, so each value takes the first band whose floor it
        ' reaches: 89 gets four and a half stars, and 90 gets five.
        If iRating >= 90 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating >= 80 Then
            ' Prestige of 80 to 89 gives four and a half stars.
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating >= 70 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating >= 60 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating >= 50 Then
            ' Prestige of 50 to 59 gives three full stars, the middle of the scale.
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating >= 40 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating >= 30 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating >= 20 Then
            sCode = "<i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating >= 10 Then
            ' Prestige of 10 to 19 gives one full star, the lowest band with a whole star.
            sCode = "<i class='star yellow icon'></i>"
        ElseIf iRating >= 0 Then
            ' Prestige of 0 to 9 gives a single half star.
            sCode = "<i class='star half yellow icon'></i>"
        Else
            ' Negative prestige shows the same half star as 0 to 9, so the two cannot be told
            ' apart in this display.
            sCode = "<i class='star half yellow icon'></i>"
        End If

        ' The result has between one and five icons for any integer input.
        GetPrestigeStarCode = sCode
    End Function
    ''' <summary>
    ''' These are small-icon prestige stars with the same bands as GetPrestigeStarCode, but a
    ''' negative prestige gives an empty string.
    ''' </summary>
    Function GetPrestigeSmallStarCode(ByVal iRating As Integer) As String
        Dim sCode As String
        sCode = ""
        ' A prestige of 100 or more still lands in this top band of five small stars.
        If iRating >= 90 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating >= 80 Then
            ' A prestige of 85 falls in the 80 band and gives four small full stars and a small
            ' half star.
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating >= 70 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating >= 60 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating >= 50 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating >= 40 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating >= 30 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating >= 20 Then
            ' Prestige of 20 to 29 gives one small full star and a small half star.
            sCode = "<i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating >= 10 Then
            sCode = "<i class='star yellow small icon'></i>"
        ElseIf iRating >= 0 Then
            ' Prestige of 0 to 9 still shows one half star, so a prestige of exactly 0 is visible
            ' while -1 is not.
            sCode = "<i class='star half yellow small icon'></i>"
        Else
            sCode = ""
        End If

        ' For a negative prestige, callers get no markup from this version but one half star from
        ' the larger version.
        GetPrestigeSmallStarCode = sCode
    End Function
    ''' <summary>
    ''' Levels 1 to 12 map to a rising spend, from 5000 up to 150000. Any other level, including 0,
    ''' negatives and 13 or above, returns 3000, which is below level 1.
    ''' </summary>
    Function GetFacilitySpend(ByVal iLevel As Integer) As Integer
        ' Exactly one branch assigns iSpend, the Else included.
        Dim iSpend As Integer
        ' Levels are matched exactly from 12 down. The steps widen as the level rises: 2500 from
        ' level 1 to 2, 10000 from 5 to 6, and 25000 for each step from level 9 to 12.
        If iLevel = 12 Then
            ' Level 12 is the highest level with its own branch, so level 13 or more drops to the
            ' Else.
            iSpend = 150000
        ElseIf iLevel = 11 Then
            iSpend = 125000
        ElseIf iLevel = 10 Then
            iSpend = 100000
        ElseIf iLevel = 9 Then
            iSpend = 75000
        ElseIf iLevel = 8 Then
            iSpend = 60000
        ElseIf iLevel = 7 Then
            iSpend = 45000
        ElseIf iLevel = 6 Then
            iSpend = 35000
        ElseIf iLevel = 5 Then
            ' Level 5 returns 25000, a jump of 10000 from level 4's 15000.
            iSpend = 25000
        ElseIf iLevel = 4 Then
            iSpend = 15000
        ElseIf iLevel = 3 Then
            iSpend = 10000
        ElseIf iLevel = 2 Then
            iSpend = 7500
        ElseIf iLevel = 1 Then
            ' Level 1 is the lowest level that is matched.
            iSpend = 5000
        Else
            ' The fallback of 3000 sits below level 1's 5000, so an out-of-range level still gives
            ' a positive spend rather than 0.
            iSpend = 3000
        End If
        ' The function reads no shared state, so the same level always gives the same spend.
        GetFacilitySpend = iSpend
    End Function
    ''' <summary>
    ''' This builds a random recruit reply after a campus visit, with its tone set by
    ''' iTotalPossible, then appends a link to the recruit.
    ''' </summary>
    Function GetCampusVisitText(ByVal iTotalPossible As Integer, ByVal iRID As Integer) As String
        ' sReturn only receives the finished sMessage just before the function returns.
        Dim sReturn As String
        Dim iRandom As Integer
        ' sMessage starts with the greeting, gains one line from the chosen tier and ends with the
        ' recruit link.
        Dim sMessage As String
        sReturn = ""
        ' Each tier has exactly ten lines keyed on 1 to 10. A value outside that range leaves only
        ' "Coach - " before the signature.
        iRandom = RandomRange(1, 10)
        ' Every tier of the campus reply appends to this greeting, so every campus reply begins
        ' with it.
        sMessage = "Coach - "
        ' Cutoffs 40, 20, 10 and 0 are checked from the top down, so a total of exactly 40 gets
        ' the warmest replies. The final ElseIf takes everything below 0, so no integer falls
        ' through.
        If iTotalPossible >= 40 Then
            ' Each line is its own If rather than part of an ElseIf chain, so all ten tests run.
            ' iRandom holds one value, so at most one line is appended.
            If iRandom = 1 Then sMessage = sMessage & "Wanted to let you know that I had an awesome time on my visit. I could definitely see myself on that campus."
            If iRandom = 2 Then sMessage = sMessage & "Had the best time visiting the campus! Totally picturing myself there."
            If iRandom = 3 Then sMessage = sMessage & "Wanted to share that my visit was amazing. I can totally see myself at your school."
            If iRandom = 4 Then sMessage = sMessage & "Just had to tell you that the campus visit was unreal! I definitely can picture myself there."
            If iRandom = 5 Then sMessage = sMessage & "Had to drop you a quick message to say the visit was incredible! I am seriously considering that campus."
            If iRandom = 6 Then sMessage = sMessage & "Guess what? The campus visit was awesome! I can totally see myself fitting in there."
            If iRandom = 7 Then sMessage = sMessage & "Wanted to give you a quick update - the visit was very cool. I can totally imagine myself being part of that campus."
            If iRandom = 8 Then sMessage = sMessage & "Had to share my excitement with you. The visit was incredible! I can definitely see myself on campus."
            If iRandom = 9 Then sMessage = sMessage & "Had an amazing time on the campus visit. Your school could be the place for me."
            If iRandom = 10 Then sMessage = sMessage & "Wanted to just take a minute and say the campus visit was fantastic! I could definitely see being on that campus in the future."
        ElseIf iTotalPossible >= 20 Then
            If iRandom = 1 Then sMessage = sMessage & "Had a pretty good time on the visit! It was nice, and I can see myself considering that campus."
            If iRandom = 2 Then sMessage = sMessage & "Just wanted to share that the visit was good! It was nice, and I could see myself there."
            If iRandom = 3 Then sMessage = sMessage & "The campus visit was decent – had a good time and can see myself thinking about it more."
            If iRandom = 4 Then sMessage = sMessage & "Had a good time on the visit, you know? It was nice, and I can see myself possibly fitting in."
            If iRandom = 5 Then sMessage = sMessage & "Just letting you know, the visit was alright. It was good, and I'm thinking about the campus."
            If iRandom = 6 Then sMessage = sMessage & "The visit was pretty cool – had a good time and can see myself thinking about it more seriously."
            If iRandom = 7 Then sMessage = sMessage & "Wanted to tell you the visit was nice! Had a good time and could see myself considering it."
            If iRandom = 8 Then sMessage = sMessage & "Just sharing that the visit was decent. I had a good time, and I can see myself possibly being there."
            If iRandom = 9 Then sMessage = sMessage & "Had a good time on the visit. It was nice, and I'm considering it for my next home."
            If iRandom = 10 Then sMessage = sMessage & "The visit was pretty cool. Had a good time, and I can see myself thinking about it more."
        ElseIf iTotalPossible >= 10 Then
            If iRandom = 1 Then sMessage = sMessage & "Just wanted to let you know, the visit was okay. It was fine, and I will be thinking about my decision in the days to come."
            If iRandom = 2 Then sMessage = sMessage & "The visit was decent, you know? I am considering it but I will not be making up my mind about it until later."
            If iRandom = 3 Then sMessage = sMessage & "Had an okay time on the visit. It was alright, and I will be thinking about my next move."
            If iRandom = 4 Then sMessage = sMessage & "The visit was so-so, but not bad. It was alright, and I will be making up my mind in the future"
            If iRandom = 5 Then sMessage = sMessage & "Just sharing – the visit was okay. Nothing extraordinary but I will keep it in mind for my decision later on."
            If iRandom = 6 Then sMessage = sMessage & "Had a decent time on the visit. I liked the campus fine and I will be making up my mind in the days ahead."
            If iRandom = 7 Then sMessage = sMessage & "Wanted to tell you, the visit was alright. Seemed like a nice place to be and I will keep that in mind."
            If iRandom = 8 Then sMessage = sMessage & "The visit was okay, nothing too special. It was fine and will keep it in consideration."
            If iRandom = 9 Then sMessage = sMessage & "Had an alright time on the visit. Thanks for inviting me to come check it out."
            If iRandom = 10 Then sMessage = sMessage & "Just letting you know, the visit was decent. I have a lot of options to consider still but I enjoyed myself."
        ElseIf iTotalPossible >= 0 Then
            If iRandom = 1 Then sMessage = sMessage & "Checked out the campus, and it was okay, not much to it, to be honest. Who knows, though; maybe it will grow on me."
            If iRandom = 2 Then sMessage = sMessage & "Just wanted to share about my visit. It was alright, not particularly exciting. Maybe things will look up if I give it more thought."
            If iRandom = 3 Then sMessage = sMessage & "Visited the campus, and it was okay, not the most memorable. Who knows, it might still end up on my radar."
            If iRandom = 4 Then sMessage = sMessage & "Thanks for the visit to the campus. The experience was fine. We will see, there might be something about it that clicks later on."
            If iRandom = 5 Then sMessage = sMessage & "Thanks for inviting me to campus. It was fine and who knows, maybe it will grow on me down the line."
            If iRandom = 6 Then sMessage = sMessage & "Appreciate the invitation to check out the campus. It was okay, not the most memorable."
            If iRandom = 7 Then sMessage = sMessage & "Thanks for the campus visit. It was alright, but nothing too thrilling."
            If iRandom = 8 Then sMessage = sMessage & "Just wanted to let you know about my campus visit. It was okay, not the most exciting."
            If iRandom = 9 Then sMessage = sMessage & "Appreciate the campus visit invite. It was alright, but not particularly noteworthy."
            If iRandom = 10 Then sMessage = sMessage & "Thanks for the campus visit invite. It was okay, not exactly thrilling."
        ElseIf iTotalPossible < 0 Then
            ' Negative totals give a polite refusal. Unlike the negative tier of GetHomeVisitText,
            ' the campus reply has no split on ParentInfluence.
            If iRandom = 1 Then sMessage = sMessage & "I appreciate the chance to visit the campus. It was not exactly my kind of place though. I do not see it as a likely fit for me."
            If iRandom = 2 Then sMessage = sMessage & "Wanted to express my gratitude for the opportunity to check out the campus. It was alright, but I do not envision it as a place I will likely end up."
            If iRandom = 3 Then sMessage = sMessage & "Thank you for allowing me to visit the campus. It was fine, but I am not entirely convinced it is the right place for me."
            If iRandom = 4 Then sMessage = sMessage & "Thanks for the chance to visit the campus. It was okay, but I do not think it is a place I am likely to choose."
            If iRandom = 5 Then sMessage = sMessage & "Appreciate the opportunity to tour the campus. It was alright, but honestly, I do not see it as a probable match for me."
            If iRandom = 6 Then sMessage = sMessage & "I am thankful for the invitation to visit the campus. It was okay, but I have my doubts about it being the right fit for me."
            If iRandom = 7 Then sMessage = sMessage & "Thank you for the opportunity to check out the campus. It was okay, but I cannot say I see it as a likely contender for my choice."
            If iRandom = 8 Then sMessage = sMessage & "Appreciate the chance to visit the campus. It was alright, but it is just not for me."
            If iRandom = 9 Then sMessage = sMessage & "Thanks for the invitation to tour the campus. It was okay, but I do not think it is where I am likely to end up."
            If iRandom = 10 Then sMessage = sMessage & "Just wanted to say I do not think your school is a fit for me. Thanks anyways for having me out."
        End If

        ' This adds the recruit's RecruitID and full name as a link. RecruitList must be assigned
        ' and iRID must resolve through Item, which is read three times.
        sMessage = sMessage & "<br><br><br><a recruitID=" & RecruitList.Item(iRID).RecruitID & " class='recruit-link'>" & RecruitList.Item(iRID).GetFirstName & " " & RecruitList.Item(iRID).GetLastName & "</a>"

        ' The link carries the recruit's RecruitID in a recruitID attribute, along with the
        ' recruit-link class, and has no href.
        sReturn = sMessage
        ' The function name carries the result, the same pattern the star ladders use.
        GetCampusVisitText = sReturn
    End Function
    ''' <summary>
    ''' This builds a random recruit reply after a home visit. Its tone is set by iTotalPossible,
    ''' and for negative totals also by the recruit's ParentInfluence.
    ''' </summary>
    Function GetHomeVisitText(ByVal iTotalPossible As Integer, ByVal iRID As Integer) As String
        ' As in GetCampusVisitText, sReturn is filled only at the end, from sMessage.
        Dim sReturn As String
        Dim iRandom As Integer
        Dim sMessage As String
        sReturn = ""

        ' Only values 1 to 10 pick a line in the first four tiers and in the recruit-led refusal.
        ' Any other value leaves just "Coach - " before the signature.
        iRandom = RandomRange(1, 10)
        ' The first four tiers and the recruit-led refusal append their line to this greeting.
        sMessage = "Coach - "

        ' The cutoffs here are 50, 25, 10 and 0, higher at the top than the campus visit's 40 and
        ' 20. They are checked from the top down, and the last ElseIf takes everything below 0, so
        ' every integer lands in exactly one tier.
        If iTotalPossible >= 50 Then
            ' Totals of 50 or more give the warmest replies. As in the campus version, each line
            ' is a separate If, and iRandom selects at most one.
            If iRandom = 1 Then sMessage = sMessage & "Just wanted to say your visit really impressed us! I'll be getting in touch soon. Excited about the possibility of hitting the court with you next season!"
            If iRandom = 2 Then sMessage = sMessage & "Quick note to let you know your visit stood out to us. Expect to hear from me soon. Maybe playing for you next season!"
            If iRandom = 3 Then sMessage = sMessage & "Was really impressed with your visit! Definitely made a strong case for your school and I could see playing for you in the future."
            If iRandom = 4 Then sMessage = sMessage & "Super visit! Really gave me a good feeling and definitely would consider playing for you."
            If iRandom = 5 Then sMessage = sMessage & "Your visit left a great impression on us! Hope to be part of the future of your school."
            If iRandom = 6 Then sMessage = sMessage & "Hey I really enjoyed having you visit my family. Everyone thought you were great and I think everyone could see me playing for you."
            If iRandom = 7 Then sMessage = sMessage & "My whole family thought you were really cool. Everyone is very excited about the possibility of me playing for you."
            If iRandom = 8 Then sMessage = sMessage & "You were one of the best coaches we have met. Thanks for the visit and hope to be part of your plans."
            If iRandom = 9 Then sMessage = sMessage & "I really enjoyed your visit. Definitely on my short list of people I would like to play for in the future as of right now."
            If iRandom = 10 Then sMessage = sMessage & "Had a really awesome time when you visited my family. We are all big fans now and hope to get the chance to play for you."
        ElseIf iTotalPossible >= 25 Then
            If iRandom = 1 Then sMessage = sMessage & "Thanks for the visit! It was really good – got a solid feel for the program."
            If iRandom = 2 Then sMessage = sMessage & "Had a great time during the visit! Everything went really well."
            If iRandom = 3 Then sMessage = sMessage & "Solid visit! Got a good sense of what the team and program are about."
            If iRandom = 4 Then sMessage = sMessage & "The visit was good – learned a lot and enjoyed the experience. Thanks for coming out to meet my family."
            If iRandom = 5 Then sMessage = sMessage & "Thanks for the visit! It was really positive, and I appreciate it. Definitely considering your school."
            If iRandom = 6 Then sMessage = sMessage & "Had a good time during the visit and my family liked you as well. I could see myself at your school."
            If iRandom = 7 Then sMessage = sMessage & "Solid visit overall - thanks for coming out! Feeling good about the program and team."
            If iRandom = 8 Then sMessage = sMessage & "Thanks for the visit! It was really informative and enjoyable. My family had good things to say about you."
            If iRandom = 9 Then sMessage = sMessage & "After you left we all talked about what a nice visit it was. I can definitely say I'm considering your school."
            If iRandom = 10 Then sMessage = sMessage & "Thank you for coming to visit. I enjoyed it and learned a lot about you and your program."
        ElseIf iTotalPossible >= 10 Then
            If iRandom = 1 Then sMessage = sMessage & "Thanks for the visit! It was good – got a decent feel for the program."
            If iRandom = 2 Then sMessage = sMessage & "Had a fine time during the visit! Everything went well."
            If iRandom = 3 Then sMessage = sMessage & "The visit was okay – learned some and enjoyed the experience. Lots to think about now."
            If iRandom = 4 Then sMessage = sMessage & "Thanks for the visit! It was a positive experience, and I appreciate it."
            If iRandom = 5 Then sMessage = sMessage & "Had an okay experience during your visit. I think I would enjoy playing for you."
            If iRandom = 6 Then sMessage = sMessage & "I appreciate you coming to visit. I am going to meet with more coaches but I thought you were ok."
            If iRandom = 7 Then sMessage = sMessage & "It was nice of you to visit my family. We're glad you came and I hope to learn more about your school."
            If iRandom = 8 Then sMessage = sMessage & "Just wanted to let you know I still have a lot of schools to consider but I thought your visit was okay."
            If iRandom = 9 Then sMessage = sMessage & "After visiting with you I'm not sold yet but I am at least considering your program."
            If iRandom = 10 Then sMessage = sMessage & "Visit was nice - thanks for coming. Maybe we will have a chance to talk more another time."
        ElseIf iTotalPossible >= 0 Then
            If iRandom = 1 Then sMessage = sMessage & "Had an okay time during the visit. Things went fine, I guess."
            If iRandom = 2 Then sMessage = sMessage & "The visit was decent. Got a bit of a sense of the team and program. Thanks for coming."
            If iRandom = 3 Then sMessage = sMessage & "Thanks for the visit. It was fine, and I appreciate it. Maybe we will talk some more?"
            If iRandom = 4 Then sMessage = sMessage & "My family was glad you came out. Not sure if it's the right school for me but I am undecided right now."
            If iRandom = 5 Then sMessage = sMessage & "Thank you for visiting. I have to say it didn't influence me one way or the other right now though."
            If iRandom = 6 Then sMessage = sMessage & "Just wanted to provide some quick feedback on your visit. It was okay. I have a lot of options to consider still though."
            If iRandom = 7 Then sMessage = sMessage & "Thanks for the visit. It was nice to learn about your program although I don't know if it is the right fit for me."
            If iRandom = 8 Then sMessage = sMessage & "Glad you came to visit. I don't know if I would want to play for your progam but it was nice to learn about it."
            If iRandom = 9 Then sMessage = sMessage & "Thanks for the info on the school. It was nice to meet you."
            If iRandom = 10 Then sMessage = sMessage & "Wanted to let you know the visit was okay. My family thought you were nice but not sure if your program is in my future."
        ElseIf iTotalPossible < 0 Then
            ' For a negative outcome, ParentInfluence below 4 gives the recruit's own refusal, and
            ' 4 or above gives a reply that puts it on the family.
            If RecruitList.Item(iRID).ParentInfluence < 4 Then
                ' There are ten refusals keyed 1 to 10, in the recruit's own voice, and each is
                ' appended after the greeting.
                If iRandom = 1 Then sMessage = sMessage & "I appreciate the visit and the chance to get to know the program better. However, I've decided to pursue different options. Thank you for your time and consideration."
                If iRandom = 2 Then sMessage = sMessage & "Thanks for the visit. It was nice to meet you but I don't see playing at your school in my future."
                If iRandom = 3 Then sMessage = sMessage & "I want to express my gratitude for the visit. It was informative, but I've decided it's not the right fit for me. Thank you for the opportunity."
                If iRandom = 4 Then sMessage = sMessage & "Thanks for the visit, but I've decided to explore other options. Appreciate it."
                If iRandom = 5 Then sMessage = sMessage & "Appreciate the visit, but after reflection, I've decided it's not the right fit. Thanks."
                If iRandom = 6 Then sMessage = sMessage & "Appreciate the insights from the visit, but I'm exploring other opportunities. Thanks."
                If iRandom = 7 Then sMessage = sMessage & "Grateful for the visit, but I've decided to pursue a different path. Thanks for understanding."
                If iRandom = 8 Then sMessage = sMessage & "Nice to meet you and appreciate the visit but your school isn't the one for me."
                If iRandom = 9 Then sMessage = sMessage & "Appreciate you coming to my house and letting me know more about your program but I think I will be going in another direction."
                If iRandom = 10 Then sMessage = sMessage & "Just wanted to let you know what you had to say didn't really hit home with me but thanks anyway."
            Else
                ' These family replies assign sMessage instead of appending to it, so they have no
                ' "Coach - " greeting. The random value splits 3/3/3/1 here (1 to 3, 4 to 6, 7 to
                ' 9, then 10 or above), so this branch always yields text.
                If iRandom <= 3 Then
                    ' The family refusals depend on iTotalPossible only through its being
                    ' negative, and iRandom alone picks among the four texts.
                    sMessage = "Thanks for coming to visit but my family is telling me your school isn't right for me so I guess I will keep looking."
                ElseIf iRandom <= 6 Then
                    sMessage = "Wanted to say thanks at least for taking the time to visit. My family thinks its best if I keep looking around though so probably would not be coming to your school."
                ElseIf iRandom <= 9 Then
                    sMessage = "The visit was nice and my family enjoyed it but after you left they told me I should think about a different school so I guess that is what I will be doing."
                Else
                    sMessage = "I was happy to meet you and liked what you had to say. I would give your school consideration but my family says I should look elsewhere so that is probably what will happen."
                End If
            End If
        End If

        ' The signature link is appended in every branch, including the family replies.
        ' RecruitList must be assigned and iRID must resolve through Item, which is read three
        ' times here.
        sMessage = sMessage & "<br><br><br><a recruitID=" & RecruitList.Item(iRID).RecruitID & " class='recruit-link'>" & RecruitList.Item(iRID).GetFirstName & " " & RecruitList.Item(iRID).GetLastName & "</a>"

        sReturn = sMessage
        GetHomeVisitText = sReturn
    End Function
    ''' <summary>
    ''' This sets every CardOrder slot from 1 to 1800 to 0.
    ''' </summary>
    Sub ClearCardOrder()
        ' iCounter runs from 1 to 1800 inclusive, which makes 1800 writes in all.
        Dim iCounter As Integer
        ' The loop starts at 1, so CardOrder(0) keeps its value. The array must already be
        ' dimensioned to at least 1800, or this throws.
        For iCounter = 1 To 1800
            ' Each slot from 1 to 1800 is written with 0. Nothing here resizes CardOrder, so any
            ' slots past 1800 keep their values.
            CardOrder(iCounter) = 0
        Next
    End Sub
    ''' <summary>
    ''' Moves each colour channel of an HTML colour a share of the way toward white, or toward black
    ''' when percent is negative, and returns an uppercase #RRGGBB string. A percent of 0 returns
    ''' the input's channels unchanged in that form, and 1 or -1 gives pure white or pure black.
    ''' </summary>
    Function LightenColor(ByVal sColor As String, ByVal percent As Double) As String
        ' FromHtml accepts HTML forms such as "#336699" or a colour name. Only R, G and B are
        ' read, so any alpha is not carried into the result.
        Dim c As System.Drawing.Color = System.Drawing.ColorTranslator.FromHtml(sColor)

        ' red is the target value for all three channels, not only R. At 255 each channel moves
        ' toward white, and at 0 (negative percent) toward black.
        Dim red As Integer = If(percent < 0, 0, 255)
        ' The sign only picks the direction, and the size is the share of the gap to close.
        ' Percent should stay within -1 to 1, since beyond that a channel leaves 0 to 255 and
        ' carries into the next channel's digits.
        Dim percentVal As Double = If(percent < 0, percent * -1, percent)

        ' Adding 16777216 (&H1000000) gives the hex string a leading 1, so a channel of 0 still
        ' prints two digits. Substring(1) then drops that 1. Example: "#336699" at 0.5 gives R
        ' 51+102=153, G 102+76=178 (Math.Round takes 76.5 to the even 76) and B 153+51=204, so the
        ' result is "#99B2CC".
        Return "#" & CInt(16777216 + (Math.Round((red - c.R) * percentVal) + c.R) * 65536 + (Math.Round((red - c.G) * percentVal) + c.G) * 256 + (Math.Round((red - c.B) * percentVal) + c.B)).ToString("X").Substring(1)
    End Function
    ''' <summary>
    ''' Turns an OLE colour number, passed as a string, into an uppercase #RRGGBB string.
    ''' </summary>
    Function ConvertHexColor(ByVal sColor As String) As String
        ' sColor is converted to an Integer for FromOle, so it must hold a number. OLE colours
        ' keep red in the low byte, so "255" gives "#FF0000" and "16711680" gives "#0000FF".
        Dim retVal As String = "#" & System.Drawing.ColorTranslator.FromOle(sColor).R.ToString("X2") & System.Drawing.ColorTranslator.FromOle(sColor).G.ToString("X2") & System.Drawing.ColorTranslator.FromOle(sColor).B.ToString("X2")
        ' FromOle runs three times on the same input, once per channel, so R, G and B all come
        ' from the same colour value.
        ConvertHexColor = retVal
    End Function
    ''' <summary>
    ''' Returns the number followed by its English ordinal suffix, such as "3rd", "42nd" or "111th".
    ''' </summary>
    Function addsuffix(ByVal num As Integer) As String
        ' For 0 no Case below matches, so suffix stays Nothing and the result is just "0".
        Dim suffix As String
        ' A negative number returns the literal text "Error" rather than throwing.
        If num < 0 Then
            Return "Error"
        ElseIf num < 20 Then
            ' Below 20 the values are listed one by one, which gives 11, 12 and 13 their "th"
            ' without the Mod test used for larger numbers.
            Select Case num
                Case 1
                    suffix = "st"
                Case 2
                    suffix = "nd"
                Case 3
                    suffix = "rd"
                ' The numbers 11 to 19 are listed with 4 to 10, so they take "th" and not the
                ' suffix of their last digit.
                Case 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19
                    suffix = "th"
            End Select
        Else
            ' Above 19 the last digit decides, so 21 gives "21st", except that endings 11, 12 and
            ' 13 take "th", so 111 gives "111th" and 112 gives "112th".
            Select Case If(num Mod 100 >= 11 AndAlso num Mod 100 <= 13, "0"c, Convert.ToString(num)(Convert.ToString(num).Length - 1))
                ' The Select compares a Char against one-character strings. Each Case matches the
                ' last digit, or the forced '0' for endings 11 to 13.
                Case "1"
                    suffix = "st"
                Case "2"
                    suffix = "nd"
                Case "3"
                    suffix = "rd"
                ' Endings 0 and 4 to 9, along with the forced '0', land here, so 100 gives "100th"
                ' and 213 gives "213th".
                Case Else
                    suffix = "th"
            End Select
        End If
        ' 1001 Mod 100 is 1, which is outside 11 to 13, so the last digit decides and the result
        ' is "1001st".
        Return Convert.ToString(num) & suffix
    End Function
    ''' <summary>
    ''' The database is copied through saveAs, and VACUUM runs on the handle that call returns. That
    ''' handle is closed and disposed here, but dbToBackUp itself is not closed.
    ''' </summary>
    Sub BackupAndClean(ByVal dbToBackUp As Au.DataAccess.SQLite, ByVal backupFileName As String)
        ' There is no Try block, so if saveAs or the vacuum throws, the lines after it do not run
        ' and the caller sees the exception.
        Dim db As Au.DataAccess.SQLite = dbToBackUp.saveAs(backupFileName, False)
        ' VACUUM rebuilds the file to reclaim free pages. SQLite refuses it inside an open
        ' transaction, and it needs spare disk room for a temporary copy while it runs.
        db.executeSQL("vacuum", Nothing)
        ' The connection is closed first and the wrapper is disposed second, both on the copy's
        ' handle only.
        db.Connection.Close()
        db.Dispose()
    End Sub
End Module

''' <summary>
''' MyState derives from ElectricUI.EuiApp and adds one public field.
''' </summary>
Public Class MyState : Inherits ElectricUI.EuiApp
    ''' <summary>
    ''' id is an Integer field that starts at 0 for each new instance.
    ''' </summary>
    Public id As Integer = 0
End Class
