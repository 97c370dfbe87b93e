' Runs a timed press-conference reveal of a recruit's college choice on an ElectricUI page, for
' the recruit keyed by g_SelectedPID. OnShow draws a backdrop of alternating logos, the recruit's
' photo, a table and a microphone, and shuffles the recruit's top teams into the #team slots. It
' then calls three comment methods in a chain that ends in RevealTeam. The fields iCount and iSpot
' carry the shuffled slot layout from OnShow to RevealTeam, so RevealTeam only makes sense after
' OnShow has filled them. Every step runs synchronously with Thread.Sleep pauses, so the calling
' thread is held for the whole reveal, and the last step calls the page's vbEndReveal JavaScript.
Imports ElectricUI
Imports System.Threading
''' <summary>
''' Modal page controller in which only OnShow and the reveal chain it starts do any work; the other
''' interface members are empty.
''' </summary>
Public Class schoolreveal : Implements IPageModal

    ''' <summary>
    ''' Number of the recruit's top-team entries (positions 1 to 5) holding a team ID greater than
    ''' zero. OnShow sets it, and it bounds the slots that RevealTeam draws from.
    ''' </summary>
    Dim iCount As Integer
    ''' <summary>
    ''' Slot table indexed 1 to iCount, holding one team ID per #team element, with 0 meaning empty
    ''' or eliminated; index 0 is not used. OnShow fills it in random order and RevealTeam clears
    ''' every slot but the committed team's.
    ''' </summary>
    Dim iSpot(5) As Integer
    Public Sub OnShowFromLink(webui As ElectricUI.WebUI, activePageHandler As IPageHandler, queryStringParams As Dictionary(Of String, Object)) Implements IPageModal.OnShowFromLink
        'queryStringParams contains any params from the the href. For example: <href="PopUpsExample.html&param1=hello" ...
    End Sub

    ' OnHostPageLoad():
    '    Always called if the trigger is an href or pageFreinds
    Public Sub OnHostPageLoad(webui As ElectricUI.WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnHostPageLoad

    End Sub


    ' OnHostPageCloseDown():
    '    Close down any threads, event subscriptions etc... used by the controller page here
    Public Sub OnHostPageCloseDown(webui As ElectricUI.WebUI) Implements IPageModal.OnHostPageCloseDown

    End Sub

    ' OnShow(): 
    '    Builds the press conference screen and starts the reveal
    Public Sub OnShow(webui As ElectricUI.WebUI, activePageHandler As IPageHandler, params As Object) Implements IPageModal.OnShow

        ' Fetched by g_SelectedPID. The later reveal methods look the recruit up again by the same
        ' key, so that key must not change while the reveal runs.
        Dim thisrecruit As clsRecruit = RecruitList.Item(g_SelectedPID)

        Dim sClothesImage As String
        Dim s As String = ""
        Dim iHold As Integer
        ' Every recruit gets the same jersey overlay here, and RevealTeam uses the same image.
        sClothesImage = "disk://graphics/players/jerseys/FA.png"


        'free agent jersey
        For i = 1 To 16
            ' Sixteen cells form a 4 by 4 grid, 270px apart across and 130px apart down. Rows 1
            ' and 3 put the wall logo at the right position of each pair (865) and the league logo
            ' at the left (730); rows 2 and 4 swap them, giving a checkerboard. For i = 6: the
            ' wall logo is at 730 + 1*270 = 1000px and the league logo at 865 + 270 = 1135px.
            If i <= 4 Then
                iHold = 865 + ((i - 1) * (270))

                s = s & "<img src='exe://pressconference/wslogo.png'" & " style='position:absolute; left:" & CStr(iHold) & "px; top:77px'>"
                iHold = 730 + ((i - 1) * (270))
                ' The league logo sits 20px above the wall logo's top and is forced to 75x75.
                s = s & "<img src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "' style='position:absolute; left:" & CStr(iHold) & "px; top:57px; width:75px; height:75px'>"
            ElseIf i <= (2 * 4) Then
                iHold = 730 + ((i - 5) * (270))
                s = s & "<img src='exe://pressconference/wslogo.png'" & " style='position:absolute; left:" & CStr(iHold) & "px; top:207px'>"
                iHold = 865 + ((i - 5) * (270))
                s = s & "<img src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "' style='position:absolute; left:" & CStr(iHold) & "px; top:187px; width:75px; height:75px'>"
            ElseIf i <= (3 * 4) Then
                iHold = 865 + ((i - 9) * (270))
                s = s & "<img src='exe://pressconference/wslogo.png'" & " style='position:absolute; left:" & CStr(iHold) & "px; top:337px'>"
                iHold = 730 + ((i - 9) * (270))
                s = s & "<img src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "' style='position:absolute; left:" & CStr(iHold) & "px; top:317px; width:75px; height:75px'>"
            Else
                iHold = 730 + ((i - 13) * (270))
                s = s & "<img src='exe://pressconference/wslogo.png'" & " style='position:absolute; left:" & CStr(iHold) & "px; top:467px'>"
                iHold = 865 + ((i - 13) * (270))
                s = s & "<img src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "' style='position:absolute; left:" & CStr(iHold) & "px; top:447px; width:75px; height:75px'>"

            End If
        Next i

        s = s & "<div class='image' style='position:absolute; left:1206px; top:340px'>"

        s = s & "<div class='parent'>"
        s = s & "<div class='imgPhoto'>"

        ' The photo and the jersey image get the same size limits inside the shared parent div.
        s = s & "<image src='disk://graphics/players/" & thisrecruit.GetPhoto & "' style='max-width:169px; max-height:129px';>"
        s = s & "</div>"
        s = s & "<div class='imgClothes'>"
        s = s & "<image src='" + sClothesImage + "' style='max-width:169px; max-height:129px'>"
        s = s & "</div>"
        s = s & "</div>"
        s = s & "</div>"

        s = s & "<img src='exe://pressconference/table.png' style='position:absolute; left:891px; top:460px'>"

        s = s & "<img src='exe://pressconference/mic.png' style='position:absolute; left:1301px; top:416px; width:48px; height:70px'>"


        ' Exit starts with the disabled class; RevealTeam later redraws the screen with an enabled
        ' copy that has the same id.
        s = s & "<button class='ui labeled icon red disabled button' style='position:fixed; left:1800px; top:60px' id='reveal-btn-close'><i class='x icon'></i>Exit</button>"
        s = s & "</div>"

        ' Only positive entries are counted: team IDs in positions 1 to 3 with zeros in 4 and 5
        ' give iCount = 3. All five slots are reset so that values left from an earlier reveal are
        ' not taken as occupied.
        iCount = 0
        For i = 1 To 5
            iSpot(i) = 0
            If thisrecruit.GetPlayerTop(i) > 0 Then
                iCount = iCount + 1
            End If
        Next

        Dim bHold As Boolean
        Dim sHold As String
        Dim iHold2 As Integer

        ' Each top team i goes into a randomly drawn slot, and the draw repeats until an empty
        ' slot (0) comes up, so the #team order differs from the recruit's ranking order. With
        ' iCount = 3, the third team keeps redrawing until it hits the single free slot.
        For i = 1 To iCount

            bHold = False
            Do While bHold = False
                iHold2 = RandomRange(1, iCount)
                If iSpot(iHold2) = 0 Then
                    bHold = True
                    iSpot(iHold2) = thisrecruit.GetPlayerTop(i)
                End If
            Loop

        Next


        'fill table
        For i = 1 To iCount
            ' Slot i maps to element #team{i}, the same numbering RevealTeam uses when it empties
            ' a slot.
            sHold = "<image src='disk://graphics/logos/" & TeamList.Item(iSpot(i)).GetLogoPath & "' height='75px' width='75px'>"
            g_webUI.html("#team" & CStr(i), If(sHold, ""), False)
        Next i

        ' This only clears the local reference; the later methods fetch the recruit again through
        ' RecruitList.
        thisrecruit = Nothing

        ' The backdrop, photo and disabled Exit button are injected in one write.
        g_webUI.html("#pcscreenimages", If(s, ""), False)

        ' Starts the blocking chain of comment 1, comment 2, comment 3 and then RevealTeam. OnShow
        ' does not return until the whole reveal, including vbEndReveal, has run.
        loadShowRevealCommment1()
    End Sub

    ' OnClose()
    '    called by the page to tirgger a close down
    Public Sub OnClose(webui As ElectricUI.WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnClose

    End Sub

    ''' <summary>
    ''' First statement of the reveal, shown in #spot1 after a 2 second pause. It picks one of ten
    ''' openings at random, and cases 5 and 7 name the recruit's high school.
    ''' </summary>
    Public Sub loadShowRevealCommment1()
        Thread.Sleep(2000)        'show secondary screen
        Dim sHold2 As String
        ' If the draw falls outside 1 to 10, sHold2 stays Nothing and the If below writes an empty
        ' string.
        Select Case (RandomRange(1, 10))
            Case 1
                sHold2 = "I want to express my deepest gratitude to my amazing family, friends, and coaches who have supported me throughout my basketball journey. I am excited to announce my commitment today, and I thank God for the blessings that led me to this incredible opportunity."
            Case 2
                sHold2 = "I'm truly blessed to have such an incredible support system in my family, friends, and coaches. With immense gratitude, I am thrilled to announce my decision today and decide where I will continue my basketball career at."
            Case 3
                sHold2 = "I want to begin this with a heartfelt thank you to my family, friends, and coaches for their unwavering support. I am overjoyed to declare my commitment today and I am thankful to the man upstairs for the talents and opportunities that have brought me to this moment"
            Case 4
                sHold2 = "Thank you for being here. I owe a debt of gratitude to my family, friends, and coaches who have shaped me into the player I am today. It is with great excitement that I am ready to reveal my commitment today and I am excited about my basketball future."

            Case 5
                sHold2 = "I want to start with a shout out to my incredible family, friends and coaches here at " & RecruitList.Item(g_SelectedPID).GetHighSchool & ". I have made my decision on where to continue my basketball journey and I am ready to make the announcement here today."

            Case 6
                sHold2 = "Today is a special day for me and I want to express my deepest thanks to my family, friends, and coaches for their endless support. After a lot of thinking and searching and with the blessings of God I am ready to announce my commitment."

            Case 7
                sHold2 = "I want to start by extending my heartfelt thanks to my family, friends, and coaches for their constant encouragement. Thank you to " & RecruitList.Item(g_SelectedPID).GetHighSchool & " as well. Today, I am proud to announce where I will be continuing my basketball career."

            Case 8
                sHold2 = "Thank you all for this opportunity to make my announcement here today. I have a lot of gratitude for my family, friends, teammates and coaches and after much prayer and thought and reflection I feel ready to announce my commitment."

            Case 9
                sHold2 = "I have been waiting for this day for a long time. It is time to continue my basketball career at the next level. Thanks to my family for always having my back and helping me to make the right decision."
            Case 10
                sHold2 = "I want to start by saying how blessed and lucky I am to be in this position. The chance to attend college and play basketball is a terrific gift and I am very grateful to my family and friends and everyone else who has supported me in preparing for today."

        End Select
        g_webUI.html("#spot1", If(sHold2, ""), False)

        ' Keeps this statement alone on screen for 5 seconds before the second one is added.
        Thread.Sleep(5000)

        loadShowRevealCommment2()
    End Sub
    ''' <summary>
    ''' Second statement, about the recruiting process, written to #spot2. It then waits 5 seconds,
    ''' shows the lead-in line and waits 6 more before RevealTeam. For iCount = 5, the pauses are 2
    ''' + 5 + 5 + 6 seconds plus 4 eliminations at 3 seconds each, so 30 seconds pass before
    ''' vbEndReveal runs.
    ''' </summary>
    Public Sub loadShowRevealCommment2()
        Dim sHold2 As String
        Select Case (RandomRange(1, 10))
            Case 1
                sHold2 = "Navigating the recruitment process introduced me to exceptional coaches and showcased a diverse array of schools. It was a tough decision because there were so many great options to choose from. I really wanted to focus on making the right choice for myself and my family."

            Case 2
                sHold2 = "This whole recruitment process has been pretty wild, you know? Met some awesome coaches, toured some cool schools. There is a lot to think about in terms of where to play and where I want to spend the next step of my basketball journey at."
            Case 3
                sHold2 = "The recruitment journey has been a remarkable chapter in my life, connecting me with inspiring coaches and presenting diverse school options. It definitely was not an easy choice to make when I had so many great options in front of me."
            Case 4
                sHold2 = "The recruitment process has been an incredible learning experience, allowing me to meet outstanding coaches and explore numerous schools. It was a challenging decision and I wanted to make a choice that reflects my dedication to both academics and basketball."
            Case 5
                sHold2 = "The recruitment process has been a rollercoaster, presenting me with fantastic coaches and a range of school options. Going through the process was something I never imagined but it has allowed me to make a choice that reflects my aspirations both on and off the court."
            Case 6
                sHold2 = "The recruiting grind was something else, man. Sat down with coaches, checked out different schools, saw some amazing facilities. Like it is an entirely different world that I will be entering. It was a tough choice to choose just one school to lock in with,"
            Case 7
                sHold2 = "One of my favorite parts about this whole process has been the recruitment journey. You get the opportunity to check out some really cool places and I met some great coaches. It really made a tough decision but I know there is one school that is right for me."
            Case 8
                sHold2 = "This was the hardest decision of my life. Just when you leave one school and thinking it could be the one you meet some more coaches and tour another facility and then that one looks good too. I really had to sit down with my family and go over the options to be sure I made the right choice."
            Case 9
                sHold2 = "My high school basketball journey has been enriched by the guidance of outstanding coaches and prepared me for the exploration of different schools. Making a decision amidst the numerous opportunities was a challenge. There were a number of schools I could see myself attending."
            Case 10
                sHold2 = "Recruiting was no joke – met some cool coaches, toured a bunch of schools. It is wild to see what some of these places are like. It was really difficult to make a choice but there was one school that really stood out to me and I'm hyped to go there."

        End Select
        g_webUI.html("#spot2", If(sHold2, ""), False)

        Thread.Sleep(5000)

        loadShowRevealCommment3()

        Thread.Sleep(6000)

        RevealTeam()


    End Sub
    ''' <summary>
    ''' Lead-in line ending in an ellipsis, written to #spot3 with no pause of its own; the caller's
    ''' 6 second wait keeps it on screen before the eliminations start.
    ''' </summary>
    Public Sub loadShowRevealCommment3()
        Dim sHold3 As String
        Select Case (RandomRange(1, 10))

            Case 1
                sHold3 = "After giving it a lot of thought, I have made the decision to attend..."
            Case 2
                sHold3 = "I have taken my time to think it through, and I've come to the conclusion that I'll be attending..."
            Case 3
                sHold3 = "After careful consideration, I have decided that the right fit for me..."
            Case 4
                sHold3 = "After giving it a lot of serious thought, I have selected..."
            Case 5
                sHold3 = "I weighed my options and considered everything and the school I will be attending is..."
            Case 6
                sHold3 = "After thoughtful consideration the right school for me is..."
            Case 7
                sHold3 = "After some deep reflection I have come to the decision that I will be attending..."
            Case 8
                sHold3 = "I have considered all of the factors and the right choice for me and my family is..."
            Case 9
                sHold3 = "So next year I have decided to take my talents to..."
            Case 10
                sHold3 = "I spent a good amount of time making this decision and I feel really excited to be going to..."

        End Select
        g_webUI.html("#spot3", If(sHold3, ""), False)

    End Sub
    ''' <summary>
    ''' Eliminates the other schools one at a time and names the committed school. It then redraws
    ''' the backdrop with that school's logo and an enabled Exit button.
    ''' </summary>
    Private Sub RevealTeam()
        Dim iFinalSpot As Integer

        ' Team ID the recruit committed to; it is compared against the iSpot values stored by
        ' OnShow.
        iFinalSpot = RecruitList.Item(g_SelectedPID).CommittedTeam
        Dim bHold As Boolean
        Dim iHold2 As Integer
        ' Runs iCount - 1 passes and each pass clears exactly one slot, so when the committed team
        ' is among the slots only its logo remains. With iCount of 1 or 0 the loop is skipped.
        For i = 1 To (iCount - 1)

            bHold = False
            Do While bHold = False
                iHold2 = RandomRange(1, iCount)
                ' A draw that lands on the committed team's slot or on an already cleared slot is
                ' rejected and redrawn.
                If iSpot(iHold2) = iFinalSpot Then
                    bHold = False
                ElseIf iSpot(iHold2) = 0 Then
                    bHold = False
                Else
                    bHold = True
                    ' The slot is marked 0 so later draws skip it, its #team element is emptied,
                    ' and a 3 second pause follows each elimination.
                    iSpot(iHold2) = 0
                    g_webUI.html("#team" & CStr(iHold2), "", False)
                    Thread.Sleep(3000)
                End If
            Loop

        Next

        ' The committed school's name goes to #spot4 only after all eliminations.
        g_webUI.html("#spot4", If(TeamList.Item(iFinalSpot).GetSchoolName, ""), False)


        Dim sClothesImage As String
        Dim s As String = ""
        Dim iHold As Integer
        ' Same jersey overlay as in OnShow.
        sClothesImage = "disk://graphics/players/jerseys/FA.png"


        'free agent jersey
        For i = 1 To 16
            ' Same 4 by 4 checkerboard positions as OnShow, but each logo cell now shows the
            ' committed team's logo from graphics/logos in place of the league logo from
            ' graphics/logos/assn.
            If i <= 4 Then
                iHold = 865 + ((i - 1) * (270))

                s = s & "<img src='exe://pressconference/wslogo.png'" & " style='position:absolute; left:" & CStr(iHold) & "px; top:77px'>"
                iHold = 730 + ((i - 1) * (270))
                s = s & "<img src='disk://graphics/logos/" & TeamList.Item(iFinalSpot).GetLogoPath & "' style='position:absolute; left:" & CStr(iHold) & "px; top:57px; width:75px; height:75px'>"
            ElseIf i <= (2 * 4) Then
                iHold = 730 + ((i - 5) * (270))
                s = s & "<img src='exe://pressconference/wslogo.png'" & " style='position:absolute; left:" & CStr(iHold) & "px; top:207px'>"
                iHold = 865 + ((i - 5) * (270))
                s = s & "<img src='disk://graphics/logos/" & TeamList.Item(iFinalSpot).GetLogoPath & "' style='position:absolute; left:" & CStr(iHold) & "px; top:187px; width:75px; height:75px'>"
            ElseIf i <= (3 * 4) Then
                iHold = 865 + ((i - 9) * (270))
                s = s & "<img src='exe://pressconference/wslogo.png'" & " style='position:absolute; left:" & CStr(iHold) & "px; top:337px'>"
                iHold = 730 + ((i - 9) * (270))
                s = s & "<img src='disk://graphics/logos/" & TeamList.Item(iFinalSpot).GetLogoPath & "' style='position:absolute; left:" & CStr(iHold) & "px; top:317px; width:75px; height:75px'>"
            Else
                iHold = 730 + ((i - 13) * (270))
                s = s & "<img src='exe://pressconference/wslogo.png'" & " style='position:absolute; left:" & CStr(iHold) & "px; top:467px'>"
                iHold = 865 + ((i - 13) * (270))
                s = s & "<img src='disk://graphics/logos/" & TeamList.Item(iFinalSpot).GetLogoPath & "' style='position:absolute; left:" & CStr(iHold) & "px; top:447px; width:75px; height:75px'>"

            End If
        Next i

        s = s & "<div class='image' style='position:absolute; left:1206px; top:340px'>"

        s = s & "<div class='parent'>"
        s = s & "<div class='imgPhoto'>"

        s = s & "<image src='disk://graphics/players/" & RecruitList.Item(g_SelectedPID).GetPhoto & "' style='max-width:169px; max-height:129px';>"
        s = s & "</div>"
        s = s & "<div class='imgClothes'>"
        s = s & "<image src='" + sClothesImage + "' style='max-width:169px; max-height:129px'>"
        s = s & "</div>"
        s = s & "</div>"
        s = s & "</div>"

        s = s & "<img src='exe://pressconference/table.png' style='position:absolute; left:891px; top:460px'>"

        s = s & "<img src='exe://pressconference/mic.png' style='position:absolute; left:1301px; top:416px; width:48px; height:70px'>"


        ' Same Exit button id without the disabled class, so the button can be used once the
        ' reveal has finished.
        s = s & "<button class='ui labeled icon red button' style='position:fixed; left:1800px; top:60px' id='reveal-btn-close'><i class='x icon'></i>Exit</button>"
        s = s & "</div>"

        ' Replaces the whole OnShow backdrop in one write.
        g_webUI.html("#pcscreenimages", If(s, ""), False)

        ' Hands control back to the page's script once the final screen is in place.
        g_webUI.executeJavaScript("vbEndReveal()")
    End Sub


End Class
