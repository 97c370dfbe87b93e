' Builds team chemistry in two ways. InitialAttitude raises the AttitudeT of certain players by
' comparing each one with every teammate on the current roster. GetIncident writes a random
' one-line story about a conflict between two players, looked up by ID. Both read the shared
' PlayerList and TeamList, and GetIncident also reads League.GameDate and draws from RandomRange.
Partial Module modProcesses
    ''' <summary>
    ''' Adds to the existing AttitudeT and never resets it, so calling this twice for the same team
    ''' doubles the bonuses. Each pair gives at most one bonus, from 1 to 5, and the bonuses add up
    ''' over all teammates. For example, a qualifying player with three teammates from the same high
    ''' school gains 15.
    ''' </summary>
    Public Sub InitialAttitude(ByVal iTeam As Integer)
        Dim ii As Integer
        Dim p1 As Integer
        Dim p2 As Integer
        ' Players of same highschool have good attitude.
        ' Players of same hometown/state have good attitude.
        ' Players from same states get a boost
        p1 = TeamList(iTeam).NumPlayers
        ' p1 reads the roster size once, while the inner loop reads NumPlayers again. Both index
        ' GetCurrentPlayers from 1.
        For ii = 1 To p1
            For p2 = 1 To TeamList(iTeam).NumPlayers
                With PlayerList(TeamList(iTeam).GetCurrentPlayers(ii))
                    ' Only players with Experience = 1 or InjuryID = 56 gain anything. The ii <>
                    ' p2 test skips comparing a roster slot with itself.
                    If ii <> p2 And (.Experience = 1 Or .InjuryID = 56) Then
                        ' The ElseIf chain stops at the first match, so its order sets the bonus:
                        ' high school 5, hometown 4, Destiny gap of 100 or more 3, gap of 50 or
                        ' more 2, same state 1. A same-state pair with Destiny 200 and 260 (gap
                        ' 60) gets 2, not 1.
                        If .GetHighSchool = PlayerList(TeamList(iTeam).GetCurrentPlayers(p2)).GetHighSchool Then
                            .AttitudeT = .AttitudeT + 5
                        ' Both town and state must match. A matching town name in a different
                        ' state falls through to the later tests.
                        ElseIf .GetHomeTown = PlayerList(TeamList(iTeam).GetCurrentPlayers(p2)).GetHomeTown And .GetHomeState = PlayerList(TeamList(iTeam).GetCurrentPlayers(p2)).GetHomeState Then
                            .AttitudeT = .AttitudeT + 4
                        ElseIf Math.Abs(.Destiny - PlayerList(TeamList(iTeam).GetCurrentPlayers(p2)).Destiny) >= 100 Then
                            .AttitudeT = .AttitudeT + 3
                        ElseIf Math.Abs(.Destiny - PlayerList(TeamList(iTeam).GetCurrentPlayers(p2)).Destiny) >= 50 Then
                            .AttitudeT = .AttitudeT + 2
                        ElseIf .GetHomeState = PlayerList(TeamList(iTeam).GetCurrentPlayers(p2)).GetHomeState Then
                            .AttitudeT = .AttitudeT + 1
                        End If
                    End If
                End With
            Next p2
        Next ii
    End Sub

    ''' <summary>
    ''' Returns Object because it has no As clause, and the value is always a string. An iType of 2
    ''' or less gives a one-sided incident, 3 gives a mutual one, and any larger value returns the
    ''' empty string.
    ''' </summary>
    Public Function GetIncident(ByVal iType As Integer, ByVal iPID1 As Integer, ByVal iPID2 As Integer)
        Dim iChoice As Integer
        Dim p1 As Integer
        Dim p2 As Integer
        Dim sAns As Object
        ' Each iChoice from 1 to 10 has its own text. Any other value leaves sAns empty.
        iChoice = RandomRange(1, 10)
        sAns = ""
        ' iType 1 makes iPID1 the aggressor. Any other value up to 2, including 0 or a negative,
        ' swaps the two so iPID2 is the aggressor.
        If iType <= 2 Then
            If iType = 1 Then
                p1 = iPID1
                p2 = iPID2
            Else
                p1 = iPID2
                p2 = iPID1
            End If
            ' A roll above 1 gives an ordinary practice incident. Only a roll of 1 or less
            ' switches to the serious off-court texts below.
            If RandomRange(1, 100) > 1 Then
                If iChoice = 1 Then
                    sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " was doing alot of jersey grabbing in a scrimmage to annoy " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName
                ElseIf iChoice = 2 Then
                    sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " gave an unnecessary hard foul to " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName
                ElseIf iChoice = 3 Then
                    sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " was trash talking to " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName
                ElseIf iChoice = 4 Then
                    sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " made some kind of rude comment about " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & "'s girlfriend"
                ElseIf iChoice = 5 Then
                    sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " shoved " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " after a play"
                ElseIf iChoice = 6 Then
                    sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " screamed at " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " for messing up a play"
                ElseIf iChoice = 7 Then
                    sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " embarassed " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " in front of the whole team"
                ElseIf iChoice = 8 Then
                    sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " kept taking cheap shots at " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " during scrimmage when he thought nobody was watching"
                ElseIf iChoice = 9 Then
                    sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " refused to pass the ball to " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " because of an argument"
                ElseIf iChoice = 10 Then
                    sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " threatened to fight " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName
                End If
            Else
                ' The serious texts are grouped in pairs of iChoice values, so each one is picked
                ' twice as often as a single ordinary text.
                If iChoice <= 2 Then
                    sAns = "Apparently " & PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " was involved in some kind of hazing incident with " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName
                ElseIf iChoice <= 4 Then
                    sAns = "There is a rumor going around that " & PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " was seen supplying drugs to " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName
                ElseIf iChoice <= 6 Then
                    ' A GameDate of 124 or more selects the in-class wording, and earlier dates
                    ' select the summer-class wording.
                    If League.GameDate >= 124 Then
                        sAns = "I have been told that a teacher suspects " & PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " of helping " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " cheat in class"
                    Else
                        sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " is allegedly helping " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " cheat in his summer class"
                    End If
                ElseIf iChoice <= 8 Then
                    sAns = "Some kid told me " & PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " used a fake ID to buy alcohol and " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " was outside the store waiting with him"
                ElseIf iChoice <= 10 Then
                    ' The roles are reversed in this sentence: p2 is the subject of the tweet, and
                    ' p1 is the suspected sender.
                    sAns = "There was a nasty tweet sent out about " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " and some of the players think it was done by " & PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " using a fake alias"
                End If
            End If
        ElseIf iType = 3 Then
            ' iType is reused here as a coin flip. It is passed ByVal, so the caller's value does
            ' not change. A roll of 50 or less keeps the argument order, and a higher roll swaps
            ' it.
            iType = RandomRange(1, 100)
            If iType <= 50 Then
                p1 = iPID1
                p2 = iPID2
            Else
                p1 = iPID2
                p2 = iPID1
            End If
            If iChoice = 1 Then
                ' The mutual texts mostly name both players as equals. Choices 2, 5, 6 and 7 still
                ' read as one player starting it, so the random order above decides who is named
                ' first.
                sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " and " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " were late to practice"
            ElseIf iChoice = 2 Then
                sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " took a hard foul from " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " and got up and shoved him back"
            ElseIf iChoice = 3 Then
                sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " and " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " spent most of practice trash talking with each other"
            ElseIf iChoice = 4 Then
                sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " and " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " had an argument over who's girlfriend was uglier"
            ElseIf iChoice = 5 Then
                sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " shoved " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " after a play and went to retaliate but the team broke it up"
            ElseIf iChoice = 6 Then
                sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " screamed at " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " for messing up a play and he told him what he could do with himself"
            ElseIf iChoice = 7 Then
                sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " made some joke about " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " and he didn't think it was funny and they argued about it"
            ElseIf iChoice = 8 Then
                sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " and " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " kept taking cheap shots at each other during a scrimmage"
            ElseIf iChoice = 9 Then
                sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " and " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " slacked off at practice because they were too busy messing around with each other"
            ElseIf iChoice = 10 Then
                sAns = PlayerList(p1).GetFirstName & " " & PlayerList(p1).GetLastName & " and " & PlayerList(p2).GetFirstName & " " & PlayerList(p2).GetLastName & " spent all practice trying to one up each other"
            End If
        End If
        ' Assigning to the function name sets the return value. It is the empty string whenever no
        ' branch matched.
        GetIncident = sAns
    End Function


End Module
