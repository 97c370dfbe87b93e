#Region "Imports"
Imports System.Security.Cryptography
Imports ElectricUI.Au.DataAccess

#End Region

Partial Module modProcesses
    ''' <summary>
    ''' Runs one night of team chemistry for every team in TeamList. A team takes part only if its
    ''' roll of RandomRange(1, 100) is 25 or less. A team that takes part goes through three steps
    ''' in a fixed order. The teammate pair step rolls incidents and collects small drift totals in
    ''' Adjust. The apply pass adds those totals and clamps AttitudeT to 1..100. The coach step
    ''' moves AttitudeC and clamps it. Every email branch writes a mail only when the team is
    ''' human-owned and its slot 1 coach is human.
    ''' </summary>
    Private Sub UpdateIntangibles()
        ' x and y are roster slot numbers passed to GetCurrentPlayers. In the pair step, x is the
        ' lower slot of a pair and y is always the higher one. In the apply and coach passes, x is
        ' simply the current player's slot.
        Dim x As Integer
        Dim y As Integer
        ' TeamNum walks TeamList by position. TeamIDX holds the TeamID read from that entry, and
        ' every later TeamList lookup for the team uses TeamIDX rather than TeamNum.
        Dim TeamNum As Integer
        Dim TeamIDX As Integer
        ' Adjust and Skip are indexed by roster slot 1..15, with index 0 unused. A team with more
        ' than 15 current players would raise IndexOutOfRangeException in the pair and apply
        ' loops.
        Dim Adjust(15) As Integer
        ' Skip(x) True means slot x still receives its Adjust total in the apply pass. Every slot
        ' starts True for each processed team, and a fight or shoving match sets it False for both
        ' players. Nothing sets it back to True until the next processed team resets the array.
        Dim Skip(15) As Boolean
        ' P holds the threshold that a roll is compared with, and it is recomputed before each
        ' use. In the pair step it is a sum of two Personality values. In the coach step it is a
        ' figure built from the slot 1 coach's Discipline and the player's Personality.
        Dim P As Integer
        ' Last has two jobs: it is the teammate index in the fight and shove spread loops, and
        ' afterwards it is the 1..5 email template choice.
        Dim Last As Integer
        ' Trade is set True when an InjuryID falls from 42 through 56: either player of a pair in
        ' the pair step, or the single player in the coach step. While it is True, the incident
        ' and complaint rolls for them are skipped.
        Dim Trade As Boolean
        Dim SkipPass As Boolean
        ' Affect takes each random roll in turn. Most checks draw a fresh value into it just
        ' before comparing. The drift check and the discipline check instead compare one drawn
        ' value against two thresholds.
        Dim Affect As Integer

        ' Shared by all four mail branches. Its contents only matter between a branch's assignment
        ' and the preparedInsert call that follows in the same branch.
        Dim SQLCommand As String
        Dim collection As List(Of insertParameterSQLite)
        ' Every mail branch assigns a new list before adding its eleven parameters, so this first
        ' instance is only a starting value and is never sent on its own.
        collection = New List(Of insertParameterSQLite)

        ' The team roll below is drawn once per team on each call. No state from a previous team's
        ' pass is read, because Adjust, Skip and the pair flags are all reset before use.
        For TeamNum = 1 To TeamList.Count
            'nightly roll to see if a player altercation occurs

            If RandomRange(1, 100) <= 25 Then
                ' Only teams that pass this roll get any chemistry processing tonight. SkipPass is
                ' reused below as a per-pair and per-player flag, and it is set afresh here for
                ' each team.
                SkipPass = True
            Else
                SkipPass = False
            End If

            ' A team that fails the roll is skipped entirely. Its players' AttitudeT and AttitudeC
            ' are neither changed nor clamped on this call.
            If SkipPass Then

                ' From here on the team is reached as TeamList.Item(TeamIDX), which indexes the
                ' list by the TeamID value rather than by the loop position TeamNum.
                TeamIDX = TeamList.Item(TeamNum).TeamID

                'Team Chemistry Issues - Players
                For x = 1 To 15
                    ' All 15 slots are reset, not just the first NumPlayers. Totals and flags left
                    ' from the previous processed team therefore cannot reach this roster, even if
                    ' this roster is smaller.
                    Adjust(x) = 0
                    Skip(x) = True
                Next

                ' Each unordered pair of roster slots is visited once, since y is always greater
                ' than x. With fewer than two players the loop body never runs.
                For x = 1 To TeamList.Item(TeamIDX).NumPlayers - 1
                    For y = x + 1 To TeamList.Item(TeamIDX).NumPlayers
                        ' Both flags are reset for every pair. As a result, an injury or
                        ' near-destiny result for one pair never carries over to the next pair.
                        Trade = False
                        SkipPass = False

                        ' Inside this With, the leading dot is player x. Player y is always
                        ' reached through the full GetCurrentPlayers(y) lookup.
                        With PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x))

                            ' Pairs where either player has an InjuryID from 42 through 56 get no
                            ' fight, shove or near-destiny roll.
                            If (.InjuryID >= 42 And .InjuryID <= 56) Then
                                Trade = True
                            ElseIf (PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).InjuryID >= 42 And PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).InjuryID <= 56) Then
                                Trade = True
                            End If

                            ' When Trade is True the whole roll block is skipped, but SkipPass is
                            ' still False from the reset above. An injured pair therefore still
                            ' takes part in the personality drift check further down.
                            If Trade = False Then
                                ' This is already False from the start of the pair. Within this
                                ' block, only the near-destiny branch sets it True.
                                SkipPass = False

                                ' Equal Destiny marks the clashing pair. The shoving roll below is
                                ' only reached when this fight roll misses.
                                If .Destiny = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).Destiny Then
                                    'bad players
                                    Affect = RandomRange(1, 30)

                                    ' A fight needs Affect = 1 from RandomRange(1, 30). Any other
                                    ' result falls through to the shoving roll in the Else branch.
                                    If Affect = 1 Then
                                        'fight
                                        .AttitudeT = Int(.AttitudeT * 0.97) - 3

                                        ' Worked example for the fight drop: AttitudeT 50 becomes
                                        ' Int(48.5) - 3 = 48 - 3 = 45. The same formula is then
                                        ' applied to player y, whose value is read and written
                                        ' through the full lookup. For low values the result can
                                        ' go to 0 or below, for example 2 becomes Int(1.94) - 3 =
                                        ' -2, and that is left for the apply pass to clamp.
                                        PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).AttitudeT = Int(PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).AttitudeT * 0.97) - 3

                                        'may have moderating affect on all

                                        For Last = 1 To TeamList.Item(TeamIDX).NumPlayers
                                            ' Every other teammate is paired with each fighter.
                                            ' When a 1..200 roll exceeds their summed Personality,
                                            ' both lose 1, so a combined Personality of 200 or
                                            ' more leaves no roll above it. Values may drop below
                                            ' 1 here; the apply pass after the pair loop clamps
                                            ' AttitudeT for the whole roster.
                                            If Last <> x And Last <> y Then


                                                ' Each teammate gets two separate rolls, one paired
                                                ' with fighter x and one with fighter y. So a
                                                ' teammate can lose up to 2 points from one fight,
                                                ' and each fighter can lose one point for every
                                                ' other teammate whose roll hits.
                                                P = .Personality + PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).Personality

                                                Affect = RandomRange(1, 200)
                                                ' The test is strict, so a roll equal to P causes no
                                                ' loss. Player x is changed through the With
                                                ' shortcut, and teammate Last through the full
                                                ' lookup.
                                                If Affect > P Then
                                                    .AttitudeT = .AttitudeT - 1
                                                    PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).AttitudeT = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).AttitudeT - 1
                                                End If

                                                P = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).Personality + PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).Personality

                                                Affect = RandomRange(1, 200)
                                                If Affect > P Then
                                                    PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).AttitudeT = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).AttitudeT - 1
                                                    PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).AttitudeT = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).AttitudeT - 1
                                                End If
                                            End If
                                        Next

                                        ' Emails need both a human-owned team and a human in coach
                                        ' slot 1. The mail is addressed to slot 1 but signed with
                                        ' the last name of the coach in slot 2.
                                        If TeamList.Item(TeamIDX).HumanOwned = True And CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).IsHuman Then
                                            'email for fight
                                            If ModGlobals.League.CoachLoaded = TeamList.Item(TeamIDX).GetCoachID(1) Then
                                                ' This text is spliced into a single-quoted
                                                ' JavaScript literal, so it must not contain an
                                                ' apostrophe.
                                                Dim navCoachEmail As String = "You have a team incident email that needs handling in your inbox!"
                                                ' The toast is shown only when the slot 1 coach is
                                                ' the coach currently loaded. The mail row below is
                                                ' written either way, as long as the human-owner
                                                ' gate above passed.
                                                g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" + navCoachEmail + "')")
                                            End If

                                            'clear list of parameters before reuse
                                            collection = New List(Of insertParameterSQLite)
                                            ' The sender is Coach followed by the slot 2 coach's
                                            ' last name, and the same name signs every body below.
                                            ' GetCoachID(2) must resolve to an entry in CoachList
                                            ' for both lines to work.
                                            collection.Add(New insertParameterSQLite With {.name = "@From", .value = "Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()})
                                            collection.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Team Incident Report"})
                                            ' Last is free to reuse as the template picker because
                                            ' the teammate loop above has finished with it.
                                            Last = RandomRange(1, 5)
                                            ' Last values 1 through 4 each pick a template, and
                                            ' any other value falls to the Else template, so a
                                            ' body is always assigned. Player x's names come from
                                            ' the With target, and player y's names come through
                                            ' the full lookup.
                                            If Last = 1 Then
                                                SQLCommand = "I hate to bring this up but you should know before the media does. " & .GetFirstName & " " & .GetLastName & " and " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetLastName & " got into a fight over a video game. You know how competitive these guys get - better give them a call and straighten this out." & "<br><br>Both player's attitudes have dropped as a result of this incident.<br><br><br>Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()
                                            ElseIf Last = 2 Then
                                                SQLCommand = "Apparently " & .GetFirstName & " " & .GetLastName & " took offense to something " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetLastName & " said and the F bombs were flying. I hope its nothing but you may want to address it with the guys. Maybe you should give them a call." & "<br><br>Both player's attitudes have dropped as a result of this incident.<br><br><br>Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()
                                            ElseIf Last = 3 Then
                                                SQLCommand = "Figured I should let you know that " & .GetFirstName & " " & .GetLastName & " and " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetLastName & " have been exchanging tweets and they're dogging each other pretty good. You should call them and tell them to grow up." & "<br><br>Both player's attitudes have dropped as a result of this incident.<br><br><br>Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()
                                            ElseIf Last = 4 Then
                                                SQLCommand = "I just wanted to bring this to your attention but I was walking by and overheard " & .GetFirstName & " " & .GetLastName & " and " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetLastName & " having a loud argument. I don't know how serious it was but I figured it was best to bring it to your attention so you can talk with the guys about this. Maybe you should give them a call." & "<br><br>Both player's attitudes have dropped as a result of this incident.<br><br><br>Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()
                                            Else
                                                SQLCommand = "So the rumor is that " & .GetFirstName & " " & .GetLastName & " and " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetLastName & " were arguing a bit but cooler heads finally prevailed. Still it might not be a bad idea to keep an eye on this situation." & "<br><br>Both player's attitudes have dropped as a result of this incident.<br><br><br>Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()
                                            End If

                                            ' SQLCommand holds the message body up to this line
                                            ' and is then overwritten with the INSERT text, so the
                                            ' message parameter must be added first.
                                            collection.Add(New insertParameterSQLite With {.name = "@Message", .value = SQLCommand})
                                            ' Day stores the league's current GameDate, so the
                                            ' mail carries the date of the night on which the
                                            ' incident was rolled.
                                            collection.Add(New insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate})
                                            ' CoachID here is the raw value from GetCoachID(1).
                                            ' TeamID below is read from that coach's CoachList
                                            ' entry.
                                            collection.Add(New insertParameterSQLite With {.name = "@CoachID", .value = TeamList.Item(TeamIDX).GetCoachID(1)})
                                            ' Teammate incident mails are flagged as needing
                                            ' action and carry Player 0. The coach complaints
                                            ' below instead carry the complaining player's
                                            ' PlayerID and no action flag.
                                            collection.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 1})
                                            collection.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                            collection.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                            collection.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                            collection.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).TeamID})
                                            ' Fights and shoving matches both use Type incident
                                            ' and Subject Team Incident Report, so the two can
                                            ' only be told apart by the Message text.
                                            collection.Add(New insertParameterSQLite With {.name = "@Type", .value = "incident"})
                                            ' Every mail branch uses this same column list, so the
                                            ' parameter names added above must stay in step with
                                            ' it.
                                            SQLCommand = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                                            ' The row goes to the database keyed by the receiving
                                            ' coach's CoachID. The sound plays only when that
                                            ' coach is the one loaded.
                                            g_ownerDB(CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).CoachID).preparedInsert(SQLCommand, collection, Nothing)
                                            If CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).CoachID = ModGlobals.League.CoachLoaded Then
                                                PlayNonLoopSound("app\sound\email.wav")
                                            End If
                                        End If

                                        ' Clearing Skip keeps both fighters out of the small ±1
                                        ' drift applied after the pair loop. Their own drop above
                                        ' stands in for it.
                                        Skip(x) = False
                                        Skip(y) = False
                                    Else
                                        ' This roll is reached only when the fight roll misses, so
                                        ' one pair gets at most one of the two incidents in a
                                        ' single visit.
                                        Affect = RandomRange(1, 100)
                                        ' A shoving match needs Affect = 1 from RandomRange(1,
                                        ' 100). Any other result leaves the equal-destiny pair
                                        ' with no incident, but the pair is still subject to the
                                        ' drift check below.
                                        If Affect = 1 Then
                                            'shoving match
                                            .AttitudeT = Int(.AttitudeT * 0.93) - 5

                                            ' Worked example for the shove drop: AttitudeT 50
                                            ' becomes Int(46.5) - 5 = 46 - 5 = 41. That is a
                                            ' larger loss than the fight formula gives for the
                                            ' same starting value (45).
                                            PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).AttitudeT = Int(PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).AttitudeT * 0.93) - 5

                                            'may have moderating affect on all

                                            For Last = 1 To TeamList.Item(TeamIDX).NumPlayers
                                                ' The spread works as after a fight, with the same
                                                ' strict Personality-sum test. Here each hit costs 2
                                                ' points instead of 1, so a teammate can lose up to
                                                ' 4 points from one shoving match.
                                                If Last <> x And Last <> y Then

                                                    P = .Personality + PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).Personality

                                                    Affect = RandomRange(1, 200)
                                                    If Affect > P Then
                                                        .AttitudeT = .AttitudeT - 2
                                                        PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).AttitudeT = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).AttitudeT - 2
                                                    End If

                                                    P = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).Personality + PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).Personality

                                                    Affect = RandomRange(1, 200)
                                                    If Affect > P Then
                                                        PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).AttitudeT = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).AttitudeT - 2
                                                        PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).AttitudeT = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(Last)).AttitudeT - 2
                                                    End If
                                                End If
                                            Next

                                            ' The same human-owner gate, toast rule and mail flags
                                            ' as the fight branch apply here. Only the five body
                                            ' templates differ.
                                            If TeamList.Item(TeamIDX).HumanOwned = True And CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).IsHuman Then
                                                If ModGlobals.League.CoachLoaded = TeamList.Item(TeamIDX).GetCoachID(1) Then
                                                    Dim navCoachEmail As String = "You have a team incident email that needs handling in your inbox!"
                                                    g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" + navCoachEmail + "')")
                                                End If

                                                'clear list of parameters before reuse
                                                collection = New List(Of insertParameterSQLite)
                                                collection.Add(New insertParameterSQLite With {.name = "@From", .value = "Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()})
                                                collection.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Team Incident Report"})
                                                ' The template choice works as for fights: Last
                                                ' values 1 through 4 pick a body, and any other
                                                ' value uses the Else body.
                                                Last = RandomRange(1, 5)
                                                If Last = 1 Then
                                                    ' Each shove body ends with a note that attitudes
                                                    ' dropped significantly, whereas the fight bodies
                                                    ' say only dropped. Each is signed with the slot 2
                                                    ' coach's last name.
                                                    SQLCommand = "Geez I hate to have to break this to you but " & .GetFirstName & " " & .GetLastName & " and " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetLastName & " just got done duking it out. I don't know if there's hope of fixing this but you can try giving them a call." & "<br><br>Both player's attitudes have dropped significantly as a result of this incident.<br><br><br>Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()
                                                ElseIf Last = 2 Then
                                                    SQLCommand = .GetFirstName & " " & .GetLastName & " just took a cheap shot at " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetLastName & " in the locker room. It's already all over social media. Good luck trying to sort this out." & "<br><br>Both player's attitudes have dropped significantly as a result of this incident.<br><br><br>Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()
                                                ElseIf Last = 3 Then
                                                    SQLCommand = "A bunch of guys just had to separate " & .GetFirstName & " " & .GetLastName & " and " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetLastName & ". Clearly these two don't like each other and it may be time to take drastic action to fix this." & "<br><br>Both player's attitudes have dropped significantly as a result of this incident.<br><br><br>Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()
                                                ElseIf Last = 4 Then
                                                    SQLCommand = "I just wanted to let you know but I was walking by and overheard " & .GetFirstName & " " & .GetLastName & " and " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetLastName & " having a very heated argument. I don't what started it but I had to bring it to your attention so you can talk with the guys about this. Maybe you should give them a call." & "<br><br>Both player's attitudes have dropped significantly as a result of this incident.<br><br><br>Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()
                                                Else
                                                    SQLCommand = "You know I don't know if we're running a basketball team or a day care. " & .GetFirstName & " " & .GetLastName & " and " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).GetLastName & " just had a shoving match over some girl. I wish they showed that kind of passion on the floor. Anyway maybe there's hope to sort this out but we might need to clear these guys out of here to help the locker room morale." & "<br><br>Both player's attitudes have dropped significantly as a result of this incident.<br><br><br>Coach " & CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(2)).GetLastName()
                                                End If

                                                collection.Add(New insertParameterSQLite With {.name = "@Message", .value = SQLCommand})
                                                collection.Add(New insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate})
                                                collection.Add(New insertParameterSQLite With {.name = "@CoachID", .value = TeamList.Item(TeamIDX).GetCoachID(1)})
                                                collection.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 1})
                                                collection.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                                collection.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                                collection.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                                collection.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).TeamID})
                                                collection.Add(New insertParameterSQLite With {.name = "@Type", .value = "incident"})
                                                SQLCommand = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                                                g_ownerDB(CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).CoachID).preparedInsert(SQLCommand, collection, Nothing)
                                                If CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).CoachID = ModGlobals.League.CoachLoaded Then
                                                    PlayNonLoopSound("app\sound\email.wav")
                                                End If
                                            End If

                                            Skip(x) = False
                                            Skip(y) = False
                                        End If
                                    End If

                                ElseIf Math.Abs(.Destiny - PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).Destiny) <= 5 Then
                                    'near bad players
                                    Affect = ModGlobals.RandomRange(1, 100)

                                    ' A near-destiny pair (Destiny within 5 but not equal) sets
                                    ' SkipPass when Affect is below 10, which keeps that pair out
                                    ' of the personality drift below.
                                    If Affect < 10 Then
                                        ' Setting SkipPass only blocks the drift check for this
                                        ' one pair. The Skip flags are untouched, so both players
                                        ' can still drift through their other pairs.
                                        SkipPass = True
                                    End If

                                End If
                            End If

                            ' A pair that already had a fight or shoving match still drifts here
                            ' while either member keeps Skip True, but the apply pass below only
                            ' uses Adjust for players whose Skip is still True.
                            If (Skip(x) = True Or Skip(y) = True) And SkipPass = False Then

                                P = .Personality + PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(y)).Personality

                                ' With P as the two Personality values summed, a roll at or below
                                ' P gives a chance of +1 each, a roll above P + 100 gives -1 each,
                                ' and anything between changes nothing. For P = 60: 1..60 may
                                ' gain, 61..160 nothing, above 160 lose. Once P reaches 100, no
                                ' roll can reach the loss branch.
                                Affect = ModGlobals.RandomRange(1, 200)
                                If Affect <= P Then
                                    ' A gain needs two hits: the first roll at or below P, then
                                    ' this second roll reaching 80. If the second roll falls
                                    ' short, the pair's totals are left unchanged.
                                    Affect = ModGlobals.RandomRange(1, 100)

                                    If Affect >= 80 Then
                                        ' Adjust totals build up across every pair a player
                                        ' belongs to. One player can gain from one pair and lose
                                        ' from another before the cap in the apply pass.
                                        Adjust(x) = Adjust(x) + 1
                                        Adjust(y) = Adjust(y) + 1
                                    End If
                                ElseIf Affect > P + 100 Then
                                    ' Example: with P = 60, a first roll of 170 takes 1 from both
                                    ' totals, while a roll of 150 falls between the two thresholds
                                    ' and changes nothing.
                                    Adjust(x) = Adjust(x) - 1
                                    Adjust(y) = Adjust(y) - 1
                                End If
                            End If
                        End With
                    Next
                Next

                'finally apply adjust
                For x = 1 To TeamList.Item(TeamIDX).NumPlayers
                    ' This pass covers the current roster only. Slots above NumPlayers keep their
                    ' reset values and are never read.
                    With PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x))
                        If Skip(x) = True Then
                            ' However many pairs added or took points, a player's net drift is
                            ' capped at +1 or -1.
                            If Adjust(x) > 1 Then
                                Adjust(x) = 1
                            ElseIf Adjust(x) < -1 Then
                                Adjust(x) = -1
                            End If

                            ' Example: totals of +3 and -2 are capped to +1 and -1, so an
                            ' AttitudeT of 40 ends at 41 or 39 respectively.
                            .AttitudeT = .AttitudeT + Adjust(x)
                        End If

                        ' This runs for every slot, including players whose Skip was cleared, so
                        ' fight and spread losses are clamped to 1..100 here.
                        If .AttitudeT <= 0 Then
                            .AttitudeT = 1
                        ElseIf .AttitudeT > 100 Then
                            .AttitudeT = 100
                        End If
                    End With
                Next


                'Team Chemistry Issues - Coach 
                For x = 1 To TeamList.Item(TeamIDX).NumPlayers
                    ' Each current player is compared with the team's slot 1 coach once per
                    ' processed night. This step changes only AttitudeC and never touches
                    ' AttitudeT.
                    With PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x))
                        ' Trade is reset for each player, so an earlier injured player does not
                        ' exclude the players after them.
                        Trade = False

                        ' A player with InjuryID 42 through 56 is left out of the coach step
                        ' entirely, including the AttitudeC clamp at the end.
                        If (.InjuryID >= 42 And .InjuryID <= 56) Then
                            Trade = True
                        End If

                        ' At this point SkipPass still holds whatever the last pair of the pair
                        ' step left in it. Resetting it here per player is what stops an earlier
                        ' near-destiny result from excusing this player from the discipline roll.
                        If Trade = False Then
                            ' send email if they approach coach
                            SkipPass = False

                            ' Players are compared against the coach in slot 1 only.
                            If .Destiny = CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).Destiny Then
                                'bad player with coach
                                Affect = RandomRange(1, 14)

                                ' The common complaint needs Affect = 1 from RandomRange(1, 14).
                                ' Any other value moves on to the rarer 1-in-50 check in the Else
                                ' branch, so a player receives at most one complaint drop per
                                ' night.
                                If Affect = 1 Then
                                    ' Example: Temper 10 gives Int(2.5) + 1 = 3 points off
                                    ' AttitudeC.
                                    .AttitudeC = .AttitudeC - (Int(CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).Temper / 4) + 1)

                                    ' The complaint mail is written only for a human-owned team
                                    ' with a human slot 1 coach. Unlike the teammate incidents,
                                    ' this branch shows no toast; it only plays the sound when the
                                    ' receiving coach is loaded.
                                    If TeamList.Item(TeamIDX).HumanOwned = True And CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).IsHuman Then
                                        'clear list of parameters before reuse
                                        collection = New List(Of insertParameterSQLite)
                                        ' The sender is the complaining player's full name, and
                                        ' each body below is signed the same way.
                                        collection.Add(New insertParameterSQLite With {.name = "@From", .value = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x)).GetLastName})
                                        collection.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Our Relationship"})
                                        ' There are five templates, keyed to Last values 1 through
                                        ' 5, and each ends with the player's first and last name
                                        ' taken from the With target.
                                        Last = RandomRange(1, 5)
                                        If Last = 1 Then
                                            SQLCommand = "I just wanted to let you know I'm not very happy with my relationship with you and the coaching staff here. I know there's been some rough patches but maybe we need to have a talk about things and work them out.<br><br><br>" & .GetFirstName & " " & .GetLastName()
                                        ElseIf Last = 2 Then
                                            SQLCommand = "Look, I think the you and the coaching staff has it out for me and that's not cool. Something has to be done about this.<br><br><br>" & .GetFirstName & " " & .GetLastName()
                                        ElseIf Last = 3 Then
                                            SQLCommand = "I have to tell you I'm really not gelling with the team staff. I get the feeling you and the other coaches don't like me. What's going on?<br><br><br>" & .GetFirstName & " " & .GetLastName()
                                        ElseIf Last = 4 Then
                                            SQLCommand = "The coaching staff and I are just not going to make this work I don't think. These guys are always all over me about everything. You might need to make some changes there if you know what I mean.<br><br><br>" & .GetFirstName & " " & .GetLastName()
                                        ElseIf Last = 5 Then
                                            SQLCommand = "I try not to complain about things but I just feel we are not getting along. I'm sure you think I am to blame but maybe we can have a talk and straighten some things out?<br><br><br>" & .GetFirstName & " " & .GetLastName()
                                        End If

                                        ' Both coach complaints use Type player_incident1 and
                                        ' Subject Our Relationship, so the two can only be told
                                        ' apart by the Message text.
                                        collection.Add(New insertParameterSQLite With {.name = "@Message", .value = SQLCommand})
                                        collection.Add(New insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate})
                                        collection.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).CoachID})
                                        collection.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                        collection.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                        collection.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                        collection.Add(New insertParameterSQLite With {.name = "@Player", .value = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x)).PlayerID})
                                        collection.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).TeamID})
                                        collection.Add(New insertParameterSQLite With {.name = "@Type", .value = "player_incident1"})
                                        SQLCommand = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                                        ' The row is stored in the owner database of the slot 1
                                        ' coach, keyed by that coach's CoachID, in the same way as
                                        ' the teammate incident mails.
                                        g_ownerDB(CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).CoachID).preparedInsert(SQLCommand, collection, Nothing)
                                        If CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).CoachID = ModGlobals.League.CoachLoaded Then
                                            PlayNonLoopSound("app\sound\email.wav")
                                        End If
                                    End If
                                Else
                                    ' This is reached only when the 1-in-14 roll misses. This
                                    ' rarer complaint costs Int(Temper / 2) + 1, so Temper 10
                                    ' takes 6 points.
                                    Affect = RandomRange(1, 50)
                                    If Affect = 1 Then
                                        .AttitudeC = .AttitudeC - (Int(CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).Temper / 2) + 1)

                                        ' The rarer complaint uses one fixed body instead of a
                                        ' template roll. Last is not touched here, and SQLCommand
                                        ' holds only the INSERT text.
                                        If TeamList.Item(TeamIDX).HumanOwned = True And CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).IsHuman Then
                                            'clear list of parameters before reuse
                                            collection = New List(Of insertParameterSQLite)
                                            collection.Add(New insertParameterSQLite With {.name = "@From", .value = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x)).GetLastName})
                                            collection.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Our Relationship"})
                                            collection.Add(New insertParameterSQLite With {.name = "@Message", .value = "Coach - I'm tired of the way you've been disrespecting me in front of the team lately. I'm willing to take criticism but I'm not going to just put up with you saying that kind of stuff to me.<br><br><br>" & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x)).GetFirstName & " " & PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x)).GetLastName})
                                            collection.Add(New insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate})
                                            collection.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).CoachID})
                                            collection.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                            collection.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                            collection.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                            collection.Add(New insertParameterSQLite With {.name = "@Player", .value = PlayerList.Item(TeamList.Item(TeamIDX).GetCurrentPlayers(x)).PlayerID})
                                            collection.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).TeamID})
                                            collection.Add(New insertParameterSQLite With {.name = "@Type", .value = "player_incident1"})
                                            SQLCommand = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                                            g_ownerDB(CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).CoachID).preparedInsert(SQLCommand, collection, Nothing)
                                            If CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).CoachID = ModGlobals.League.CoachLoaded Then
                                                PlayNonLoopSound("app\sound\email.wav")
                                            End If
                                        End If
                                    End If
                                End If

                            ElseIf Math.Abs(.Destiny - CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).Destiny) <= 5 Then
                                'near bad player with coach
                                Affect = RandomRange(1, 100)

                                ' Near-destiny players with Affect below 20 skip the discipline
                                ' roll. Players with equal Destiny always take it, whether or not
                                ' a complaint was sent.
                                If Affect < 20 Then
                                    SkipPass = True
                                End If
                            End If


                            ' Every player who is not injured and not excused by the near-destiny
                            ' roll reaches this discipline roll. It is the only place where
                            ' AttitudeC can rise.
                            If SkipPass = False Then
                                ' One roll is compared against both thresholds in the branch
                                ' below.
                                Affect = RandomRange(1, 100)
                                ' When Personality is at or under Discipline * 8, the gap is the
                                ' threshold for a 1..5 drop. Discipline 10 and Personality 50 give
                                ' 80 - 50 = 30.
                                If .Personality <= (CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).Discipline * 8) Then
                                    ' Personality is at most Discipline * 8 in this branch, so P
                                    ' is never negative here. With P = 0, a roll of at least 1
                                    ' cannot cause a drop.
                                    P = (CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).Discipline * 8) - .Personality

                                    If Affect <= P Then
                                        ' The drop size is a separate RandomRange(1, 5) roll, so
                                        ' this branch can cost more than the single point lost in
                                        ' the Else branch. This branch has no gain path at all.
                                        .AttitudeC = .AttitudeC - RandomRange(1, 5)
                                    End If
                                Else
                                    ' Example: Discipline 5 and Personality 50 give 40 + 40 - 50 =
                                    ' 30. The floor of 1 keeps a loss possible however high
                                    ' Personality is.
                                    P = 40 + ((CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).Discipline - 1) * 10) - .Personality

                                    If P < 1 Then
                                        P = 1
                                    End If
                                    If Affect <= P Then
                                        .AttitudeC = .AttitudeC - 1
                                    Else
                                        ' A fresh roll is drawn for the gain test, so the gain
                                        ' does not depend on how far the loss roll just missed.
                                        Affect = RandomRange(1, 100)
                                        ' This is reached only when the loss roll misses. The gain
                                        ' threshold rises with Personality and falls with
                                        ' Discipline: Personality 50 and Discipline 5 give 50 + 20
                                        ' - 40 = 30.
                                        P = .Personality + 20 - ((CoachList.Item(TeamList.Item(TeamIDX).GetCoachID(1)).Discipline - 1) * 10)

                                        ' If P is zero or negative, no gain is possible. For
                                        ' example, Personality 30 with Discipline 7 gives 30 + 20
                                        ' - 60 = -10.
                                        If Affect <= P Then
                                            .AttitudeC = .AttitudeC + 1
                                        End If
                                    End If
                                End If
                            End If
                            ' AttitudeC is kept in 1..100 only for players who went through this
                            ' step.
                            If .AttitudeC <= 0 Then
                                ' Example: AttitudeC 3 after a 6-point rare-complaint drop becomes
                                ' -3, and is raised to 1 here.
                                .AttitudeC = 1
                            ElseIf .AttitudeC > 100 Then
                                .AttitudeC = 100
                            End If
                        End If
                    End With
                Next
            End If
        Next
    End Sub
End Module
