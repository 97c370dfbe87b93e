' Lookups and season summaries for the game. They convert state abbreviations to numbers and back,
' and country codes to names or image file names. They turn an academics level into a minimum test
' score, scouted credits into 0–10 ratings, and suggestion codes into display text. They estimate
' a team's scoring from its depth chart, moving weight from player ratings to season
' points-per-game as League.GameDate advances. GetLast10 and GetStreak both scan the shared
' ScheduleList forward to find the team's last scored week, then walk backwards from there.
' Everything reads the shared TeamList, PlayerList, CurrentStatsList, ScheduleList and League
' globals.
Partial Module ModGlobals
    Public Function GetStateNumber(ByVal sState As String) As Integer
        ' Stays 0 when no abbreviation below matches, so callers must treat 0 as "unknown".
        Dim iResult As Integer = 0

        If (sState = "AL") Then iResult = 1
        If (sState = "AK") Then iResult = 2
        If (sState = "AZ") Then iResult = 3
        If (sState = "AR") Then iResult = 4
        If (sState = "CA") Then iResult = 5
        If (sState = "CO") Then iResult = 6
        If (sState = "CT") Then iResult = 7
        If (sState = "DE") Then iResult = 8
        If (sState = "FL") Then iResult = 9
        If (sState = "GA") Then iResult = 10
        If (sState = "HI") Then iResult = 11
        If (sState = "ID") Then iResult = 12
        If (sState = "IL") Then iResult = 13
        If (sState = "IN") Then iResult = 14
        If (sState = "IA") Then iResult = 15
        If (sState = "KS") Then iResult = 16
        If (sState = "KY") Then iResult = 17
        If (sState = "LA") Then iResult = 18
        If (sState = "ME") Then iResult = 19
        ' DC shares code 20 with MD, so a DC round trip through GetStateByNumber comes back as
        ' "MD".
        If (sState = "MD") Or (sState = "DC") Then iResult = 20
        If (sState = "MA") Then iResult = 21
        If (sState = "MI") Then iResult = 22
        If (sState = "MN") Then iResult = 23
        If (sState = "MS") Then iResult = 24
        If (sState = "MO") Then iResult = 25
        If (sState = "MT") Then iResult = 26
        If (sState = "NE") Then iResult = 27
        If (sState = "NV") Then iResult = 28
        If (sState = "NH") Then iResult = 29
        If (sState = "NJ") Then iResult = 30
        If (sState = "NM") Then iResult = 31
        If (sState = "NY") Then iResult = 32
        If (sState = "NC") Then iResult = 33
        If (sState = "ND") Then iResult = 34
        If (sState = "OH") Then iResult = 35
        If (sState = "OK") Then iResult = 36
        If (sState = "OR") Then iResult = 37
        If (sState = "PA") Then iResult = 38
        If (sState = "RI") Then iResult = 39
        If (sState = "SC") Then iResult = 40
        If (sState = "SD") Then iResult = 41
        If (sState = "TN") Then iResult = 42
        If (sState = "TX") Then iResult = 43
        If (sState = "UT") Then iResult = 44
        If (sState = "VT") Then iResult = 45
        If (sState = "VA") Then iResult = 46
        If (sState = "WA") Then iResult = 47
        If (sState = "WV") Then iResult = 48
        If (sState = "WI") Then iResult = 49
        If (sState = "WY") Then iResult = 50

        Return iResult
    End Function
    Public Function GetStateByNumber(ByVal iState As Integer) As String
        ' Any number outside 1–51 returns an empty string.
        Dim sState As String = ""

        If (iState = 1) Then sState = "AL"
        If (iState = 2) Then sState = "AK"
        If (iState = 3) Then sState = "AZ"
        If (iState = 4) Then sState = "AR"
        If (iState = 5) Then sState = "CA"
        If (iState = 6) Then sState = "CO"
        If (iState = 7) Then sState = "CT"
        If (iState = 8) Then sState = "DE"
        If (iState = 9) Then sState = "FL"
        If (iState = 10) Then sState = "GA"
        If (iState = 11) Then sState = "HI"
        If (iState = 12) Then sState = "ID"
        If (iState = 13) Then sState = "IL"
        If (iState = 14) Then sState = "IN"
        If (iState = 15) Then sState = "IA"
        If (iState = 16) Then sState = "KS"
        If (iState = 17) Then sState = "KY"
        If (iState = 18) Then sState = "LA"
        If (iState = 19) Then sState = "ME"
        If (iState = 20) Then sState = "MD"
        If (iState = 21) Then sState = "MA"
        If (iState = 22) Then sState = "MI"
        If (iState = 23) Then sState = "MN"
        If (iState = 24) Then sState = "MS"
        If (iState = 25) Then sState = "MO"
        If (iState = 26) Then sState = "MT"
        If (iState = 27) Then sState = "NE"
        If (iState = 28) Then sState = "NV"
        If (iState = 29) Then sState = "NH"
        If (iState = 30) Then sState = "NJ"
        If (iState = 31) Then sState = "NM"
        If (iState = 32) Then sState = "NY"
        If (iState = 33) Then sState = "NC"
        If (iState = 34) Then sState = "ND"
        If (iState = 35) Then sState = "OH"
        If (iState = 36) Then sState = "OK"
        If (iState = 37) Then sState = "OR"
        If (iState = 38) Then sState = "PA"
        If (iState = 39) Then sState = "RI"
        If (iState = 40) Then sState = "SC"
        If (iState = 41) Then sState = "SD"
        If (iState = 42) Then sState = "TN"
        If (iState = 43) Then sState = "TX"
        If (iState = 44) Then sState = "UT"
        If (iState = 45) Then sState = "VT"
        If (iState = 46) Then sState = "VA"
        If (iState = 47) Then sState = "WA"
        If (iState = 48) Then sState = "WV"
        If (iState = 49) Then sState = "WI"
        If (iState = 50) Then sState = "WY"
        ' GetStateNumber never produces 51, so this mapping to "MD" is reached only when a caller
        ' passes 51 itself.
        If (iState = 51) Then sState = "MD"

        Return sState
    End Function
    ''' <summary>
    ''' No As clause is given, so the function returns the score as Object rather than Integer.
    ''' </summary>
    Public Function GetMinTestScore(ByVal iTeam As Integer)
        Dim iAcademics As Integer

        ' iTeam is used directly as the index into TeamList.
        With TeamList.Item(iTeam)
            iAcademics = .Academics
        End With

        ' Levels 12 and 11 are special-cased at 1100 and 1000, then each level from 10 down to 1
        ' is 20 points lower (10 → 980, 1 → 800).
        If (iAcademics = 12) Then Return 1100
        If (iAcademics = 11) Then Return 1000
        If (iAcademics = 10) Then Return 980
        If (iAcademics = 9) Then Return 960
        If (iAcademics = 8) Then Return 940
        If (iAcademics = 7) Then Return 920
        If (iAcademics = 6) Then Return 900
        If (iAcademics = 5) Then Return 880
        If (iAcademics = 4) Then Return 860
        If (iAcademics = 3) Then Return 840
        If (iAcademics = 2) Then Return 820
        If (iAcademics = 1) Then Return 800

        ' Any other level, such as 0 or above 12, gets the 800 floor.
        Return 800
    End Function
    ''' <summary>
    ''' Only iTeam's own players are summed; iOpp affects the result only through the prestige
    ''' spread. Neither ByRef argument is assigned.
    ''' </summary>
    Public Function CalculateTeamSpread(ByRef iTeam As Integer, ByRef iOpp As Integer) As Double
        Dim dScore As Double
        Dim x As Integer
        Dim iSpread As Integer
        Dim dEffect As Double

        ' Spread is combined (current + historical) prestige minus the opponent's. For example,
        ' 50+30 against 20+10 gives 50, which triggers the 1.15 boost below.
        iSpread = TeamList.Item(iTeam).CurrentPrestige + TeamList.Item(iTeam).HistoricalPrestige - TeamList.Item(iOpp).CurrentPrestige - TeamList.Item(iOpp).HistoricalPrestige

        dScore = 0

        ' Three phases by GameDate: through 211, ratings only; from 212 to 239, half season PPG
        ' and half rating effect; after 239, 75% PPG and 25% rating effect.
        If (League.GameDate <= 211) Then
            With TeamList.Item(iTeam)
                For x = 1 To .NumPlayers
                    ' A depth chart entry of 0 is an empty slot and adds nothing.
                    If (.GetDepthChart(x) > 0) Then
                        ' Higher-prestige teams divide scoring by more. A GetScoring(1) of 64
                        ' yields 20 at prestige 60+, about 24.6 at 30–59, and 32 below 30.
                        If ((.CurrentPrestige + .HistoricalPrestige) >= 60) Then
                            dEffect = PlayerList.Item(.GetDepthChart(x)).GetScoring(1) / 3.2
                        ElseIf ((.CurrentPrestige + .HistoricalPrestige) >= 30) Then
                            dEffect = PlayerList.Item(.GetDepthChart(x)).GetScoring(1) / 2.6
                        Else
                            dEffect = PlayerList.Item(.GetDepthChart(x)).GetScoring(1) / 2
                        End If

                        ' Slots 1–6 count in full, slots 7–9 at 45%, and slot 10 onward at 20%. A
                        ' 20-point effect in slot 8 becomes 9.
                        If (x > 6 And x < 10) Then
                            dEffect *= 0.45
                        ElseIf (x >= 10) Then
                            dEffect *= 0.2
                        End If

                        ' A spread of -40 or worse scales each effect to 75%, and +40 or better to
                        ' 115%. Values in between leave it unchanged.
                        If (iSpread <= -40) Then
                            dEffect *= 0.75
                        ElseIf (iSpread >= 40) Then
                            dEffect *= 1.15
                        End If

                        ' Early in the season no games have been played, so only the rating-based
                        ' effect is summed.
                        dScore += dEffect
                    End If
                Next
            End With
        ElseIf (League.GameDate <= 239) Then
            With TeamList.Item(iTeam)
                For x = 1 To .NumPlayers
                    If (.GetDepthChart(x) > 0) Then
                        If ((.CurrentPrestige + .HistoricalPrestige) >= 60) Then
                            dEffect = PlayerList.Item(.GetDepthChart(x)).GetScoring(1) / 3.2
                        ElseIf ((.CurrentPrestige + .HistoricalPrestige) >= 30) Then
                            dEffect = PlayerList.Item(.GetDepthChart(x)).GetScoring(1) / 2.6
                        Else
                            dEffect = PlayerList.Item(.GetDepthChart(x)).GetScoring(1) / 2
                        End If

                        If (x > 6 And x < 10) Then
                            dEffect *= 0.45
                        ElseIf (x >= 10) Then
                            dEffect *= 0.2
                        End If

                        If (iSpread <= -40) Then
                            dEffect *= 0.75
                        ElseIf (iSpread >= 40) Then
                            dEffect *= 1.15
                        End If

                        ' Blends the player's season PPG with the rating effect equally. PPG 12
                        ' and effect 20 give 6 + 10 = 16.
                        dScore += (CurrentStatsList.Item(.GetDepthChart(x)).PPG * 0.5) + (dEffect * 0.5)
                    End If
                Next
            End With
        Else
            With TeamList.Item(iTeam)
                For x = 1 To .NumPlayers
                    If (.GetDepthChart(x) > 0) Then
                        If ((.CurrentPrestige + .HistoricalPrestige) >= 60) Then
                            dEffect = PlayerList.Item(.GetDepthChart(x)).GetScoring(1) / 3.2
                        ElseIf ((.CurrentPrestige + .HistoricalPrestige) >= 30) Then
                            dEffect = PlayerList.Item(.GetDepthChart(x)).GetScoring(1) / 2.6
                        Else
                            dEffect = PlayerList.Item(.GetDepthChart(x)).GetScoring(1) / 2
                        End If

                        If (x > 6 And x < 10) Then
                            dEffect *= 0.45
                        ElseIf (x >= 10) Then
                            dEffect *= 0.2
                        End If

                        If (iSpread <= -40) Then
                            dEffect *= 0.75
                        ElseIf (iSpread >= 40) Then
                            dEffect *= 1.15
                        End If

                        ' Late in the season PPG dominates. PPG 12 and effect 20 give 9 + 5 = 14.
                        dScore += ((CurrentStatsList.Item(.GetDepthChart(x)).PPG * 0.75) + (dEffect * 0.25))
                    End If
                Next
            End With
        End If

        ' The projection is the sum over all filled depth chart slots and is not rounded.
        Return dScore
    End Function
    ''' <summary>
    ''' For codes 11–44, the tens digit picks the "more" action and the units digit the "less"
    ''' action, each 1–4: threes, jumpers, post up, drive. Codes 51–53 are academic, 61–65 attitude,
    ''' and 101–106 playing time.
    ''' </summary>
    Public Function GetSuggestionName(ByVal iSuggestion As Integer) As String
        If (iSuggestion = 11) Then Return "Shoot More Threes / Shoot Fewer Threes"
        If (iSuggestion = 12) Then Return "Shoot More Threes / Shoot Fewer Jumpers"
        If (iSuggestion = 13) Then Return "Shoot More Threes / Post Up Less"
        If (iSuggestion = 14) Then Return "Shoot More Threes / Drive Less"

        If (iSuggestion = 21) Then Return "Shoot More Jumpers / Shoot Fewer Threes"
        If (iSuggestion = 22) Then Return "Shoot More Jumpers / Shoot Fewer Jumpers"
        If (iSuggestion = 23) Then Return "Shoot More Jumpers / Post Up Less"
        If (iSuggestion = 24) Then Return "Shoot More Jumpers / Drive Less"

        If (iSuggestion = 31) Then Return "Post Up More / Shoot Fewer Threes"
        If (iSuggestion = 32) Then Return "Post Up More / Shoot Fewer Jumpers"
        If (iSuggestion = 33) Then Return "Post Up More / Post Up Less"
        If (iSuggestion = 34) Then Return "Post Up More / Drive Less"

        If (iSuggestion = 41) Then Return "Drive More / Shoot Fewer Threes"
        If (iSuggestion = 42) Then Return "Drive More /Shoot Fewer Jumpers"
        If (iSuggestion = 43) Then Return "Drive More / Post Up Less"
        If (iSuggestion = 44) Then Return "Drive More / Drive Less"

        If (iSuggestion = 51) Then Return "Study More"
        If (iSuggestion = 52) Then Return "Get Tutored"
        If (iSuggestion = 53) Then Return "Study Suspension"

        If (iSuggestion = 61) Then Return "Gentle Attitude Adjustment"
        If (iSuggestion = 62) Then Return "Stern Attitude Adjustment"
        ' Codes 63 and 64 share one label.
        If (iSuggestion = 63) Or (iSuggestion = 64) Then Return "Attitude Suspension"
        If (iSuggestion = 65) Then Return "Received praise"

        If (iSuggestion = 101) Then Return "Play significantly more minutes"
        If (iSuggestion = 102) Then Return "Play more minutes"
        If (iSuggestion = 103) Then Return "Play a few more minutes"
        If (iSuggestion = 104) Then Return "Play a few less minutes"
        If (iSuggestion = 105) Then Return "Play fewer minutes"
        If (iSuggestion = 106) Then Return "Play significantly fewer minutes"

        ' Unknown codes return a single space rather than an empty string.
        Return " "
    End Function
    ''' <summary>
    ''' Maps the player's scouted credits onto a 0–10 scale with uneven steps: 50-point steps up to
    ''' 300, then jumps at 370, 630 and 930. For example, 400 credits gives 8.
    ''' </summary>
    Public Function GetRating(ByVal iPID As Integer) As Integer
        Dim iCredits As Integer


        ' Reads the first entry of the scouted credits; iPID indexes PlayerList directly.
        iCredits = PlayerList.Item(iPID).GetScoutedCredits(1)

        If (iCredits >= 930) Then Return 10
        If (iCredits >= 630) Then Return 9
        If (iCredits >= 370) Then Return 8
        If (iCredits >= 300) Then Return 7
        If (iCredits >= 250) Then Return 6
        If (iCredits >= 200) Then Return 5
        If (iCredits >= 150) Then Return 4
        If (iCredits >= 100) Then Return 3
        If (iCredits >= 50) Then Return 2
        ' Any positive amount below 50 still rates 1; only zero or negative credits rate 0.
        If (iCredits > 0) Then Return 1

        Return 0
    End Function
    ''' <summary>
    ''' Uses the same thresholds as GetRating, but applied to scouted potential instead of scouted
    ''' credits.
    ''' </summary>
    Public Function GetRatingPot(ByVal iPID As Integer) As Integer
        Dim iCredits As Integer

        iCredits = PlayerList.Item(iPID).GetScoutedPotential(1)

        If (iCredits >= 930) Then Return 10
        If (iCredits >= 630) Then Return 9
        If (iCredits >= 370) Then Return 8
        If (iCredits >= 300) Then Return 7
        If (iCredits >= 250) Then Return 6
        If (iCredits >= 200) Then Return 5
        If (iCredits >= 150) Then Return 4
        If (iCredits >= 100) Then Return 3
        If (iCredits >= 50) Then Return 2
        If (iCredits > 0) Then Return 1

        Return 0
    End Function
    Public Function GetCountry(ByVal iCountry As Integer, ByVal bLogo As Boolean) As String
        ' Stays empty for codes outside 1–49.
        Dim sResult As String = ""

        If (iCountry = 1) Then sResult = "USA"
        If (iCountry = 2) Then sResult = "Bosnia"
        If (iCountry = 3) Then sResult = "Belgium"
        If (iCountry = 4) Then sResult = "Bulgaria"
        If (iCountry = 5) Then sResult = "Croatia"
        If (iCountry = 6) Then sResult = "Estonia"
        If (iCountry = 7) Then sResult = "France"
        If (iCountry = 8) Then sResult = "Germany"
        If (iCountry = 9) Then sResult = "Greece"
        If (iCountry = 10) Then sResult = "Netherlands"
        If (iCountry = 11) Then sResult = "Israel"
        If (iCountry = 12) Then sResult = "Italy"
        If (iCountry = 13) Then sResult = "Latvia"
        If (iCountry = 14) Then sResult = "Lithuania"
        If (iCountry = 15) Then sResult = "Poland"
        If (iCountry = 16) Then sResult = "Russia"
        If (iCountry = 17) Then sResult = "Serbia"
        If (iCountry = 18) Then sResult = "Slovenia"
        If (iCountry = 19) Then sResult = "Spain"
        If (iCountry = 20) Then sResult = "Turkey"
        If (iCountry = 21) Then sResult = "China"
        If (iCountry = 22) Then sResult = "Brazil"
        If (iCountry = 23) Then sResult = "Argentina"
        If (iCountry = 24) Then sResult = "Australia"
        If (iCountry = 25) Then sResult = "Czech Republic"
        If (iCountry = 26) Then sResult = "Canada"
        If (iCountry = 27) Then sResult = "Senegal"
        If (iCountry = 28) Then sResult = "Philippines"
        If (iCountry = 29) Then sResult = "Sudan"
        If (iCountry = 30) Then sResult = "Puerto Rico"
        If (iCountry = 31) Then sResult = "England"
        If (iCountry = 32) Then sResult = "Congo"
        If (iCountry = 33) Then sResult = "Iran"
        If (iCountry = 34) Then sResult = "Denmark"
        If (iCountry = 35) Then sResult = "Cameroon"
        If (iCountry = 36) Then sResult = "Mexico"
        If (iCountry = 37) Then sResult = "New Zealand"
        If (iCountry = 38) Then sResult = "Switzerland"
        If (iCountry = 39) Then sResult = "Finland"
        If (iCountry = 40) Then sResult = "Haiti"
        If (iCountry = 41) Then sResult = "Dominican Republic"
        If (iCountry = 42) Then sResult = "Ukraine"
        If (iCountry = 43) Then sResult = "Tanzania"
        If (iCountry = 44) Then sResult = "Sweden"
        If (iCountry = 45) Then sResult = "Nigeria"
        If (iCountry = 46) Then sResult = "Japan"
        If (iCountry = 47) Then sResult = "Belarus"
        If (iCountry = 48) Then sResult = "Venezuela"
        If (iCountry = 49) Then sResult = "Jamaica"

        ' With bLogo the name becomes an image file name, e.g. "Spain.png". An unknown code then
        ' yields just ".png".
        If (bLogo = True) Then sResult &= ".png"

        Return sResult
    End Function
    ''' <summary>
    ''' Returns the record over the team's most recent scored games, up to ten, as "wins-losses".
    ''' </summary>
    Public Function GetLast10(ByRef iTeam As Integer) As String
        Dim iStartWeek As Integer
        Dim x As Integer
        Dim z As Integer
        Dim iWins As Integer = 0
        Dim iLosses As Integer = 0
        Dim iTotal As Integer


        ' This default is what is returned before GameDate 197 and when the team has no scored
        ' games.
        GetLast10 = "0-0"

        If (League.GameDate < 197) Then Exit Function

        ' The first pass scans weeks 1–142 to find the last week in which the team has a game with
        ' both scores above zero. Rows whose opponent is 0 are ignored.
        iStartWeek = 0
        For x = 1 To 142
            For z = 1 To ScheduleList(x).Count
                If (ScheduleList(x).Item(z).Home = iTeam And ScheduleList(x).Item(z).Visitor > 0) Or (ScheduleList(x).Item(z).Visitor = iTeam And ScheduleList(x).Item(z).Home > 0) Then
                    ' A score of 0 on either side marks the game as not yet played.
                    If (ScheduleList(x).Item(z).HomeScore > 0 And ScheduleList(x).Item(z).VisitorScore > 0) Then
                        iStartWeek = x
                    Else
                        ' At the first unplayed game, both loop variables are set to their limits
                        ' so the Next statements end both loops. That leaves iStartWeek at the
                        ' last played week before it.
                        z = ScheduleList(x).Count
                        x = 142
                    End If
                End If
            Next
        Next

        ' The second pass walks backwards from iStartWeek. If iStartWeek is 0, the loop never runs
        ' and the result stays 0-0.
        iTotal = 0
        For x = iStartWeek To 1 Step -1
            For z = 1 To ScheduleList(x).Count
                If (ScheduleList(x).Item(z).Home = iTeam And ScheduleList(x).Item(z).Visitor > 0) Or (ScheduleList(x).Item(z).Visitor = iTeam And ScheduleList(x).Item(z).Home > 0) Then
                    iTotal += 1

                    If (ScheduleList(x).Item(z).Home = iTeam) Then
                        ' A tie counts as a home loss here and as a visitor win below, since only
                        ' a strictly higher home score is a home win.
                        If (ScheduleList(x).Item(z).HomeScore > ScheduleList(x).Item(z).VisitorScore) Then
                            iWins += 1
                        Else
                            iLosses += 1
                        End If
                    Else
                        If (ScheduleList(x).Item(z).HomeScore > ScheduleList(x).Item(z).VisitorScore) Then
                            iLosses += 1
                        Else
                            iWins += 1
                        End If
                    End If

                    ' After the tenth game, setting x to 1 lets Step -1 take it to 0, which ends
                    ' the outer loop.
                    If (iTotal = 10) Then
                        z = ScheduleList(x).Count
                        x = 1
                    End If
                End If
            Next
        Next

        ' For example, 7 wins and 3 losses return "7-3". Before ten games have been played, the
        ' totals cover fewer games.
        Return iWins & "-" & iLosses
    End Function
    ''' <summary>
    ''' Returns the current run of identical results as a letter and a count, e.g. "W3" or "L2".
    ''' </summary>
    Public Function GetStreak(ByRef iTeam As Integer) As String
        Dim iStartWeek As Integer
        Dim x As Integer
        Dim z As Integer
        ' "N" means no game has been counted yet. The first counted game sets the streak's type to
        ' W or L.
        Dim sType As String = "N"
        Dim iTotal As Integer = 0

        ' Returned unchanged before GameDate 197.
        GetStreak = "-"

        If (League.GameDate < 197) Then Exit Function

        ' This uses the same forward scan as GetLast10 to find the last week with a scored game
        ' for the team.
        iStartWeek = 0
        For x = 1 To 142
            For z = 1 To ScheduleList(x).Count
                If (ScheduleList(x).Item(z).Home = iTeam And ScheduleList(x).Item(z).Visitor > 0) Or (ScheduleList(x).Item(z).Visitor = iTeam And ScheduleList(x).Item(z).Home > 0) Then
                    If (ScheduleList(x).Item(z).HomeScore > 0 And ScheduleList(x).Item(z).VisitorScore > 0) Then
                        iStartWeek = x
                    Else
                        z = ScheduleList(x).Count
                        x = 142
                    End If
                End If
            Next
        Next

        ' Walking backwards, each game whose result matches the current type adds one. The first
        ' game with a different result sets both loop variables so the loops end.
        For x = iStartWeek To 1 Step -1
            For z = 1 To ScheduleList(x).Count
                If (ScheduleList(x).Item(z).Home = iTeam And ScheduleList(x).Item(z).Visitor > 0) Or (ScheduleList(x).Item(z).Visitor = iTeam And ScheduleList(x).Item(z).Home > 0) Then
                    If (ScheduleList(x).Item(z).Home = iTeam) Then
                        ' As in GetLast10, a tie is a home loss and a visitor win.
                        If (ScheduleList(x).Item(z).HomeScore > ScheduleList(x).Item(z).VisitorScore) Then
                            If (sType = "N") Then
                                sType = "W"
                                iTotal += 1
                            ElseIf (sType = "W") Then
                                iTotal += 1
                            Else
                                z = ScheduleList(x).Count
                                x = 1
                            End If
                        Else
                            If (sType = "N") Then
                                sType = "L"
                                iTotal += 1
                            ElseIf (sType = "L") Then
                                iTotal += 1
                            Else
                                z = ScheduleList(x).Count
                                x = 1
                            End If
                        End If
                    Else
                        If (ScheduleList(x).Item(z).HomeScore > ScheduleList(x).Item(z).VisitorScore) Then
                            If (sType = "N") Then
                                sType = "L"
                                iTotal += 1
                            ElseIf (sType = "L") Then
                                iTotal += 1
                            Else
                                z = ScheduleList(x).Count
                                x = 1
                            End If
                        Else
                            If (sType = "N") Then
                                sType = "W"
                                iTotal += 1
                            ElseIf (sType = "W") Then
                                iTotal += 1
                            Else
                                z = ScheduleList(x).Count
                                x = 1
                            End If
                        End If
                    End If
                End If
            Next
        Next

        ' If no scored games are found after day 197, the type stays "N" and the result is "N0".
        GetStreak = sType & iTotal
    End Function
End Module
