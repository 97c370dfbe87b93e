' Resolves one shot attempt in the 2D game and maps court spots to the ball's screen pixels.
' GetShotResult reads the shared mWorking state (ball position, possession, scores, momentum, shot
' clock) along with player ratings in mInGame and mPlayers and settings in mTeam and mCoach. It
' builds a success threshold, intTotal, and compares it with a random roll. It writes the outcome
' back into mWorking and mPossession (scored, inbounds, foul and free-throw count), so callers
' should read those fields after the call. GetLeftBallCord and GetTopBallCord are plain lookups
' from spot, half and possession to x and y pixels.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Rebar
Imports System.Drawing.Drawing2D

Imports ElectricUI
Imports ElectricUI.Controls

Imports System.Data.SQLite
Imports edtFTPnet
Imports System.Math
Imports System.Net.Mail

Partial Public Class gamescreen2d

    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground

#Region "Loaded Variables"

#End Region

#Region "Variables"

#End Region

    ''' <summary>
    ''' Returns "3 Points", "2 Points", "Miss", "Block" or "Block2"; the shot succeeds when the roll
    ''' is at or below intTotal, so every adjustment below moves the make chance in rating points.
    ''' </summary>
    Public Function GetShotResult() As String
        ' Taken before a make can call ResetShotClock, so SecondsOff keeps the shot-clock value at
        ' the moment of the shot.
        mWorking.SecondsOff = mWorking.ShotClock

        Dim strResult As String
        Dim intTotal As Integer = 0
        Dim intRoll As Integer = 0
        Dim intBlock As Integer
        Dim intBlock2 As Integer
        Dim intDoubleTeam As Integer
        Dim intDoubleTeam2 As Integer

        'Random Roll
        If mWorking.BallPosition <= 5 Then
            ' Longer shots get a larger roll ceiling, so the same rating converts less often: a
            ' total of 60 covers less of a 1 to 105 range than of a 1 to 80 range.
            intRoll = ModGlobals.RandomRange(1, 105)
        ElseIf mWorking.BallPosition <= 9 Then
            intRoll = ModGlobals.RandomRange(1, 90)
        Else
            intRoll = ModGlobals.RandomRange(1, 80)
        End If

        'Inside Shot
        If bPutback Then

            ' Putbacks skip the team-defense, fatigue, assist and momentum steps used for normal
            ' shots, but still face the block, rebound and foul steps below.
            If mWorking.BallPosition = 16 Then
                intTotal = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD
            Else
                ' Away from spot 16 the ratings are blended, e.g. FGI 50 and FGD 70 give Int(10 +
                ' 56) = 66.
                intTotal = Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.2) + (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD * 0.8))
            End If


            'Normal Shot

        Else

            ' Spots 1 to 5 use the 3PT rating, 6 to 11 and 14 use FGJ, 12 and 13 use FGI, 15 a
            ' 40/60 mix of FGI and FGD, and 16 FGD alone; a spot above 16 leaves intTotal at 0.
            If mWorking.BallPosition <= 5 Then
                intTotal = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_3PT
            ElseIf (mWorking.BallPosition < 12) Or (mWorking.BallPosition = 14) Then
                intTotal = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGJ
            ElseIf mWorking.BallPosition < 15 Then
                intTotal = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI
            ElseIf mWorking.BallPosition = 15 Then
                intTotal = Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.4) + (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD * 0.6))
            ElseIf mWorking.BallPosition = 16 Then
                intTotal = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD
            End If

            'Check Defense
            If mWorking.Defenders = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then
                ' When the defending side leads by 20 or more, weaker TeamDefense tiers only raise
                ' the total: 42 falls in the 40 tier, so 60 becomes Int(60 * 1.1) = 66.
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    intTotal = Int(intTotal * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    intTotal = Int(intTotal * 1.05)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    intTotal = Int(intTotal * 1.1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    intTotal = Int(intTotal * 1.15)
                Else
                    intTotal = Int(intTotal * 1.2)
                End If
            ElseIf mWorking.Defenders = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then
                ' Same tiers as the branch above, for side 1 defending with a lead of 20 or more.
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    intTotal = Int(intTotal * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    intTotal = Int(intTotal * 1.05)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    intTotal = Int(intTotal * 1.1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    intTotal = Int(intTotal * 1.15)
                Else
                    intTotal = Int(intTotal * 1.2)
                End If
            ElseIf (mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense) >= 1.25 Then
                ' Reached when the possessing team's TeamOffense is at least 1.25 times the
                ' defenders'; strong defenses trim the total a little and weak ones add up to 5
                ' percent.
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    intTotal = Int(intTotal * 0.95)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    intTotal = Int(intTotal * 0.97)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    intTotal = Int(intTotal * 0.99)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    intTotal = Int(intTotal * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 25 Then
                    intTotal = Int(intTotal * 1.01)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 20 Then
                    intTotal = Int(intTotal * 1.03)
                Else
                    intTotal = Int(intTotal * 1.05)
                End If
            ElseIf (mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense) < 0.55 Then
                ' Offense ratio below 0.55: the cuts are larger here, down to 0.85 for TeamDefense
                ' 50 or more, and the multiplier never exceeds 1.
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    intTotal = Int(intTotal * 0.85)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    intTotal = Int(intTotal * 0.9)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    intTotal = Int(intTotal * 0.93)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 35 Then
                    intTotal = Int(intTotal * 0.95)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    intTotal = Int(intTotal * 0.97)
                Else
                    intTotal = Int(intTotal * 1)
                End If
            Else
                ' Ratios from 0.55 up to 1.25 land here, with multipliers from 0.92 to 1.1; Int
                ' truncates after every multiplication.
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    intTotal = Int(intTotal * 0.92)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    intTotal = Int(intTotal * 0.95)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    intTotal = Int(intTotal * 0.98)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    intTotal = Int(intTotal * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 25 Then
                    intTotal = Int(intTotal * 1.02)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 20 Then
                    intTotal = Int(intTotal * 1.05)
                Else
                    intTotal = Int(intTotal * 1.1)
                End If
            End If

            Dim intPenalty As Integer
            ' Fatigue penalty: energy 72 gives Int(18 / 10) = 1; energy above 90 makes the penalty
            ' negative, so 100 adds 1 to the total.
            intPenalty = Int((90 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10)
            intTotal = intTotal - intPenalty

            ' Only a recorded passer changes the total, read from mPlayers: passing 90 or more
            ' adds 1, 45 or less subtracts 1, anything between leaves it.
            If mWorking.PotentialAssistBy <> 0 Then
                If mPlayers(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then
                    intTotal = intTotal + 1
                Else
                    If mPlayers(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing <= 45 Then
                        intTotal = intTotal - 1
                    End If
                End If
            End If

            'Handle Momentum for Home
            If mWorking.Possession = 0 And mWorking.Momentum > 0 Then
                ' Momentum only helps the side it favours: home with Momentum 12 adds Int(12 / 5)
                ' = 2, away with Momentum -12 adds the same 2.
                intTotal = intTotal + Int(mWorking.Momentum / 5)
                'Handle Momentum for Away
            ElseIf mWorking.Possession = 1 And mWorking.Momentum < 0 Then
                intTotal = intTotal + Int((mWorking.Momentum * -1) / 5)
            End If

        End If

        'Pick Our Defender
        intDefender = mWorking.DefenseLocation(mWorking.BallPosition)

        ' intDefender is the defender at the ball's spot; 0 means nobody is there, which removes
        ' both the flat block penalty and the block chance.
        If intDefender = 0 Then
            intBlock = 0
            intDoubleTeam = 0
        Else

            'Get their Block
            If mInGame(mWorking.Defenders, intDefender).Rating_Block > 80 Then
                ' Only ratings above 80 give a flat penalty: 92 gives Int(12 / 6) = 2.
                intBlock = Int((mInGame(mWorking.Defenders, intDefender).Rating_Block - 80) / 6)
            Else
                intBlock = 0
            End If

            If mInGame(mWorking.Defenders, intDefender).Rating_Block >= 50 Then
                ' intDoubleTeam becomes a percent chance of an outright block, scaled first by
                ' rating tier, then by spot, then by the defender's Position.
                intDoubleTeam = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.8)
            ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Block >= 40 Then
                intDoubleTeam = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.825)
            ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Block <= 25 Then
                intDoubleTeam = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.65)
            Else
                intDoubleTeam = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.85)
            End If

            ' Example: rating 60 gives Int(60 * 0.8) = 48, and at spot 13 this becomes Int(48 *
            ' 1.2) = 57.
            If mWorking.BallPosition = 16 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk > 0 Then
                intDoubleTeam = Int(intDoubleTeam * 0.5)
            ElseIf mWorking.BallPosition > 7 And mWorking.BallPosition < 12 Then
                intDoubleTeam = Int(intDoubleTeam * 1.1)
            ElseIf mWorking.BallPosition >= 12 Then
                intDoubleTeam = Int(intDoubleTeam * 1.2)
            Else
                ' Spots up to 7 keep only 30 percent of the chance, so perimeter shots are rarely
                ' blocked.
                intDoubleTeam = Int(intDoubleTeam * 0.3)
            End If

            ' A defender with Position 2 or lower keeps three quarters, so the 57 above becomes
            ' 42.
            If mInGame(mWorking.Defenders, intDefender).Position <= 2 Then
                intDoubleTeam = Int(intDoubleTeam * 0.75)
            End If

        End If


        'Pick Our Defender
        intDefender2 = mWorking.DefenseLocation2(mWorking.BallPosition)

        ' The second defender from DefenseLocation2 uses lower factors in the top two tiers, 1.4
        ' instead of 1.2 at spot 12 and beyond, and no Position cut.
        If intDefender2 = 0 Then
            intBlock2 = 0
            intDoubleTeam2 = 0
        Else

            'Get their Block
            If mInGame(mWorking.Defenders, intDefender2).Rating_Block > 80 Then
                intBlock2 = Int((mInGame(mWorking.Defenders, intDefender2).Rating_Block - 80) / 6)
            Else
                intBlock2 = 0
            End If

            If mInGame(mWorking.Defenders, intDefender2).Rating_Block >= 50 Then
                intDoubleTeam2 = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.75)
            ElseIf mInGame(mWorking.Defenders, intDefender2).Rating_Block >= 40 Then
                intDoubleTeam2 = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.8)
            ElseIf mInGame(mWorking.Defenders, intDefender2).Rating_Block <= 25 Then
                intDoubleTeam2 = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.65)
            Else
                intDoubleTeam2 = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.85)
            End If

            If mWorking.BallPosition = 16 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk > 0 Then
                intDoubleTeam2 = Int(intDoubleTeam2 * 0.5)
            ElseIf mWorking.BallPosition > 7 And mWorking.BallPosition < 12 Then
                intDoubleTeam2 = Int(intDoubleTeam2 * 1.1)
            ElseIf mWorking.BallPosition >= 12 Then
                intDoubleTeam2 = Int(intDoubleTeam2 * 1.4)
            Else
                intDoubleTeam2 = Int(intDoubleTeam2 * 0.3)
            End If

        End If

        'Check for Block
        Dim bBlock As Boolean = False

        Dim intBlockRoll As Integer
        ' The first defender's block is rolled first; the second gets its own roll only if the
        ' first fails, so at most one block is recorded per shot.
        intBlockRoll = ModGlobals.RandomRange(1, 100)

        If intBlockRoll <= intDoubleTeam Then
            ' A block is marked by setting the chance to 1000; after the swap below that value
            ' comes off intTotal, pushing it hundreds of points below zero.
            intDoubleTeam = 1000
            intDoubleTeam2 = 0
            bBlock = True
        Else
            ' Failed block rolls zero both chances so they are not added to the flat penalties
            ' below.
            intDoubleTeam = 0
            Dim intTemp As Integer = ModGlobals.RandomRange(1, 100)
            If intTemp <= intDoubleTeam2 Then
                intDoubleTeam2 = 1000
                bBlock = True
            Else
                intDoubleTeam2 = 0
            End If
        End If

        If bBlock = False Then

            ' Without a block, only the flat rating penalties apply, and only at spots 12 and
            ' above except 14; elsewhere they are dropped.
            If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                intBlock = intBlock + intDoubleTeam
                intBlock2 = intBlock2 + intDoubleTeam2
                If intBlock < 0 Then intBlock = 0
                If intBlock2 < 0 Then intBlock2 = 0
            Else
                intBlock = 0
                intBlock2 = 0
            End If

        Else
            ' With a block, the 1000 marker becomes the penalty and the other defender's value is
            ' 0; the marker is checked again when labelling the result.
            intBlock = intDoubleTeam
            intBlock2 = intDoubleTeam2
        End If

        ' Both defenders' penalties come off the total together.
        intTotal = intTotal - intBlock - intBlock2

        'Adjust for Offensive Rebound
        If mWorking.ShotClock > 15 Then
            ' Above 15 on the shot clock the coaches' crash settings shift the total by their
            ' excess over 6: with Possession 0, coach 0's CrashDefReb of 9 subtracts 3 and coach
            ' 1's CrashOffReb of 8 adds 2.
            If mWorking.Possession = 0 Then
                If mCoach(0).CrashDefReb > 6 Then
                    intTotal = intTotal - (mCoach(0).CrashDefReb - 6)
                End If
                If mCoach(1).CrashOffReb > 6 Then
                    intTotal = intTotal + (mCoach(1).CrashOffReb - 6)
                End If
            Else
                If mCoach(1).CrashDefReb > 6 Then
                    intTotal = intTotal - (mCoach(1).CrashDefReb - 6)
                End If
                If mCoach(0).CrashOffReb > 6 Then
                    intTotal = intTotal + (mCoach(0).CrashOffReb - 6)
                End If
            End If
        End If

        'Check for Foul
        If intDefender > 0 Then
            ' A fouled shot keeps only 45 percent of its total beyond spot 7 and 15 percent
            ' otherwise, so 60 becomes 27 or 9; FoulOnPlay also decides the free throws below.
            mWorking.FoulOnPlay = CheckForFoul(False)
            If mWorking.FoulOnPlay Then
                If mWorking.BallPosition > 7 Then
                    intTotal = Int(intTotal * 0.45)
                Else
                    intTotal = Int(intTotal * 0.15)
                End If
            End If
        End If

        'Score it and Send Back

        If mWorking.BallPosition <= 5 Then
            ' A make resets the shot clock and clears IsInbounds; a miss sets IsInbounds and
            ' leaves the clock untouched.
            If intRoll <= intTotal Then
                ResetShotClock(True)
                strResult = "3 Points"
                mWorking.BasketScored = True
                mWorking.IsInbounds = False
            Else
                strResult = "Miss"
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
            End If
        Else
            ' All spots above 5 count as two-point attempts, with the same make and miss
            ' bookkeeping.
            If intRoll <= intTotal Then
                ResetShotClock(True)
                strResult = "2 Points"
                mWorking.BasketScored = True
                mWorking.IsInbounds = False
            Else
                strResult = "Miss"
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
            End If
        End If

        ' Block labels are applied only without a foul, so a fouled shot is reported as Miss or as
        ' points; the 1000 marker in intBlock or intBlock2 tells which defender blocked.
        If strResult = "Miss" And mWorking.FoulOnPlay = False Then
            If bBlock = True And intBlock >= 1000 Then
                strResult = "Block"
            ElseIf bBlock = True And intBlock2 >= 1000 Then
                strResult = "Block2"
            Else
                strResult = "Miss"
            End If
        End If

        If mWorking.FoulOnPlay Then
            mPossession.IsShootingFoul = True
            ' A missed three gives 3 free throws, a missed two gives 2, and a made shot gives 1 as
            ' an and-one; DisplayPBP receives "Foul" or "And1" to match.
            If mWorking.BallPosition <= 5 Then
                If strResult = "Miss" Or strResult = "Block" Or strResult = "Block2" Then
                    mPossession.FoulShotsLeft = 3
                    DisplayPBP("Foul")
                Else
                    mPossession.FoulShotsLeft = 1
                    DisplayPBP("And1")
                End If
            Else
                If strResult = "Miss" Or strResult = "Block" Or strResult = "Block2" Then
                    mPossession.FoulShotsLeft = 2
                    DisplayPBP("Foul")
                Else
                    mPossession.FoulShotsLeft = 1
                    DisplayPBP("And1")
                End If
            End If

            ' These fields are written only when a foul occurs, so otherwise they keep the values
            ' of an earlier foul.
            ShootingPlayer = mWorking.PlayerWithBall
            ShootingTeam = mWorking.Possession

        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Returns the ball's x pixel for spot 1 to 16, boxed as Object, or 0 for any other spot; the
    ''' parameters are ByRef but never changed here.
    ''' </summary>
    Public Function GetLeftBallCord(ByRef Half As Integer, ByRef spot As Integer, ByRef Possession As Integer) As Object
        Dim x As Object
        x = 0

        ' The two x tables mirror each other, every pair summing to 1031 (spot 8 gives 131 or
        ' 900); half 2 swaps which possession uses which table, so each side switches ends.
        If Half = 2 Then
            If Possession = 0 Then
                If spot = 1 Then
                    x = 632
                ElseIf spot = 2 Then
                    x = 674
                ElseIf spot = 3 Then
                    x = 671
                ElseIf spot = 4 Then
                    x = 862
                ElseIf spot = 5 Then
                    x = 846
                ElseIf spot = 6 Then
                    x = 788
                ElseIf spot = 7 Then
                    x = 778
                ElseIf spot = 8 Then
                    x = 900
                ElseIf spot = 9 Then
                    x = 894
                ElseIf spot = 10 Then
                    x = 752
                ElseIf spot = 11 Then
                    x = 756
                ElseIf spot = 12 Then
                    x = 866
                ElseIf spot = 13 Then
                    x = 862
                ElseIf spot = 14 Then
                    x = 738
                ElseIf spot = 15 Then
                    x = 815
                ElseIf spot = 16 Then
                    x = 886
                End If
            Else
                If spot = 1 Then
                    x = 399
                ElseIf spot = 2 Then
                    x = 357
                ElseIf spot = 3 Then
                    x = 360
                ElseIf spot = 4 Then
                    x = 169
                ElseIf spot = 5 Then
                    x = 185
                ElseIf spot = 6 Then
                    x = 243
                ElseIf spot = 7 Then
                    x = 253
                ElseIf spot = 8 Then
                    x = 131
                ElseIf spot = 9 Then
                    x = 137
                ElseIf spot = 10 Then
                    x = 279
                ElseIf spot = 11 Then
                    x = 275
                ElseIf spot = 12 Then
                    x = 165
                ElseIf spot = 13 Then
                    x = 169
                ElseIf spot = 14 Then
                    x = 293
                ElseIf spot = 15 Then
                    x = 216
                ElseIf spot = 16 Then
                    x = 145
                End If
            End If
        Else
            ' Any half other than 2 uses the opposite pairing to half 2.
            If Possession = 0 Then
                If spot = 1 Then
                    x = 399
                ElseIf spot = 2 Then
                    x = 357
                ElseIf spot = 3 Then
                    x = 360
                ElseIf spot = 4 Then
                    x = 169
                ElseIf spot = 5 Then
                    x = 185
                ElseIf spot = 6 Then
                    x = 243
                ElseIf spot = 7 Then
                    x = 253
                ElseIf spot = 8 Then
                    x = 131
                ElseIf spot = 9 Then
                    x = 137
                ElseIf spot = 10 Then
                    x = 279
                ElseIf spot = 11 Then
                    x = 275
                ElseIf spot = 12 Then
                    x = 165
                ElseIf spot = 13 Then
                    x = 169
                ElseIf spot = 14 Then
                    x = 293
                ElseIf spot = 15 Then
                    x = 216
                ElseIf spot = 16 Then
                    x = 145
                End If
            Else
                If spot = 1 Then
                    x = 632
                ElseIf spot = 2 Then
                    x = 674
                ElseIf spot = 3 Then
                    x = 671
                ElseIf spot = 4 Then
                    x = 862
                ElseIf spot = 5 Then
                    x = 846
                ElseIf spot = 6 Then
                    x = 788
                ElseIf spot = 7 Then
                    x = 778
                ElseIf spot = 8 Then
                    x = 900
                ElseIf spot = 9 Then
                    x = 894
                ElseIf spot = 10 Then
                    x = 752
                ElseIf spot = 11 Then
                    x = 756
                ElseIf spot = 12 Then
                    x = 866
                ElseIf spot = 13 Then
                    x = 862
                ElseIf spot = 14 Then
                    x = 738
                ElseIf spot = 15 Then
                    x = 815
                ElseIf spot = 16 Then
                    x = 886
                End If
            End If
        End If

        Return x

    End Function

    ''' <summary>
    ''' Returns the ball's y pixel for the same spots, or 0 for spots outside 1 to 16; every If is
    ''' tested, but each compares spot to a different number, so at most one assigns.
    ''' </summary>
    Public Function GetTopBallCord(ByRef Half As Integer, ByRef spot As Integer, ByRef Possession As Integer) As Object
        Dim y As Object
        y = 0

        If Half = 2 Then
            If Possession = 0 Then
                ' Each pair of y values sums to 620 (spot 5 gives 70 or 550); together with the x
                ' mirror the two tables are a half-turn of each other about the court centre.
                If spot = 1 Then y = 300
                If spot = 2 Then y = 484
                If spot = 3 Then y = 136
                If spot = 4 Then y = 544
                If spot = 5 Then y = 70
                If spot = 6 Then y = 460
                If spot = 7 Then y = 148
                If spot = 8 Then y = 462
                If spot = 9 Then y = 142
                If spot = 10 Then y = 380
                If spot = 11 Then y = 224
                If spot = 12 Then y = 398
                If spot = 13 Then y = 208
                If spot = 14 Then y = 310
                If spot = 15 Then y = 308
                If spot = 16 Then y = 310
            Else
                If spot = 1 Then y = 320
                If spot = 2 Then y = 136
                If spot = 3 Then y = 484
                If spot = 4 Then y = 76
                If spot = 5 Then y = 550
                If spot = 6 Then y = 160
                If spot = 7 Then y = 472
                If spot = 8 Then y = 158
                If spot = 9 Then y = 478
                If spot = 10 Then y = 240
                If spot = 11 Then y = 396
                If spot = 12 Then y = 222
                If spot = 13 Then y = 412
                If spot = 14 Then y = 310
                If spot = 15 Then y = 312
                If spot = 16 Then y = 310
            End If
        Else
            ' As with the x lookup, halves other than 2 use the opposite pairing.
            If Possession = 0 Then
                If spot = 1 Then y = 320
                If spot = 2 Then y = 136
                If spot = 3 Then y = 484
                If spot = 4 Then y = 76
                If spot = 5 Then y = 550
                If spot = 6 Then y = 160
                If spot = 7 Then y = 472
                If spot = 8 Then y = 158
                If spot = 9 Then y = 478
                If spot = 10 Then y = 240
                If spot = 11 Then y = 396
                If spot = 12 Then y = 222
                If spot = 13 Then y = 412
                If spot = 14 Then y = 310
                If spot = 15 Then y = 312
                If spot = 16 Then y = 310
            Else
                If spot = 1 Then y = 300
                If spot = 2 Then y = 484
                If spot = 3 Then y = 136
                If spot = 4 Then y = 544
                If spot = 5 Then y = 70
                If spot = 6 Then y = 460
                If spot = 7 Then y = 148
                If spot = 8 Then y = 462
                If spot = 9 Then y = 142
                If spot = 10 Then y = 380
                If spot = 11 Then y = 224
                If spot = 12 Then y = 398
                If spot = 13 Then y = 208
                If spot = 14 Then y = 310
                If spot = 15 Then y = 308
                If spot = 16 Then y = 310
            End If
        End If

        Return y

    End Function


End Class
