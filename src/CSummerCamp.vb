' Runs the summer recruiting camps, scores what each camp tells the coaches, and schedules the
' regional camps. InitializeCamp maps the current GameDate to a camp type and calls RunCamp.
' RunCamp rates the attendees for every team that chose to visit, builds an HTML recap story,
' writes recap, watch-list and note records into each human coach's database, and then calls
' itself for the next national camp. The class fields iCampType and sStoryLine carry state between
' these calls. After the national chain ends, SetupRegionalCamps assigns recruits to regional camp
' types 4 through 8, and announcement emails for the next camp go to human coaches and the
' commissioner.
Imports EVVITO.modRatePlayers
Imports EVVITO.modAudio
Imports System.Windows.Forms
Imports ElectricUI.Au

Public Class CSummerCamp
''' <summary>
''' Recap HTML kept at class level so it survives the recursive RunCamp calls. The national branch
''' clears it only for type 1, so types 2, 3 and 9 append to it, and the type 9 email carries all
''' four recaps.
''' </summary>
Dim sStoryLine As String
''' <summary>
''' Current camp type, matched against each recruit's CampAttend and each team's GetCampVisit. It is
''' set by InitializeCamp, but RunCamp advances it during its recursion, so its value after RunCamp
''' can differ from the one InitializeCamp chose.
''' </summary>
Dim iCampType As Integer

''' <summary>
''' Entry point for a camp day. It runs the camp(s) for the current GameDate, moves the date
''' forward, and for types 9, 7 and 5 sends announcements for the next camp. Types 8, 6 and 4 only
''' run and advance.
''' </summary>
Sub InitializeCamp()
Dim params As New List(Of DataAccess.insertParameterSQLite)

' Fixed GameDate to camp type mapping, for example 68 maps to 8 and 89 maps to 4. Any other date
' leaves iCampType holding whatever value it had before, so RunCamp would run that camp again.
If League.GameDate = 65 Then
iCampType = 1
ElseIf League.GameDate = 68 Then
iCampType = 8
ElseIf League.GameDate = 72 Then
iCampType = 7
ElseIf League.GameDate = 75 Then
iCampType = 6
ElseIf League.GameDate = 86 Then
iCampType = 5
ElseIf League.GameDate = 89 Then
iCampType = 4
End If

' RunCamp may change iCampType. Starting from 1 it recurses through 2 and 3 and finishes with
' iCampType = 9, which is why the type 9 block below is reached after the date-65 camp.
RunCamp

' The date moves forward only after RunCamp has dated its emails and notes from the unadvanced
' League.GameDate.
AdvanceDate(2) ' run the camp and then up the date past the camp date

Dim iCoachID As Integer
Dim sSQL As String
Dim sMessage As String


' Reached only when RunCamp's recursion has ended on type 9, which means the national camps have
' all run. The regional camps are set up here, and coaches are told about the first of them.
If iCampType = 9 Then 'NCAA camps

' This second step adds one more day on top of the two added above.
AdvanceDate(1) ' advance the date to move it off of the final PCS date.
' Resets every recruit's CampAttend and then gives regional types 4 to 8. It has to run after
' RunCamp, because RunCamp selects attendees by the old CampAttend values.
SetupRegionalCamps ' assign recruits to the regional camps
'set-up the email
For iCoachID = 1 To CoachList.Count

    ' Only human coaches get the announcement. The CoachList index runs from 1 to Count, so
    ' CoachList is treated as 1-based.
    If CoachList(iCoachID).IsHuman = True Then
        ' A coach with a team gets the longer message signed with the school name. A coach without
        ' a team (TeamID 0 or less) gets the short one, since there is no TeamList entry to name.
        If CoachList(iCoachID).TeamID > 0 Then
            sMessage = "Coach - the Western regional camp begins today. If your have elected to travel to this camp you will see scouted ability grades when looking at the card of a recruit who was at this camp. To run the camp click the advance button in the left side menu.<br><br><br>Athletic Director<br>" & TeamList(CoachList(iCoachID).TeamID).GetSchoolName

        Else
            sMessage = "Coach - the Western regional camp begins today. To run the camp click the advance button in the left side menu."
        End If


        'send to the coaches email if this is multiplayer otherwise do not send the email. System.Listener object does this.
        params = New List(Of DataAccess.insertParameterSQLite)
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Las Vegas Revue"})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMessage})
        ' Subject and Day match the next camp: InitializeCamp maps GameDate 68 to type 8, and
        ' RunCamp names type 8 with this same subject string.
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = 68})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList(iCoachID).CoachID})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList(iCoachID).TeamID})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "camprun"})

        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
        ' Each coach's mail goes into that coach's own database, chosen from g_ownerDB by CoachID.
        ' The commissioner copy below goes to g_commishDB instead.
        g_ownerDB(CoachList(iCoachID).CoachID).preparedInsert(sSQL, params, Nothing)
        ' The alert sound plays only when the recipient is the coach loaded in this session.
        If CoachList(iCoachID).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")

    End If
Next iCoachID

'setup the commish email
sMessage = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office unless you are not the coach of any team.<br><br>To run this camp click the advance button in the left side menu."

' The commissioner copy is sent once per announcement, with CoachID and TeamID set to 0 so it is
' not tied to any coach or team.
params = New List(Of DataAccess.insertParameterSQLite)
params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Las Vegas Revue"})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMessage})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = 68})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "camprun"})

sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
g_commishDB.preparedInsert(sSQL, params, Nothing)
' Return skips the type 7 and type 5 checks, though iCampType is already 9 here and they could not
' match anyway.
Return
End If

' Follows the type 7 camp (GameDate 72). The announcement is dated 75 and named for type 6, the
' camp InitializeCamp runs at 75.
If iCampType = 7 Then

' Same extra day as in the type 9 block. No regional reassignment happens here, so the assignments
' made after the national camps stay in force.
AdvanceDate(1) ' advance the date to move it off of the final PCS date.
For iCoachID = 1 To CoachList.Count

    If CoachList(iCoachID).IsHuman = True Then
        If CoachList(iCoachID).TeamID > 0 Then
            sMessage = "Coach - the Midwest regional camp begins today. If your have elected to travel to this camp you will see scouted ability grades when looking at the card of a recruit who was at this camp. To run the camp click the advance button in the left side menu.<br><br><br>Athletic Director<br>" & TeamList(CoachList(iCoachID).TeamID).GetSchoolName

        Else
            sMessage = "Coach - the Midwest regional camp begins today. To run the camp click the advance button in the left side menu."
        End If


        'send to the coaches email if this is multiplayer otherwise do not send the email. System.Listener object does this.
        params = New List(Of DataAccess.insertParameterSQLite)
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Chicago Prep Revue"})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMessage})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = 75})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList(iCoachID).CoachID})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList(iCoachID).TeamID})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "camprun"})

        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
        g_ownerDB(CoachList(iCoachID).CoachID).preparedInsert(sSQL, params, Nothing)
        If CoachList(iCoachID).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")

    End If
Next iCoachID

'setup the commish email
sMessage = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office unless you are not the coach of any team.<br><br>To run this camp click the advance button in the left side menu."

params = New List(Of DataAccess.insertParameterSQLite)
params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Chicago Prep Revue"})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMessage})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = 75})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "camprun"})

sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
g_commishDB.preparedInsert(sSQL, params, Nothing)
Return
End If

' Follows the type 5 camp (GameDate 86). The announcement is dated 89 and uses the type 4 camp
' name, matching InitializeCamp's 89 to type 4 mapping.
If iCampType = 5 Then

AdvanceDate(1) ' advance the date to move it off of the final PCS date.
For iCoachID = 1 To CoachList.Count

    If CoachList(iCoachID).IsHuman = True Then
        If CoachList(iCoachID).TeamID > 0 Then
            sMessage = "Coach - the Atlantic East regional camp begins today. If your have elected to travel to this camp you will see scouted ability grades when looking at the card of a recruit who was at this camp. To run the camp click the advance button in the left side menu.<br><br><br>Athletic Director<br>" & TeamList(CoachList(iCoachID).TeamID).GetSchoolName

        Else
            sMessage = "Coach - the Atlantic East regional camp begins today. To run the camp click the advance button in the left side menu."
        End If


        'send to the coaches email if this is multiplayer otherwise do not send the email. System.Listener object does this.
        params = New List(Of DataAccess.insertParameterSQLite)
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Big Apple Showcase"})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMessage})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = 89})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList(iCoachID).CoachID})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList(iCoachID).TeamID})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "camprun"})

        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
        g_ownerDB(CoachList(iCoachID).CoachID).preparedInsert(sSQL, params, Nothing)
        If CoachList(iCoachID).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")

    End If
Next iCoachID

'setup the commish email
sMessage = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office unless you are not the coach of any team.<br><br>To run this camp click the advance button in the left side menu."

params = New List(Of DataAccess.insertParameterSQLite)
params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Big Apple Showcase"})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMessage})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = 89})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})
params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "camprun"})

sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
' This last block has no Return, and the Sub ends right after it.
g_commishDB.preparedInsert(sSQL, params, Nothing)

End If

End Sub


''' <summary>
''' Processes one camp and then, for the national types, recurses to the next one. The order is
''' rating visiting teams, building the recap and sending it, then the watch-list notes and emails,
''' and finally recursion. Every database write uses League.GameDate before InitializeCamp advances
''' it.
''' </summary>
Private Sub RunCamp()

' Fixed slots 1 to 200, with slot 0 unused. A camp with more than 200 attendees would index past
' the array, and unfilled slots stay 0.
Dim iCampAttend(200) As Integer 'the array of recruits at this particular camp
Dim iCounter As Integer 'counter for the camp attend array
Dim iHCAttend As Integer 'the number of recruits loaded for the camp recap
Dim iAttendID(200) As Integer 'the recruits at the camp, sorted by last name for the recap
Dim sTempNames(200) As String 'the last names of the recruits at the camp
Dim sSwapName As String 'temp for swapping last names

Dim lRecruit As Integer 'loop counter
Dim lCoach As Integer 'loop counter for the team
Dim iCoachID As Integer

' Slots 1 to 5 hold RecruitList indexes in descending Credits order. iHCValue keeps the matching
' credit values in parallel.
Dim iHighCredit(5) As Integer 'array of recruits with the highest no. of credits for attending the camp and/or playing well at the camp
Dim iHCValue(5) As Integer 'amount of credits for the recruits array


Dim i As Integer
Dim k As Integer
Dim l As Integer
Dim m As Integer
Dim n As Integer
Dim iWatchCreditsHold As Integer
Dim sMessage As String
Dim sSpotlight As String
Dim iMVPLoop As Integer
Dim iTempID As Integer
Dim sTMessage As String 'the body of the email
Dim bRecruitFound As Boolean 'if we found a recruit on the watch list set to true

Dim sSQL As String
Dim params As New List(Of DataAccess.insertParameterSQLite)

'figure out which camp is currently running by the iCampType
Dim sCampName As String = ""
' Display name for each camp type. It is used in recap text, email subjects and watch-list notes.
' A type outside 1 to 9 leaves the name empty.
If iCampType = 1 Then
    sCampName = "Indy Elite Camp"
ElseIf iCampType = 2 Then
    sCampName = "East Coast Jam"
ElseIf iCampType = 3 Then
    sCampName = "Georgia Superstar Camp"
ElseIf iCampType = 4 Then
    sCampName = "Big Apple Showcase"
ElseIf iCampType = 5 Then
    sCampName = "Memphis Hoops Summit"
ElseIf iCampType = 6 Then
    sCampName = "Chicago Prep Revue"
ElseIf iCampType = 7 Then
    sCampName = "Houston Classic"
ElseIf iCampType = 8 Then
    sCampName = "Las Vegas Revue"
ElseIf iCampType = 9 Then
    sCampName = "JUCO Jamboree"
End If

'load the recruits at the camp into an array
iCounter = 0
' Collects the RecruitList indexes whose CampAttend equals the current type. iCounter ends as the
' attendee count, which the type 9 rating loop uses as its bound.
For lRecruit = 1 To RecruitList.Count
    If RecruitList(lRecruit).CampAttend = iCampType Then
        iCounter += 1
        iCampAttend(iCounter) = lRecruit
    End If
Next lRecruit


'next we do the coach ratings
'check to see if the coach wants to attend the camp (Within their team object) then do camp scout.
For lCoach = 1 To TeamList.Count
    ' Rating is done only for teams that chose to visit this camp. RateRecruit receives the team
    ' and the recruit index, and the True argument is passed for every camp type.
    If TeamList(lCoach).GetCampVisit(iCampType) = True Then
        If iCampType <> 3 And iCampType <> 9 Then 'regular camps session 1 attendees
            ' Regular camps rate the first 100 slots of the attendee array. Slots past iCounter
            ' hold 0, and PSDoevents runs before RateRecruit whenever a slot is 0.
            For lRecruit = 1 To 100
                If iCampAttend(lRecruit) = 0 Then PSDoevents
                RateRecruit(TeamList(lCoach).TeamID, iCampAttend(lRecruit), True)
            Next lRecruit
        ElseIf iCampType = 3 Then 'only one session for Georgia so get all attendees
            ' Type 3 goes over all 200 slots, including any slots past the attendee count.
            For lRecruit = 1 To 200
                RateRecruit(TeamList(lCoach).TeamID, iCampAttend(lRecruit), True)
            Next lRecruit
        ElseIf iCampType = 9 Then 'NCAA camps
            ' Type 9 is bounded by the real attendee count, so only filled slots are rated.
            For lRecruit = 1 To iCounter 'iCounter holds the count of how many recruits are in this camp
                RateRecruit(TeamList(lCoach).TeamID, iCampAttend(lRecruit), True)
            Next

        End If
    End If
Next lCoach

'Build the story line for the camp website post and email....
'First check to see if it is an NCAA camp. They are in smaller groups by region. STory will be short in those cases.

If iCampType <= 3 Or iCampType = 9 Then
    'this is an NCAA camp so we will do the past story lines here....

    If iCampType = 1 Then sStoryLine = "" 'don't clear the string if its a DCI camp

    'set the high credit scores to zero and set the loop limit
    For l = 1 To 5
        ' The top-five table is reset for each camp, because the recursive calls reuse the same
        ' logic with new attendees.
        iHighCredit(l) = 0
        iHCValue(l) = 0
    Next l

    'load the high credit values
    iHCAttend = 0
    ' A single pass over RecruitList does three things: it counts attendees, fills the name arrays
    ' for sorting, and keeps the five best Credits by insertion.
    For l = 1 To RecruitList.Count
        If RecruitList(l).CampAttend = iCampType Then
            iHCAttend += 1
            iAttendID(iHCAttend) = l
            sTempNames(iHCAttend) = RecruitList(l).GetLastName
            ' Insertion into the top five. For example, with values 50,40,30,0,0 and a newcomer at
            ' 45: m=1 fails, m=2 succeeds, slots 5..3 shift down to give 50,40,40,30,0, then slot
            ' 2 takes 45 to give 50,45,40,30,0. Because the test is strictly greater, a tie ranks
            ' behind the recruit scanned earlier.
            For m = 1 To 5
                If RecruitList(l).Credits > iHCValue(m) Then
                    n = m + 1
                    ' The shift runs from slot 5 backward so that no value is overwritten before
                    ' it has been copied. The old fifth entry drops out.
                    For k = 5 To n Step -1
                        iHighCredit(k) = iHighCredit(k - 1)
                        iHCValue(k) = iHCValue(k - 1)
                    Next k
                    iHighCredit(m) = l
                    iHCValue(m) = RecruitList(l).Credits
                    ' Setting m to 5 makes Next m leave the loop, so a recruit is inserted at most
                    ' once.
                    m = 5
                End If
            Next m
        End If
    Next l
    'sort the recruits by last name
    For m = 1 To iHCAttend
        ' Bubble sort by last name using VB string comparison. iAttendID is swapped together with
        ' sTempNames so each name keeps its recruit. It makes iHCAttend passes, which is enough
        ' for any order.
        For l = 1 To iHCAttend - 1
            If sTempNames(l) > sTempNames(l + 1) Then
                sSwapName = sTempNames(l)
                sTempNames(l) = sTempNames(l + 1)
                sTempNames(l + 1) = sSwapName
                iTempID = iAttendID(l)
                iAttendID(l) = iAttendID(l + 1)
                iAttendID(l + 1) = iTempID
            End If
        Next l
    Next m

    ' The MVP is iHighCredit(1), the top credit holder. The text is appended to sStoryLine, which
    ' type 1 cleared earlier and which types 2, 3 and 9 extend.
    sStoryLine = sStoryLine & "WSSN was live at the " & sCampName & " to provide this quick recap of the camp. " & ConvertPosition(RecruitList(iHighCredit(1)).Position) & " " & RecruitList(iHighCredit(1)).GetFirstName & " " & RecruitList(iHighCredit(1)).GetLastName & " from " & RecruitList(iHighCredit(1)).GetHomeTown & ", " & RecruitList(iHighCredit(1)).GetHomeState & " outperformed the rest of the field and took home Camp MVP honors in addition to being named to the all-camp team.<br><br> The all-camp honors went to<br>-------------------------------------------------<br>"

    For iMVPLoop = 1 To 5

        With RecruitList(iHighCredit(iMVPLoop))
            ' Each recruit appears as an anchor carrying a recruitID attribute and the
            ' recruit-link class, so the email viewer can link to that recruit. The line also
            ' shows position, name and hometown.
            sStoryLine = sStoryLine & "<a recruitID=" & .RecruitID & " class='recruit-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> (" & .GetHomeTown & ", " & .GetHomeState & ")<br>"
        End With

    Next iMVPLoop

    sStoryLine = sStoryLine & "<br><br>Here is the full list of recruits that attended the " & sCampName & "<br>-------------------------------------------------<br>"
    ' This is the complete attendee list in last-name order, unlike the credit-ordered all-camp
    ' list above.
    For iMVPLoop = 1 To iHCAttend
        With RecruitList(iAttendID(iMVPLoop))
            sStoryLine = sStoryLine & "<a recruitID=" & .RecruitID & " class='recruit-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> (" & .GetHomeTown & ", " & .GetHomeState & ")<br>"
        End With
    Next iMVPLoop

    ' Separator before the next camp's recap is appended by the following recursive call.
    sStoryLine &= "<br><br>"

    ' In the national branch only type 9 sends an email, so one message holds the combined recaps
    ' of types 1, 2, 3 and 9.
    If iCampType = 9 Then
        For iCoachID = 1 To TeamList.Count
            ' Only the lead coach, GetCoachID(1), of a human-owned team receives the national
            ' recap, and only if that coach is human.
            If TeamList(iCoachID).HumanOwned = True And CoachList(TeamList(iCoachID).GetCoachID(1)).IsHuman = True Then

                params = New List(Of DataAccess.insertParameterSQLite)
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "WSSN"})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "National Camps Recap"})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sStoryLine})
                ' Dated one day after the current GameDate.
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(iCoachID).GetCoachID(1)).CoachID})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(iCoachID).GetCoachID(1)).TeamID})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "campreport"})

                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList(TeamList(iCoachID).GetCoachID(1)).CoachID).preparedInsert(sSQL, params, Nothing)
                If CoachList(TeamList(iCoachID).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")

            End If
        Next iCoachID

    End If 'if a NCAA camp

ElseIf iCampType >= 4 Then 'everything in this branch is for all other camps.
    'If it is a non-NCAA camp then there will be a story around the whole country being in attendance here....

    sStoryLine = ""
    'set the high credit scores to zero and set the loop limit
    For l = 1 To 5
        iHighCredit(l) = 0
        iHCValue(l) = 0
    Next l

    'load the high credit values
    iHCAttend = 0
    ' Same top-five and name-sort steps as in the national branch. Here sStoryLine has already
    ' been cleared, so each regional recap stands on its own.
    For l = 1 To RecruitList.Count
        If RecruitList(l).CampAttend = iCampType Then
            iHCAttend += 1
            iAttendID(iHCAttend) = l
            sTempNames(iHCAttend) = RecruitList(l).GetLastName
            For m = 1 To 5
                If RecruitList(l).Credits > iHCValue(m) Then
                    n = m + 1
                    For k = 5 To n Step -1
                        iHighCredit(k) = iHighCredit(k - 1)
                        iHCValue(k) = iHCValue(k - 1)
                    Next k
                    iHighCredit(m) = l
                    iHCValue(m) = RecruitList(l).Credits
                    m = 5
                End If
            Next m
        End If
    Next l
    'sort the recruits by last name
    For m = 1 To iHCAttend
        For l = 1 To iHCAttend - 1
            If sTempNames(l) > sTempNames(l + 1) Then
                sSwapName = sTempNames(l)
                sTempNames(l) = sTempNames(l + 1)
                sTempNames(l + 1) = sSwapName
                iTempID = iAttendID(l)
                iAttendID(l) = iAttendID(l + 1)
                iAttendID(l + 1) = iTempID
            End If
        Next l
    Next m

    sStoryLine = sStoryLine & "WSSN was live at the " & sCampName & " to provide this quick recap of the camp. " & ConvertPosition(RecruitList(iHighCredit(1)).Position) & " " & RecruitList(iHighCredit(1)).GetFirstName & " " & RecruitList(iHighCredit(1)).GetLastName & " from " & RecruitList(iHighCredit(1)).GetHomeTown & ", " & RecruitList(iHighCredit(1)).GetHomeState & " outperformed the rest of the field and took home Camp MVP honors in addition to being named to the all-camp team.<br><br> The all-camp honors went to<br>-------------------------------------------------<br>"

    For iMVPLoop = 1 To 5

        With RecruitList(iHighCredit(iMVPLoop))
            sStoryLine = sStoryLine & "<a recruitID=" & .RecruitID & " class='recruit-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> (" & .GetHomeTown & ", " & .GetHomeState & ")<br>"
        End With

    Next iMVPLoop

    sStoryLine = sStoryLine & "<br><br>Here is the full list of recruits that attended the " & sCampName & "<br>-------------------------------------------------<br>"
    For iMVPLoop = 1 To iHCAttend
        With RecruitList(iAttendID(iMVPLoop))
            sStoryLine = sStoryLine & "<a recruitID=" & .RecruitID & " class='recruit-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> (" & .GetHomeTown & ", " & .GetHomeState & ")<br>"
        End With
    Next iMVPLoop

    ' Each human-owned team can send up to two recap emails, one to the lead coach and one to the
    ' coach selected through GetAssignedCoach(1). Each goes only if that coach is human.
    For iCoachID = 1 To TeamList.Count

        If TeamList(iCoachID).HumanOwned = True Then
            'this is an email from the lead Coach
            If CoachList(TeamList(iCoachID).GetCoachID(1)).IsHuman = True Then

                params = New List(Of DataAccess.insertParameterSQLite)
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "WSSN"})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = sCampName & " Recap"})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sStoryLine})
                ' The recap date depends on the camp type. Types 5 and 7 get GameDate + 3, type 1
                ' gets + 1 and all others + 2. Type 1 never reaches this branch, so in practice it
                ' is 3 or 2.
                If iCampType = 5 Or iCampType = 7 Then
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 3})
                ElseIf iCampType = 1 Then
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
                Else
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 2})
                End If

                params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(iCoachID).GetCoachID(1)).CoachID})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(iCoachID).GetCoachID(1)).TeamID})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "campreport"})

                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList(TeamList(iCoachID).GetCoachID(1)).CoachID).preparedInsert(sSQL, params, Nothing)
                If CoachList(TeamList(iCoachID).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")

            End If

            'this is an email from the assistant Coach
            If CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).IsHuman = True Then

                ' Same recap as above, addressed to the coach returned by
                ' GetCoachID(GetAssignedCoach(1)), in that coach's own database.
                params = New List(Of DataAccess.insertParameterSQLite)
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "WSSN"})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = sCampName & " Recap"})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sStoryLine})
                If iCampType = 5 Or iCampType = 7 Then
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 3})
                ElseIf iCampType = 1 Then
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
                Else
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 2})
                End If

                params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).CoachID})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).TeamID})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "campreport"})

                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).CoachID).preparedInsert(sSQL, params, Nothing)
                If CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")

            End If
        End If

    Next iCoachID
End If

'Now we will go through each human owned team's watchlist and see if any of the players were at the camp.

For iCoachID = 1 To TeamList.Count
    ' The watch-list report is sent only to human-owned teams that chose to visit this camp. Teams
    ' that stayed away get no report for it.
    If TeamList(iCoachID).HumanOwned = True And TeamList(iCoachID).GetCampVisit(iCampType) = True Then
        sSpotlight = ""
        bRecruitFound = False

        ' The watch list has a fixed 50 slots. A value of 0 marks an empty slot, and any positive
        ' value is a RecruitList index.
        For i = 1 To 50 'loop through the watchlist

            If TeamList(iCoachID).GetWatchList(i) > 0 Then

                ' A watched recruit counts only if he attended this exact camp type.
                If RecruitList(TeamList(iCoachID).GetWatchList(i)).CampAttend = iCampType Then

                    ' Each matching recruit is added as a linked line to sSpotlight, which becomes
                    ' the body of the report email below.
                    sSpotlight = sSpotlight & "<a recruitID=" & RecruitList(TeamList(iCoachID).GetWatchList(i)).RecruitID & " class='recruit-link'>" & ConvertPosition(RecruitList(TeamList(iCoachID).GetWatchList(i)).Position) & " " & RecruitList(TeamList(iCoachID).GetWatchList(i)).GetFirstName & " " & RecruitList(TeamList(iCoachID).GetWatchList(i)).GetLastName & "</a><br>"
                    bRecruitFound = True

                    iWatchCreditsHold = RecruitList(TeamList(iCoachID).GetWatchList(i)).Credits 'get the high credits for this recruit

                    'figure out how many players had higher credit numbers
                    iCounter = 0
                    ' The rank equals the number of attendees at this camp with strictly more
                    ' Credits, so tied recruits share the better rank.
                    For k = 1 To RecruitList.Count
                        If RecruitList(k).CampAttend = iCampType And RecruitList(k).Credits > iWatchCreditsHold Then iCounter += 1
                    Next k

                    ' Rank bands, by the number of attendees ahead: 0 gives MVP, 1–4 top five, 5–9
                    ' top ten, 10–24 top twenty-five, 25–50 decent, and more than 50 did not stand
                    ' out. For example, 3 recruits ahead gives the top-five note.
                    If iCounter = 0 Then
                        sMessage = RecruitList(TeamList(iCoachID).GetWatchList(i)).GetFirstName & " was named MVP at the " & sCampName
                    ElseIf iCounter <= 4 Then
                        sMessage = RecruitList(TeamList(iCoachID).GetWatchList(i)).GetFirstName & " was easily in the top five at the " & sCampName
                    ElseIf iCounter <= 9 Then
                        sMessage = RecruitList(TeamList(iCoachID).GetWatchList(i)).GetFirstName & " was definitely a top ten player at the " & sCampName
                    ElseIf iCounter <= 24 Then
                        sMessage = RecruitList(TeamList(iCoachID).GetWatchList(i)).GetFirstName & " was in the top twenty five at the " & sCampName
                    ElseIf iCounter <= 50 Then
                        sMessage = RecruitList(TeamList(iCoachID).GetWatchList(i)).GetFirstName & " had a decent, yet not spectacular, showing at the " & sCampName
                    Else
                        sMessage = RecruitList(TeamList(iCoachID).GetWatchList(i)).GetFirstName & " really didn't stand out at the " & sCampName
                    End If

                    'add the note for the lead coach
                    If CoachList(TeamList(iCoachID).GetCoachID(1)).IsHuman = True Then

                        ' The rank sentence is stored as a RecruitNotes row dated today in the
                        ' lead coach's database. The assistant coach's database gets the same row
                        ' below.
                        params = New List(Of DataAccess.insertParameterSQLite)
                        params.Add(New DataAccess.insertParameterSQLite With {.name = "@RecruitID", .value = TeamList(iCoachID).GetWatchList(i)})
                        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Date", .value = League.GameDate})
                        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Note", .value = sMessage})

                        sSQL = "INSERT INTO RecruitNotes (RecruitID, Date, Note) VALUES (@RecruitID, @Date, @Note)"
                        g_ownerDB(CoachList(TeamList(iCoachID).GetCoachID(1)).CoachID).preparedInsert(sSQL, params, Nothing)

                    End If

                    'add the note for the assistant coach
                    If CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).IsHuman = True Then

                        params = New List(Of DataAccess.insertParameterSQLite)
                        params.Add(New DataAccess.insertParameterSQLite With {.name = "@RecruitID", .value = TeamList(iCoachID).GetWatchList(i)})
                        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Date", .value = League.GameDate})
                        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Note", .value = sMessage})

                        sSQL = "INSERT INTO RecruitNotes (RecruitID, Date, Note) VALUES (@RecruitID, @Date, @Note)"
                        g_ownerDB(CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).CoachID).preparedInsert(sSQL, params, Nothing)

                    End If


                End If
            End If 'if getwatchlist > 0
        Next i
        'set the email....
        If CoachList(TeamList(iCoachID).GetCoachID(1)).IsHuman = True Then
            ' bRecruitFound chooses the body. With no watched attendees the email still goes out,
            ' saying that none attended.
            If bRecruitFound = True Then
                sTMessage = "Coach - these players from our watch list were in attendance at the " & sCampName & ".<br><br>" & sSpotlight
            Else
                sTMessage = "Coach - none of the players from our watch list attended the " & sCampName & "."
            End If

            params = New List(Of DataAccess.insertParameterSQLite)
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "Coaching Staff"})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = sCampName & " Recruits"})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sTMessage})
            ' Type 1 reports are dated one day ahead, and all other types use the current
            ' GameDate.
            If iCampType = 1 Then
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
            Else
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
            End If

            params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(iCoachID).GetCoachID(1)).CoachID})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(iCoachID).GetCoachID(1)).TeamID})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "recruits"})

            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_ownerDB(CoachList(TeamList(iCoachID).GetCoachID(1)).CoachID).preparedInsert(sSQL, params, Nothing)
            If CoachList(TeamList(iCoachID).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")

        End If

        ' This repeats the report for the coach selected through GetAssignedCoach(1) and is sent
        ' only if that coach is human.
        If CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).IsHuman = True Then
            If bRecruitFound = True Then
                sTMessage = "Coach - these players from our watch list were in attendance at the " & sCampName & ".<br><br>" & sSpotlight
            Else
                sTMessage = "Coach - none of the players from our watch list attended the " & sCampName & "."
            End If

            params = New List(Of DataAccess.insertParameterSQLite)
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "Coaching Staff"})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = sCampName & " Recruits"})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = sTMessage})
            If iCampType = 1 Then
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
            Else
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
            End If

            params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).CoachID})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).TeamID})
            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "recruits"})

            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_ownerDB(CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).CoachID).preparedInsert(sSQL, params, Nothing)
            If CoachList(TeamList(iCoachID).GetCoachID(TeamList(iCoachID).GetAssignedCoach(1))).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")

        End If
    End If


Next iCoachID

' The national chain runs 1, then 2, then 3, then 9. Each call sees the updated iCampType, and the
' recursion stops at 9 and for all regional types, since 4 to 8 match neither condition.
If iCampType < 3 Then
    iCampType += 1
    RunCamp()
ElseIf iCampType = 3 Then
    iCampType = 9
    RunCamp()
End If

End Sub

''' <summary>
''' Assigns up to 100 recruits to each of five regional camps, taking eligible recruits in WSSN rank
''' order. The region comes from the recruit's home state. The fields use CampAttend values 4 to 8.
''' </summary>
Private Sub SetupRegionalCamps()
'create an array with the highest rated recruits listed first
Dim iRegional(5) As Integer 'total attendees that can attend each regional addressed by subscipt, 1-5 in this array

' Parallel arrays of RecruitList index and rank, 1-based. RecruitList.Count above 1800 would index
' past them.
Dim iRecruitArray(1800) As Integer
Dim iRankArray(1800) As Integer
Dim iTemp As Integer
Dim iRTemp As Integer
Dim bMushyBool As Boolean
Dim iRegAssign As Integer
Dim lRecruit As Integer
Dim k As Integer
Dim l As Integer

' Every recruit's CampAttend is cleared first, so anyone not placed below ends with 0 and attends
' no regional camp.
For l = 1 To RecruitList.Count

RecruitList(l).CampAttend = 0

    iRecruitArray(l) = l


' Only first-year recruits with Country 1 use their WSSN rank. Everyone else gets 10000 so the
' sort pushes them behind all ranked recruits.
If RecruitList(l).Year = 0 And RecruitList(l).Country = 1 Then 'first year players with American nationalities only
    iRankArray(l) = RecruitList(l).GetWSSNRank(1)
Else
    iRankArray(l) = 10000 'everyone is way darn down there. :)
End If

Next l

'sort the list in ability order
For lRecruit = 1 To RecruitList.Count
    ' Bubble sort, ascending by rank, so the best-ranked recruit ends in slot 1. Each rank moves
    ' together with its RecruitList index in iRecruitArray.
    For k = 1 To RecruitList.Count - 1
            If iRankArray(k) > iRankArray(k + 1) Then
                iRTemp = iRankArray(k)
                iRankArray(k) = iRankArray(k + 1)
                iRankArray(k + 1) = iRTemp
                iTemp = iRecruitArray(k)
                iRecruitArray(k) = iRecruitArray(k + 1)
                iRecruitArray(k + 1) = iTemp
            End If
    Next k
Next lRecruit

'first reset the recruit counter across the board
For l = 1 To 5
    ' Per-region attendance counters, indexed by the value GetRegionByGroup returns, with slots up
    ' to 5.
    iRegional(l) = 0
Next l

'run 100 per region so the NCAA people can figure out which region they have the best chance of visiting
For lRecruit = 1 To RecruitList.Count

    'now we check to see if the recruit is going to go to his natural regional. this is mushy to condense the field to the
    'natural regional.
    If lRecruit <= 20 Then
        ' For the top 20 in rank order, bMushyBool is True only when RandomRange returns 25 or
        ' less. Otherwise the recruit is skipped and keeps CampAttend 0. Every recruit after 20
        ' always passes this test.
        If RandomRange(1, 100) <= 25 Then 'players under # keep their natural regionals. The rest are shifted by this % of the time
            bMushyBool = True
        Else
            bMushyBool = False
        End If
    Else
        bMushyBool = True
    End If

    ' The Year and Country tests are repeated because ineligible recruits are still in the sorted list,
    ' placed after the ranked ones.
    If bMushyBool = True And RecruitList(iRecruitArray(lRecruit)).Year = 0 And RecruitList(iRecruitArray(lRecruit)).Country = 1 Then
        ' The home state decides the region, so a recruit can be placed only in his own region's
        ' camp.
        iRegAssign = GetRegionByGroup(RecruitList(iRecruitArray(lRecruit)).GetHomeState)
        ' Each region is capped at 100. Once the cap is reached, later recruits from that region
        ' stay at CampAttend 0.
        If iRegional(iRegAssign) < 100 Then
            iRegional(iRegAssign) += 1
            ' Region 1 to 5 becomes camp type 4 to 8, the regional types that RunCamp names and
            ' InitializeCamp later schedules by GameDate.
            RecruitList(iRecruitArray(lRecruit)).CampAttend = iRegAssign + 3
        End If
    End If
Next lRecruit

End Sub

End Class
