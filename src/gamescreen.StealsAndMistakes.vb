' Simulates the turnover side of a basketball possession. It rolls for steals on dribbles and
' passes, checks whether a pass beats the defensive set, and rolls for ten-second violations and
' unforced offensive mistakes. Each check reads the shared game state in mWorking, mPossession,
' mInGame and mTeam, indexed by team and player slot 1 to 5. Each check adds a random roll to a
' rating-based score and compares the result against a threshold or an opposing score. On success
' it writes back to that state, for example dead-ball flags, the Steals stat, PlayerWithBall or
' the play-by-play text. The shared intDefender field holds the defender chosen by the steal
' checks and by the mistake check.
Imports ElectricUI
Imports ElectricUI.CustomDisplayObjects
Imports EVVITO.ModGlobals
Imports EVVITO.ModDatabase
Imports System.Data.SQLite

Partial Public Class gamescreen : Inherits BasePageHandler : Implements ElectricUI.ICustomPageBackground

#Region "Game Functions"

    ''' <summary>
    ''' Returns True only for a clean steal. On a foul it returns False even when the steal roll
    ''' won, and it credits the steal to intDefender.
    ''' </summary>
    Public Function CheckForStolenDribble() As Boolean

        ' Compares:
        ' Defender's Steal versus Dribbler's Handling

        Dim intStealDef As Integer
        Dim intHandlOff As Integer
        Dim ReturnValue As Boolean
        Dim intR As Integer

        ' Ball position 0 uses the ball handler's assigned man. Any other position uses whoever
        ' the zone has stationed there, and a zone defender gets a slightly higher flat bonus.
        If mWorking.BallPosition = 0 Then

            ' Getting defender's total avg steal rating
            intStealDef = mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Steal
            If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Position <= 2 Then
                ' Example: steal rating 80 at position 1 gives Int(16)+2 = 18 before pressure,
                ' energy and the random roll.
                intStealDef = CInt(Int(intStealDef * 0.2) + 2)
            Else
                intStealDef = CInt(Int(intStealDef * 0.1) + 0)
            End If
            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        ElseIf mWorking.DefenseLocation(mWorking.BallPosition) > 0 Then
            ' They are in a zone and are attempting to steal
            intStealDef = mInGame(mWorking.Defenders, mWorking.DefenseLocation(mWorking.BallPosition)).Rating_Steal
            If mInGame(mWorking.Defenders, mWorking.DefenseLocation(mWorking.BallPosition)).Position <= 2 Then
                intStealDef = CInt(Int(intStealDef * 0.2) + 4)
            Else
                intStealDef = CInt(Int(intStealDef * 0.1) + 2)
            End If
            intDefender = mWorking.DefenseLocation(mWorking.BallPosition)
        Else
            ' Essentially don't check this player.  Since they aren't involved in what is happening
            intStealDef = -1000
            intDefender = 0
        End If

        ' Getting offense's avg handle rating
        intHandlOff = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling
        ' Halves handling when the player's Position value is more than two above his slot number
        ' in PlayerWithBall.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position > mWorking.PlayerWithBall + 2 Then
            intHandlOff = CInt(Int(intHandlOff * 0.5))
        End If

        ' Bonus for defense in tighter defensive set
        If mPossession.DefensePressure <= 2 Then
            intStealDef = intStealDef - 5
        ElseIf mPossession.DefensePressure >= 4 Then
            intStealDef = intStealDef + 2
        End If

        ' Logic for Energy on Players
        Dim intPerc As Integer
        If intDefender > 0 Then
            ' Int((100 - energy) / 10) turns missing energy into a penalty of 0 to 10 points. For
            ' example, 75 energy costs Int(2.5) = 2.
            intPerc = Int((100 - mInGame(mWorking.Defenders, intDefender).Rating_CurrentEnergy) / 10)
            intStealDef = intStealDef - intPerc
        End If
        intPerc = Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10)
        intHandlOff = intHandlOff - intPerc

        intR = RandomRange(1, 50)
        intStealDef = intStealDef + intR

        ' The handler's roll spans 1 to 180, against 1 to 50 for the defender. With handling 70
        ' and full energy the handler totals at least 71, so an 18-point defender, who tops out at
        ' 70 even with the pressure bonus, cannot win.
        intR = RandomRange(1, 180)
        intHandlOff = intHandlOff + intR

        ' Only defense sets 1 and 6 keep a steal score. Every other set zeroes it, so a steal then
        ' needs the handler's total to fall below zero.
        If Not mPossession.DefenseSet = 1 And Not mPossession.DefenseSet = 6 Then
            intStealDef = 0
        End If

        If intStealDef > intHandlOff Then
            ReturnValue = True
        Else
            ReturnValue = False
        End If

        ' Fouls are rolled only in sets 1 and 6, and only after the steal outcome is known. This
        ' order lets a foul override a winning steal roll.
        If Not mPossession.DefenseSet = 1 And Not mPossession.DefenseSet = 6 Then
            mWorking.FoulOnPlay = False
        Else
            mWorking.FoulOnPlay = CheckForFoul(True)
        End If

        ' Handle PBP
        If mWorking.FoulOnPlay = True Then
            ReturnValue = False
        ElseIf ReturnValue = True And mWorking.FoulOnPlay = False Then
            mInGameStats(mWorking.Defenders, intDefender).Steals = mInGameStats(mWorking.Defenders, intDefender).Steals + 1
            mWorking.BasketScored = False
            DisplayPBP("DribbleStolen")
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns False unless the current offensive set is first allowed against the defensive set
    ''' and then wins a roll weighted by team awareness. Defense sets other than 1 to 5 leave
    ''' bWorking False, so they always return False.
    ''' </summary>
    Private Function CheckRightPass() As Boolean

        ' Purpose of this function is to check if the player in possession gets a good pass off

        Dim ReturnValue As Boolean = False
        Dim bWorking As Boolean
        Dim intW as Integer
        Dim intOff As Integer
        Dim intDef As Integer
        Dim intR As Integer

        If mPossession.DefenseSet = 1 Then ' Playing Triangle

            ' Pass overload on first 7 plays (vs triangle, never pass on last 3)
            If mPossession.OffenseSet <= 7 Then
                bWorking = True
            Else
                bWorking = False 
            End If

        ElseIf mPossession.DefenseSet = 2 Then ' Playing 2-3-2
            ' For offense sets below 8, the five defenders' awareness averaging 50 or more shuts
            ' the pass down before any roll.
            If mPossession.OffenseSet < 8 Then   ' Unless dribbling
                intOff = 0
                For intW = 1 To 5      ' Take average from all defenders
                    intOff = intOff + mInGame(mWorking.Defenders, intW).Rating_DefenseAware(mPossession.DefenseSet)
                Next
                If Int(intOff / 5) >= 50 Then
                    bWorking = False
                Else

                    bWorking = True
                End If
            ElseIf mPossession.OffenseSet = 8 Or mPossession.OffenseSet = 10 Then
                intR = RandomRange(1, 100)
                If intR <= 25 Then
                    bWorking = True
                Else
                    bWorking = False
                End If

            Else
                ' Offense sets above 10 pass this step, but the final check requires 10 or below,
                ' so they still return False.
                bWorking = True
            End If

        ElseIf mPossession.DefenseSet = 3 Then ' Playing 3-2-1-1 Zone 
            If mPossession.OffenseSet < 8 Then   ' Unless dribbling
                intOff = 0
                For intW = 1 To 5      ' Take average from all defenders
                    intOff = intOff + mInGame(mWorking.Defenders, intW).Rating_DefenseAware(mPossession.DefenseSet)
                Next
                If Int(intOff / 5) >= 50 Then
                    bWorking = False
                Else
                    bWorking = True
                End If
            ElseIf mPossession.OffenseSet = 9 Or mPossession.OffenseSet = 10 Then
                intR = RandomRange(1, 100)
                If intR <= 25 Then
                    bWorking = True
                Else
                    bWorking = False
                End If
            Else
                bWorking = True
            End If

        ElseIf mPossession.DefenseSet = 4 Or mPossession.DefenseSet = 5 Then ' Playing any man to man
            If mPossession.OffenseSet < 8 Then       ' Unless dribbling
                intOff = 0
                For intW = 1 To 5      ' Take average from all defenders
                    intOff = intOff + mInGame(mWorking.Defenders, intW).Rating_DefenseAware(mPossession.DefenseSet)
                Next
                If Int(intOff / 5) >= 50 Then
                    bWorking = False
                Else
                    bWorking = True
                End If
            ElseIf mPossession.OffenseSet = 8 Or mPossession.OffenseSet = 9 Then
                intR = RandomRange(1, 100)
                If intR <= 25 Then
                    bWorking = True
                Else
                    bWorking = False
                End If
            Else
                bWorking = True
            End If

        End If
        ' Final part of this formula.  Roll dice to see if they beat defensive set
        If bWorking = True And mPossession.OffenseSet <= 10 Then
            intOff = 0
            intDef = 0
            For intW = 1 To 5
                intOff = intOff + mInGame(mWorking.Possession, intW).Rating_OffenseAware(mPossession.OffenseSet)
                intDef = intDef + mInGame(mWorking.Defenders, intW).Rating_DefenseAware(mPossession.DefenseSet)
            Next
            intOff = Int(intOff / 5)
            ' Worked example: offense awareness averaging 80 and defense averaging 60 give Int(60
            ' * 0.95) = 57, then Int(80 * 0.43) = 34. The pass succeeds on rolls of 1 to 34.
            intDef = Int(intDef / 5 * 0.95)
            intOff = Int(intOff * (1 - (intDef / 100)))
            intR = RandomRange(1, 100)
            If intR <= intOff Then
                ReturnValue = True
            Else
                ReturnValue = False
            End If
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' On success it hands the ball to intDefender and credits him with the steal. The score uses
    ''' the passer in PotentialAssistBy, but energy is read from the current ball handler and that
    ''' handler's assigned defender.
    ''' </summary>
    Public Function CheckForStolenPass() As Boolean

        ' Compares:
        ' Defender's Steal versus Passer's Ball Handling,
        '     and award bonus if the player is far away from the ball
        ' logic a little bit different than the other steal logic

        Dim intStealDef As Integer
        Dim intHandlOff As Integer
        Dim ReturnValue As Boolean
        Dim intW As Integer
        Dim intR As Integer

        If mPossession.DefenseSet = 1 Or mPossession.DefenseSet = 6 Then
            ' Playing Circle or Triangle and looking to steal from dribbler
            intStealDef = mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Steal * 0.2 + 35
            If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Position <= 2 Then
                intStealDef = intStealDef + 1
            Else
                intStealDef = intStealDef - 5
            End If
            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy

        ElseIf mPossession.DefenseSet <= 5 Then
            ' Playing in a zone, checking who has the ball
            intDefender = mWorking.DefenseLocation(mWorking.BallPosition)
            If intDefender > 0 Then
                intStealDef = mInGame(mWorking.Defenders, intDefender).Rating_Steal * 0.5 + 50
                If mInGame(mWorking.Defenders, intDefender).Position <= 2 Then
                    intStealDef = intStealDef + 1
                Else
                    intStealDef = intStealDef - 3
                End If
                Dim intTemp As Integer = 0
                For intW = 1 To 5
                    intTemp = intTemp + mInGame(mWorking.Defenders, intW).Rating_DefenseAware(mPossession.DefenseSet)
                Next
                ' Average team awareness plus 35, capped at 100, becomes a percentage applied to
                ' the steal score. An average of 50 gives 85%.
                intTemp = CInt(Int(intTemp / 5) + 35)
                If intTemp > 100 Then intTemp = 100
                intStealDef = CInt(Int(intStealDef * (intTemp / 100)))
            Else
                intStealDef = -100
                intDefender = 0
            End If
            ' Distance bonus
            If mWorking.BallPosition <= 5 Then        ' Close to scoring position
                intStealDef = intStealDef * 1
            ElseIf mWorking.BallPosition <= 9 Then     ' 3pt line
                intStealDef = Int(intStealDef * 1.025)
            ElseIf mWorking.BallPosition <= 11 Or mWorking.BallPosition = 14 Then ' Far
                intStealDef = Int(intStealDef * 1.05)
            Else                                      ' Very Far
                intStealDef = Int(intStealDef * 1.1)
            End If
        End If

        ' Getting offense's avg handle rating
        intHandlOff = 40 + Int(0.25 * mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Handling)
        If mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Position > mWorking.PotentialAssistBy + 2 Then
            intHandlOff = Int(intHandlOff * 0.5)
        End If

        ' If I am just running all over the other team, makes it harder to steal
        If mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense >= 1.25 Then
            intStealDef = CInt(Int(intStealDef * 0.8))
        ElseIf mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense < 0.75 Then
            intStealDef = CInt(Int(intStealDef * 1.025))
        End If

        ' If I am up by a lot, makes it harder to steal
        If mWorking.Defenders = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then
            intStealDef = CInt(Int(intStealDef * 0.5))
        ElseIf mWorking.Defenders = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then
            intStealDef = CInt(Int(intStealDef * 0.5))
        End If


        ' Logic for Energy on Players
        Dim intPerc As Integer
        intPerc = Int((100 - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_CurrentEnergy) / 10)
        intStealDef = intStealDef - intPerc
        intPerc = Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10)
        intHandlOff = intHandlOff - intPerc

        ' A missing defender overrides the score to -100 after all modifiers, so the modifiers
        ' cannot revive it.
        If intDefender > 0 Then
            intR = RandomRange(1, 60)
            intStealDef = intStealDef + intR
        Else
            intStealDef = -100
        End If

        ' The handling roll of 15 to 194 dwarfs the defender's 1 to 60. In the set-1 example, 51
        ' to 110 against 75 to 254 makes steals uncommon.
        intR = RandomRange(15, 194)
        intHandlOff = intHandlOff + intR

        If intStealDef > intHandlOff Then
            ReturnValue = True
        Else
            ReturnValue = False
        End If

        If ReturnValue = True Then
            mInGameStats(mWorking.Defenders, intDefender).Steals = mInGameStats(mWorking.Defenders, intDefender).Steals + 1
            mWorking.BasketScored = False
            mWorking.PlayerWithBall = intDefender
            DisplayPBP("PassStolen")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' A 1-in-100 chance becomes 11 in 100 when the ball handler's assigned defender has
    ''' Rating_Defender 90 or more. That is because rolls of 90 to 100 then exceed 99.
    ''' </summary>
    Public Function CheckForTenSeconds() As Boolean

        Dim ReturnValue As Boolean
        Dim intChance As Integer = 0

        intChance = RandomRange(1, 100)
        If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender >= 90 Then
            intChance = intChance + 10
        End If

        If intChance > 99 Then
            ReturnValue = True
            ' A violation makes the ball dead with no inbound or timeout pending, and resets the
            ' shot clock before the play-by-play is shown.
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            ResetShotClock(True)
            DisplayPBP("TenSeconds")
        Else
            ReturnValue = False
        End If

        Return ReturnValue


    End Function

    ''' <summary>
    ''' Rolls 1 to 1200 against a chance built from missing handling, so even a zero-handling
    ''' dribbler sits near 45 in 1200. It also sets bHeldBall and intDefender for the code that
    ''' follows.
    ''' </summary>
    Public Function CheckForOffenseMistake() As Boolean

        ' Poor handling rating, modified by the defense set and the team offense ratings

        ' Take into account energy

        Dim ReturnValue As Boolean
        Dim intChance As Integer = 0
        Dim intRoll As Integer
        Dim intEnergy As Integer

        ' Cleared at the start so a held ball from an earlier call never carries over.
        bHeldBall = False

        intRoll = RandomRange(1, 1200)
        If mPossession.PlayerDecision = "Shot" Then
            intChance = CInt(Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling) * 0.50))
        ElseIf mPossession.PlayerDecision = "Pass" Then
            ' Passes weigh the passer in PotentialAssistBy at the highest factor, 0.55. That rises
            ' 1.5 times more when the position-versus-slot test used in the steal checks trips.
            intChance = CInt(Int((100 - mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Handling) * 0.55))
            If mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Position > mWorking.PotentialAssistBy + 2 Then
                intChance = CInt(Int(intChance * 1.5))
            End If
        Else
            intChance = CInt(Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling) * 0.45))
        End If

        ' Modify by defense set 
        If mPossession.DefenseSet >= 6 Then
            intChance = intChance + 2
        End If

        ' Adjust for crazy scenarios in offense vs. defense
        If mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense >= 1.25 Then
            intChance = CInt(Int(intChance * 0.9))
        ElseIf mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense < 0.55 Then
            intChance = CInt(Int(intChance * 1.15))
        End If

        ' Adjust for energy
        intEnergy = CInt(Int((100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10))
        ' Energy is taken from the ball handler even on passes. Example: a dribbler with handling
        ' 60 and energy 80 gets Int(40 * 0.45) + 2 = 20, about a 1.7% chance.
        intChance = intChance + intEnergy

        If intChance >= intRoll Then
            ReturnValue = True
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            ResetShotClock(True)
            If mPossession.PlayerDecision = "Shot" Then
                DisplayPBP("BadShotDribble")
            ElseIf mPossession.PlayerDecision = "Pass" Then
                DisplayPBP("BadPass")
            Else
                ' One in ten dribbling mistakes is reported as a held ball and flagged through
                ' bHeldBall. The rest are bad dribbles.
                If RandomRange(1, 100) <= 10 Then
                    bHeldBall = True
                    DisplayPBP("HeldBall")
                Else
                    bHeldBall = False
                    DisplayPBP("BadDribble")
                End If

            End If

            ' Records the ball handler's assigned defender so the following steal handling knows
            ' whom to credit.
            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy    'For any stolen balls
        Else
            ReturnValue = False

        End If

        Return ReturnValue

    End Function

#End Region


End Class
