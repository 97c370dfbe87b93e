' Simulates one drive by the ball handler in a half-court possession and sets the play flag that
' decides what the possession does next. Control first passes through checks for a stolen dribble
' and an offensive mistake. If neither happens and no foul is flagged, the handler is moved on the
' court according to position, defensive set and one-on-one result. Help defenders may slide over
' and leave a teammate open, and a rating-weighted roll then picks a shot or a pass to that
' teammate. Every path works by changing the shared mWorking court arrays and the mPossession
' flags rather than by returning a value, and most paths animate unless FastForward is on.
Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    'Variable used to determine if a possession is open or held ball

    'In game variables

    'Variable to control game working data

    'Variable to control possession in progress

    Private Sub Drive()

        ' intRandom is reused: first for the 1 to 5 spot picks in the relocation loops, and later
        ' for the 1 to 100 pass roll at the end.
        Dim intRandom As Integer
        ' bDefBlock links the positioning code to the decision at the end. It becomes True only
        ' when a help defender leaves his spot. That makes intOpenPlayer point at the vacated spot
        ' and allows the pass option.
        Dim bDefBlock As Boolean = False
        Dim bPassedOffDrive As Boolean
        Dim bOpenPlayerFound As Boolean
        ' intOpenPlayer holds a court spot index, not a player number. It stays 0 when no help
        ' defender moved, and the final decision then reads OffenseLocation(0).
        Dim intOpenPlayer As Integer
        ' This is a Boolean despite its prefix. It stays False unless CheckForOffenseMistake runs
        ' and returns True, and that call is made only when the dribble was not stolen and no foul
        ' is already flagged.
        Dim intStealMade As Boolean
        Dim bDribbleStolen As Boolean

        Dim miP As typPlayer = mInGame(mWorking.Possession, mWorking.PlayerWithBall)

        Dim intPossRoll As Integer = RandomRange(1, 100)

        'Check if the ball is stolen on the dribble
        bDribbleStolen = CheckForStolenDribble()

        ' FoulOnPlay is read after CheckForStolenDribble, so a foul present at that point also
        ' skips the offensive-mistake check.
        If bDribbleStolen = False And mWorking.FoulOnPlay = False Then
            intStealMade = CheckForOffenseMistake()
        End If

        ' The whole drive simulation runs only when there was no foul and no offensive mistake.
        ' The Else at the bottom handles those two outcomes, and the inner Else handles a stolen
        ' dribble.
        If mWorking.FoulOnPlay = False And intStealMade = False Then
            If bDribbleStolen = False Then
                '******FIND OPEN FOR LAYING IN THE LANE******
                If mWorking.BallPosition < 12 Or mWorking.BallPosition = 14 Then

                    ' With DefenseSet equal to 1 the drive is contested through CheckOneonOne. Any
                    ' other value takes the Else branch, which just moves the handler to a random
                    ' free spot and leaves the defense arrays alone.
                    If mPossession.DefenseSet = 1 Then

                        'Check for a one on one situation
                        Dim strOneonOne As String
                        ' Only the exact string "Offense" counts as a win for the ball handler.
                        ' Any other result falls to the defensive-stop branch.
                        strOneonOne = CheckOneonOne()
                        'Run Stats

                        If intDefender > 0 Then

                            ' intDefender is a class-level value that this method reads but never
                            ' assigns. Drives are charged to that defender only when it is above
                            ' zero.
                            mInGameStats(mWorking.Defenders, intDefender).DrivesFaced += 1

                        End If

                        If strOneonOne = "Offense" Then

                            'Run Offensive Stats

                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            ' The handler is cleared from his old spot and placed at 16. His
                            ' defender stays in DefenseLocation at the old spot, so any help that
                            ' arrives below is the only defense recorded at 16.
                            mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
                            mWorking.BallPosition = 16

                            'Check if the offensive player passed off the drive

                            'Code if player decides to pass or didnt pass off previous drive
                            'This is used to make sure they dont pass the ball back and forth forever.
                            'Once they pass off the drive one time, play will continue on possession

                            If mPossession.PassedOffDrive = False Then
                                ' Help defenders are tried in the order 15, 12, 13, and only the
                                ' first one that qualifies moves. A defender qualifies with
                                ' Rating_Block of 35 or more, or Rating_Defender of 25 or more.
                                ' For example, a defender at 15 with Block 20 and Defender 40
                                ' qualifies on the second test, moves to 16, and leaves spot 15 as
                                ' the open pass target.
                                If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 25) Then
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(15)
                                    mWorking.DefenseLocation(15) = 0
                                    bDefBlock = True
                                    intOpenPlayer = 15
                                ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 25) Then
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(12)
                                    mWorking.DefenseLocation(12) = 0
                                    bDefBlock = True
                                    intOpenPlayer = 12
                                ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 25) Then
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(13)
                                    mWorking.DefenseLocation(13) = 0
                                    bDefBlock = True
                                    intOpenPlayer = 13
                                End If

                                ' Only a help rotation brings the foul check in this branch. An
                                ' uncontested win at the one-on-one never sets FoulOnPlay here.
                                If bDefBlock = True Then
                                    'Run Foul on Pass function
                                    mWorking.FoulOnPlay = CheckForOffFoul()
                                End If
                            End If

                        Else

                            'Run Defensive Stats
                            mInGameStats(mWorking.Defenders, intDefender).DrivesStopped += 1

                            'Set variable to runt he loop
                            Dim bOpenSpot As Boolean = False

                            'Foul Check
                            mWorking.FoulOnPlay = CheckForOffFoul()


                            'Search for open player
                            If mWorking.BallPosition Mod 2 = 1 Then

                                ' For an odd ball position, both the offensive and defensive
                                ' entries at the current spot are cleared before a new spot is
                                ' chosen. This keeps the ball handler and his defender from
                                ' appearing in two places.
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0

                                ' The loop draws spots at random until it finds a free one among
                                ' 7, 11, 9, 13 and 15, and it has no exit otherwise. At least one
                                ' of those five spots must be empty when it starts.
                                Do Until bOpenSpot = True
                                    intRandom = RandomRange(1, 5)
                                    If intRandom = 1 Then
                                        'Check for open wing positions ****bOTTOM RIGHT****
                                        If mWorking.OffenseLocation(7) = 0 Then
                                            mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                            ' The defender follows the ball: the new spot gets the
                                            ' handler's DefendedBy value, so the stop keeps the
                                            ' same matchup at the new location.
                                            mWorking.DefenseLocation(7) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 7
                                            bOpenSpot = True
                                        End If
                                    ElseIf intRandom = 2 Then
                                        'Check for open baseline positions ****TOP RIGHT****
                                        If mWorking.OffenseLocation(11) = 0 Then
                                            mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(11) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 11
                                            bOpenSpot = True
                                        End If
                                    ElseIf intRandom = 3 Then
                                        'Check for open wing positions ****BOTTOM LEFT****
                                        If mWorking.OffenseLocation(9) = 0 Then
                                            mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(9) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 9
                                            bOpenSpot = True
                                        End If
                                    ElseIf intRandom = 4 Then
                                        'Check for open wing positions ****TOP LEFT****
                                        If mWorking.OffenseLocation(13) = 0 Then
                                            mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(13) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 13
                                            bOpenSpot = True
                                        End If
                                    ElseIf intRandom = 5 Then
                                        'Check for open player in the elbow position ****CENTER****
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 15
                                            bOpenSpot = True
                                        End If
                                    End If

                                Loop

                            Else

                                ' Even positions use a parallel set of spots: 6, 10, 8 and 12,
                                ' plus 15, which both sides share. The same rule applies: at least
                                ' one must be free, or the loop keeps drawing.
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0

                                Do Until bOpenSpot = True
                                    intRandom = RandomRange(1, 5)
                                    If intRandom = 1 Then
                                        'Check for open wing positions ****BOTTOM RIGHT****
                                        If mWorking.OffenseLocation(6) = 0 Then
                                            mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(6) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 6
                                            bOpenSpot = True
                                        End If
                                    ElseIf intRandom = 2 Then
                                        'Check for open baseline positions ****TOP RIGHT****
                                        If mWorking.OffenseLocation(10) = 0 Then
                                            mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(10) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 10
                                            bOpenSpot = True
                                        End If
                                    ElseIf intRandom = 3 Then
                                        'Check for open wing positions ****BOTTOM LEFT****
                                        If mWorking.OffenseLocation(8) = 0 Then
                                            mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(8) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 8
                                            bOpenSpot = True
                                        End If
                                    ElseIf intRandom = 4 Then
                                        'Check for open wing positions ****TOP LEFT****
                                        If mWorking.OffenseLocation(12) = 0 Then
                                            mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(12) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 12
                                            bOpenSpot = True
                                        End If
                                    ElseIf intRandom = 5 Then
                                        'Check for open player in the elbow position ****CENTER****
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 15
                                            bOpenSpot = True
                                        End If
                                    End If
                                Loop


                                ' A follow-up help check runs only after the even-side relocation.
                                ' It tests the spot the handler landed on against up to three
                                ' neighbouring defenders. A landing on 6, 10 or 8 matches none of
                                ' the cases, so no help moves.
                                If mPossession.PassedOffDrive = False Then
                                    If mWorking.BallPosition = 16 Then
                                        ' Help in this block uses a Rating_Defender threshold of
                                        ' 30 instead of 25. The helper is written into
                                        ' DefenseLocation2 at the ball's spot rather than into
                                        ' DefenseLocation.
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 15
                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 12
                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 13
                                        End If

                                    ElseIf mWorking.BallPosition = 15 Then
                                        ' For a handler now at 15, the candidates are 16, 12 and
                                        ' 13, tried in that order. The first qualifying defender
                                        ' leaves his spot, and that spot becomes intOpenPlayer.
                                        If mWorking.DefenseLocation(16) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(16)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(16)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(16)
                                            mWorking.DefenseLocation(16) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 16
                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 12
                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 13
                                        End If
                                    ElseIf mWorking.BallPosition = 12 Then
                                        ' For a handler now at 12, the candidates are 15, 8 and
                                        ' 13, tried in that order.
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 15
                                        ElseIf mWorking.DefenseLocation(8) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(8)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(8)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(8)
                                            mWorking.DefenseLocation(8) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 8
                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 13
                                        End If
                                    ElseIf mWorking.BallPosition = 13 Then
                                        ' For a handler now at 13, the candidates are 15, 9 and
                                        ' 12, tried in that order.
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 15
                                        ElseIf mWorking.DefenseLocation(9) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(9)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(9)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(9)
                                            mWorking.DefenseLocation(9) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 9
                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0
                                            bDefBlock = True
                                            intOpenPlayer = 12
                                        End If
                                    End If

                                End If

                            End If

                        End If

                    Else

                        'Set variable to run the loop
                        Dim bOpenSpot As Boolean = False

                        ' Position 1 must be tested before the Mod 2 test. Because 1 is odd, it
                        ' would otherwise use the odd-side list, and it has its own candidates:
                        ' 10, 11, 6, 7 and 14.
                        If mWorking.BallPosition = 1 Then
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0

                            ' In this branch, with no set defense, only OffenseLocation changes.
                            ' The defense arrays and bDefBlock are left alone, so the final
                            ' decision here always goes to a shot unless a foul is already set.
                            Do Until bOpenSpot = True
                                intRandom = RandomRange(1, 5)
                                If intRandom = 1 Then
                                    'Check for open baseline positions ****TOP RIGHT****
                                    If mWorking.OffenseLocation(10) = 0 Then
                                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 10
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 2 Then
                                    'Check for open baseline positions ****TOP RIGHT CORNER****
                                    If mWorking.OffenseLocation(11) = 0 Then
                                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 11
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 3 Then
                                    'Check for open wing positions ****BOTTOM RIGHT****
                                    If mWorking.OffenseLocation(6) = 0 Then
                                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 6
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 4 Then
                                    'Check for open baseline positions ****BOTTOM RIGHT CORNER****
                                    If mWorking.OffenseLocation(7) = 0 Then
                                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 7
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 5 Then
                                    'Check for open player in the elbow position ****CENTER****
                                    If mWorking.OffenseLocation(14) = 0 Then
                                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 14
                                        bOpenSpot = True
                                    End If
                                End If
                            Loop

                        ElseIf mWorking.BallPosition Mod 2 = 1 Then

                            ' Odd positions other than 1 pick from 7, 11, 9, 14 and 13. The loop
                            ' needs at least one of them to be free, or it keeps drawing.
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0

                            Do Until bOpenSpot = True
                                intRandom = RandomRange(1, 5)
                                If intRandom = 1 Then
                                    'Check for open wing positions ****BOTTOM RIGHT****
                                    If mWorking.OffenseLocation(7) = 0 Then
                                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 7
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 2 Then
                                    'Check for open baseline positions ****TOP RIGHT****
                                    If mWorking.OffenseLocation(11) = 0 Then
                                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 11
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 3 Then
                                    'Check for open wing positions ****BOTTOM LEFT****
                                    If mWorking.OffenseLocation(9) = 0 Then
                                        mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 9
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 4 Then
                                    'Check for open player in the elbow position ****CENTER****
                                    If mWorking.OffenseLocation(14) = 0 Then
                                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 14
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 5 Then
                                    'Check for open wing positions ****TOP LEFT****
                                    If mWorking.OffenseLocation(13) = 0 Then
                                        mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 13
                                        bOpenSpot = True
                                    End If
                                End If
                            Loop

                        Else


                            ' Even positions pick from 6, 10, 8, 14 and 12. As with the other
                            ' loops, at least one of these spots must be free for it to finish.
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0

                            Do Until bOpenSpot = True
                                intRandom = RandomRange(1, 5)
                                If intRandom = 1 Then
                                    'Check for open wing positions ****BOTTOM RIGHT****
                                    If mWorking.OffenseLocation(6) = 0 Then
                                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 6
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 2 Then
                                    'Check for open baseline positions ****TOP RIGHT****
                                    If mWorking.OffenseLocation(10) = 0 Then
                                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 10
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 3 Then
                                    'Check for open wing positions ****BOTTOM LEFT****
                                    If mWorking.OffenseLocation(8) = 0 Then
                                        mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 8
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 4 Then
                                    'Check for open player in the elbow position ****CENTER****
                                    If mWorking.OffenseLocation(14) = 0 Then
                                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 14
                                        bOpenSpot = True
                                    End If
                                ElseIf intRandom = 5 Then
                                    'Check for open wing positions ****TOP LEFT****
                                    If mWorking.OffenseLocation(12) = 0 Then
                                        mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 12
                                        bOpenSpot = True
                                    End If
                                End If
                            Loop
                        End If

                    End If

                    '***** FIND OPEN FOR DRIVE ******
                Else

                    ' The drive branch contests the drive only against a set defense with a known
                    ' defender. Either way, the handler ends up at 16 once this block finishes.
                    If mPossession.DefenseSet = 1 Then
                        If intDefender > 0 Then
                            Dim intBlockRoll As Integer = RandomRange(1, 100)

                            ' The defender stays in front when a 1 to 100 roll is at most
                            ' Rating_Defender minus 10. For example, a rating of 55 succeeds on
                            ' rolls of 1 to 45. A rating of 10 or less can never succeed.
                            If intBlockRoll <= mInGame(mWorking.Defenders, intDefender).Rating_Defender - 10 Then
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                                ' The defender who stayed in front moves with the ball from its
                                ' spot to 16. Help defenders are then recorded in DefenseLocation2
                                ' at 16, so they do not overwrite him.
                                mWorking.DefenseLocation(16) = intDefender
                                'Code if player decides to pass or didnt pass off previous drive
                                'This is used to make sure they dont pass the ball back and forth forever.
                                'Once they pass off the drive one time, play will continue on possession

                                If mPossession.PassedOffDrive = False Then

                                    ' The help order is 15, 12, 13, with thresholds of Block 35 or
                                    ' Defender 30. The first defender who qualifies vacates his
                                    ' spot and marks it as the open pass target.
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        bDefBlock = True
                                        intOpenPlayer = 15
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        bDefBlock = True
                                        intOpenPlayer = 12
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        bDefBlock = True
                                        intOpenPlayer = 13
                                    End If

                                End If
                            Else

                                'Code if player decides to pass or didnt pass off previous drive
                                'This is used to make sure they dont pass the ball back and forth forever.
                                'Once they pass off the drive one time, play will continue on possession

                                If mPossession.PassedOffDrive = False Then

                                    ' When the defender is beaten, help is not drawn from the
                                    ' ball's own spot. That spot is about to be cleared by the
                                    ' move to 16, so naming it as intOpenPlayer would leave no one
                                    ' there to receive the pass.
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) And mWorking.BallPosition <> 15 Then
                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        bDefBlock = True
                                        intOpenPlayer = 15
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) And mWorking.BallPosition <> 12 Then
                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        bDefBlock = True
                                        intOpenPlayer = 12
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) And mWorking.BallPosition <> 13 Then
                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        bDefBlock = True
                                        intOpenPlayer = 13
                                    End If

                                End If

                            End If
                        End If
                    End If

                    ' These lines run for every path through the drive branch, whatever happened
                    ' to the defense. The handler always ends the branch at spot 16.
                    mWorking.OffenseLocation(mWorking.BallPosition) = 0
                    mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
                    mWorking.BallPosition = 16

                End If


                'Check if Foul was committed on play

                'Check for pass if there is an open offensive player
                'Pass decision based on passing vs. scoring
                If mWorking.FoulOnPlay = False Then
                    ' The play becomes a shot if no help moved, if the handler's Rating_Passing is
                    ' below 30, if no offensive player stands on the vacated spot, or if the shot
                    ' clock is under 5. Or does not short-circuit, so
                    ' OffenseLocation(intOpenPlayer) is still read when intOpenPlayer is 0.
                    If bDefBlock = False Or mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing < 30 Or mWorking.OffenseLocation(intOpenPlayer) = 0 Or mWorking.ShotClock < 5 Then
                        Dim intRandomizer As Integer = 1
                        ' CheckAssistTakeaway is called with 1 before both shot outcomes in this
                        ' method. It is not called on the pass outcome.
                        CheckAssistTakeaway(intRandomizer)

                        mPossession.PlayerDecision = "Shot"
                        mPossession.PlayFlag = "CarryOutAction"
                        ' When FastForward is on, the decision and play flag are still set. No
                        ' animation runs, and control simply reaches the end of the method.
                        If FastForward = False Then
                            sMoveType = "HC"
                            AnimateMovement()
                            Exit Sub
                        End If

                    Else
                        intRandom = RandomRange(1, 100)
                        ' The pass chance is the handler's passing share of passing plus scoring,
                        ' truncated to a whole percent. For example, Passing 60 and Scoring 40
                        ' gives Int(0.6 × 100) = 60, so rolls of 1 to 60 pass. Passing is at least
                        ' 30 on this path, so the sum is never zero as long as Scoring is not
                        ' negative.
                        If intRandom <= Int((CDbl(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing) / (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring)) * 100) Then
                            mPossession.PassedOffDrive = True
                            ' The pass target is the teammate standing on the spot the help
                            ' defender left. Setting PassedOffDrive turns off every help-rotation
                            ' check above for later drives in this possession.
                            mPossession.PassTarget = mWorking.OffenseLocation(intOpenPlayer)
                            mPossession.PlayerDecision = "Pass"
                            mPossession.PlayFlag = "CarryOutAction"
                            If FastForward = False Then
                                sMoveType = "HC"
                                AnimateMovement()
                                Exit Sub
                            End If

                        Else
                            Dim intRandomizer As Integer = 1
                            CheckAssistTakeaway(intRandomizer)

                            mPossession.PlayerDecision = "Shot"
                            mPossession.PlayFlag = "CarryOutAction"
                            If FastForward = False Then
                                sMoveType = "HC"
                                AnimateMovement()
                                Exit Sub
                            End If

                        End If
                    End If

                Else
                    ' A foul flagged by CheckForOffFoul during the drive ends the possession here:
                    ' the ball is turned over, a new possession starts, and substitutions are
                    ' checked.
                    TurnoverBall()
                    NewPossession()
                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"
                    Exit Sub
                End If


            Else
                ' This path handles a stolen dribble: the ball changes hands first, then the steal
                ' animation plays, then NewPossession resets the possession state.
                TurnoverBall()
                If FastForward = False Then
                    sMoveType = "Steal"
                    AnimateMovement()
                End If

                NewPossession()

                ' After the steal, a fast break starts when a 1 to 100 roll is 20 or more and the
                ' ball position left after NewPossession is 3 or below, 6, or 7. In every other
                ' case play restarts at position 1 as a normal possession.
                If RandomRange(1, 100) >= 20 And (mWorking.BallPosition <= 3 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7) Then
                    mPossession.PlayFlag = "FastBreak"
                    Exit Sub
                Else
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "ContinuePossession"
                    Exit Sub
                End If

            End If

        Else
            ' Reached when a foul or an offensive mistake stopped the drive before it was
            ' simulated. A mistake without a foul is either a held ball or a turnover.
            If mWorking.FoulOnPlay = False And intStealMade = True Then

                'Check if held ball then result in a change of possession
                If bHeldBall = True Then
                    ' On a held ball, the possession arrow decides who keeps the ball. If it
                    ' matches the team in possession, that team keeps the ball and the inbound
                    ' starts from position 1 without calling TurnoverBall.
                    If mWorking.Possession = mWorking.PossessionArrow Then
                        mWorking.IsInbounds = False
                        mWorking.BallPosition = 1
                        CheckForSubs()
                        mPossession.PlayFlag = "ContinuePossession"
                    Else
                        TurnoverBall()
                        NewPossession()
                        ' Giving the ball to the other team on a held ball is treated like any
                        ' turnover: possession is swapped, a new possession starts, and the ball
                        ' is set for an inbound at position 0.
                        mWorking.IsInbounds = False
                        mWorking.BallPosition = 0
                        CheckForSubs()
                        mPossession.PlayFlag = "ContinuePossession"
                    End If
                    ' The arrow is flipped after every held ball, whichever team got the ball.
                    ChangeArrow()
                Else
                    ' An offensive mistake that is not a held ball is always a plain turnover,
                    ' with the new team inbounding from position 0.
                    TurnoverBall()
                    NewPossession()
                    mWorking.IsInbounds = False
                    mWorking.BallPosition = 0
                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"
                End If
            ElseIf mWorking.FoulOnPlay = True And intStealMade = False Then
                ' A foul without a steal makes the ball dead, and substitutions are checked before
                ' the play flag is set.
                mWorking.IsDeadball = True
                CheckForSubs()
                ' When Defenders is 0, the home team's foul total decides the result. At 7 or more
                ' team fouls the foul is treated as a shooting foul and free throws follow. Below
                ' 7, play just continues.
                If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 7 Then
                    mPossession.IsShootingFoul = True
                    ' The number of foul shots stored depends only on whether the defending team
                    ' has fewer than 10 team fouls.
                    If mWorking.TeamFoulsHome < 10 Then
                        mPossession.FoulShotsLeft = 11
                    Else
                        mPossession.FoulShotsLeft = 2
                    End If
                    mPossession.PlayFlag = "ShootFreeThrow"
                ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 7 Then
                    mPossession.PlayFlag = "ContinuePossession"
                End If

                ' When Defenders is 1, the same rule applies using the away team's foul total. A
                ' Defenders value other than 0 or 1 leaves the play flag unchanged.
                If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 7 Then
                    mPossession.IsShootingFoul = True
                    If mWorking.TeamFoulsAway < 10 Then
                        mPossession.FoulShotsLeft = 11
                    Else
                        mPossession.FoulShotsLeft = 2
                    End If
                    mPossession.PlayFlag = "ShootFreeThrow"
                    Exit Sub
                ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 7 Then
                    mPossession.PlayFlag = "ContinuePossession"
                End If
            End If

        End If

    End Sub

End Class
