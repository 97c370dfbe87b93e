' Updates the shared mPossession play state after a play, setting OffenseSet, PlayStage and
' PlayVersion according to the mode code passed in. Modes 1 and 7 reset to offense set 0 at stage
' 1, while the other modes swap, cycle or randomize PlayVersion, and any code outside 1 to 7
' changes nothing.
Partial Public Class CSimEngine


    Private Sub RestartOffense(iOff As Integer)
        If iOff = 1 Then  ' restart at normal offense
            mPossession.OffenseSet = 0
            mPossession.PlayStage = 1
        ElseIf iOff = 2 Then ' enter running and reverse between same 4 options
            mPossession.PlayStage = 1
            ' Versions swap in pairs, 1 with 2 and 3 with 4; any other version keeps its value,
            ' though the stage still resets to 1.
            If mPossession.PlayVersion = 1 Then
                mPossession.PlayVersion = 2
            ElseIf mPossession.PlayVersion = 2 Then
                mPossession.PlayVersion = 1
            ElseIf mPossession.PlayVersion = 3 Then
                mPossession.PlayVersion = 4
            ElseIf mPossession.PlayVersion = 4 Then
                mPossession.PlayVersion = 3
            End If
        ElseIf iOff = 3 Then ' run out the clock
            ' Only versions 1 and 2 swap and move to stage 2, so version 1 becomes version 2 at
            ' stage 2; any other version falls back to offense set 0.
            If mPossession.PlayVersion = 1 Then
                mPossession.PlayStage = 2
                mPossession.PlayVersion = 2
            ElseIf mPossession.PlayVersion = 2 Then
                mPossession.PlayStage = 2
                mPossession.PlayVersion = 1
            Else
                mPossession.OffenseSet = 0
                mPossession.PlayStage = 1
            End If
        ElseIf iOff = 4 Then ' Passing

            ' Versions cycle 1, 2, 3, 4, 1 while the stage alternates 1, 2, 1, 2; a version
            ' outside 1 to 4 leaves both values untouched.
            If mPossession.PlayVersion = 1 Then
                mPossession.PlayStage = 1
                mPossession.PlayVersion = 2

            ElseIf mPossession.PlayVersion = 2 Then
                mPossession.PlayStage = 2
                mPossession.PlayVersion = 3


            ElseIf mPossession.PlayVersion = 3 Then
                mPossession.PlayStage = 1
                mPossession.PlayVersion = 4
            ElseIf mPossession.PlayVersion = 4 Then
                mPossession.PlayStage = 2
                mPossession.PlayVersion = 1
            End If


        ElseIf iOff = 5 Then ' shift to kick FG
            ' Versions 1 and 2 keep their version and only return to stage 1.
            If mPossession.PlayVersion = 1 Then
                mPossession.PlayStage = 1
            ElseIf mPossession.PlayVersion = 2 Then
                mPossession.PlayStage = 1
            Else
                mPossession.OffenseSet = 0
                mPossession.PlayStage = 1
            End If
        ElseIf iOff = 6 Then
            mPossession.PlayStage = 1
            ' The new version is drawn at random rather than derived from the current one.
            Dim randomnum As Integer = ModGlobals.RandomRange(1, 4)
            mPossession.PlayVersion = randomnum
        ElseIf iOff = 7 Then ' Resume offensive football after punt or field goal
            mPossession.OffenseSet = 0
            mPossession.PlayStage = 1
        End If

    End Sub


End Class
