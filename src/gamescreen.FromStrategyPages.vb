Imports ElectricUI
Imports System.Threading

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground

#Region "Update from Strategy "

    ''' <summary>
    ''' Copies the offensive strategy settings from the page's data object into the team and coach
    ''' records, once for each side whose control flag is exactly 1. Home values come from keys
    ''' starting with h and visitor values from keys starting with v. Each value goes through CInt,
    ''' which rounds fractions to the nearest even integer (2.5 becomes 2, 3.5 becomes 4). A value
    ''' CInt can't convert throws midway, so the fields assigned before it stay changed.
    ''' </summary>
    Public Function loadUpdateFromStrategyOffPage(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        ' Any HomeControl value other than 1 leaves every home offensive setting unchanged.
        If HomeControl = 1 Then

            ' The With block covers only mTeam, so the crash setting has to name mCoach(homeind)
            ' explicitly below.
            With mTeam(homeind)
                .OffSetInUse = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hOffSet"))
                .OffFocus = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hOffFocus"))
                .OffPace = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hPace"))
                .TransOff = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hTransition"))

                ' The same hCrash key is read by the defensive page too, but there it is stored in
                ' CrashDefReb, so the two pages never overwrite each other's crash setting.
                mCoach(homeind).CrashOffReb = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hCrash"))

                .ShootThrees = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "h3s"))
                .TwoForOne = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "h2for1"))
                .LastShot = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hLastShot"))

                .TOFonScore = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hTOFonScore"))
                .TO30onScore = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hTO30onScore"))
            End With

        End If

        ' This is checked separately from the home flag, so one call can update both sides, one
        ' side, or neither.
        If VisitorControl = 1 Then
            ' The visitor block is the home block with the v prefix and awayind, so a new setting
            ' must be added to both blocks.
            With mTeam(awayind)
                .OffSetInUse = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vOffSet"))
                .OffFocus = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vOffFocus"))
                .OffPace = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vPace"))
                .TransOff = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vTransition"))

                mCoach(awayind).CrashOffReb = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vCrash"))

                .ShootThrees = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "v3s"))
                .TwoForOne = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "v2for1"))
                .LastShot = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vLastShot"))

                .TOFonScore = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vTOFonScore"))
                .TO30onScore = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vTO30onScore"))
            End With

        End If

        ' Always returns Nothing; the only effect is the updated team and coach state.
        Return Nothing

    End Function

    ''' <summary>
    ''' Does for the defensive settings what the offensive loader does for the offensive ones, with
    ''' the same control-flag gating and the same h and v key prefixes. Defensive intensity and
    ''' defensive rebound crashing go to mCoach, and the remaining fields go to mTeam.
    ''' </summary>
    Public Function loadUpdateFromStrategyDefPage(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        If HomeControl = 1 Then

            With mTeam(homeind)
                .DefSetInUse = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hDefSet"))
                .PressSetInUse = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hPressSet"))
                ' This reads hCrash, the same key the offensive page uses, but writes it to the
                ' defensive field.
                mCoach(homeind).CrashDefReb = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hCrash"))
                .PressOpt = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hFullCt"))
                mCoach(homeind).DefIntensity = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hIntensity"))
                .IntFoul = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hIntFoul"))

            End With

        End If

        ' If VisitorControl is not 1, the visitor's defensive settings are left as they were.
        If VisitorControl = 1 Then

            With mTeam(awayind)
                .DefSetInUse = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vDefSet"))
                .PressSetInUse = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vPressSet"))
                mCoach(awayind).CrashDefReb = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vCrash"))
                .PressOpt = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vFullCt"))
                mCoach(awayind).DefIntensity = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vIntensity"))
                .IntFoul = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vIntFoul"))

            End With

        End If

        ' Returns Nothing regardless of which sides were updated.
        Return Nothing

    End Function

    ''' <summary>
    ''' Sets the matchup assignments for slots 1 to 5 of both teams, with no check of the control
    ''' flags. The home team's rows are filled from keys with the v prefix, and the away team's rows
    ''' from keys with the h prefix.
    ''' </summary>
    Public Function loadUpdateFromStrategyMatchupPage(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        ' DefendedByOrig and DefendedBy are read from the same key, so right after this load the
        ' two are equal for each slot.
        mInGame(homeind, 1).DefendedByOrig = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdef1"))
        mInGame(homeind, 1).DefendedBy = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdef1"))
        mInGame(homeind, 1).Doubled = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdbl1"))
        mInGame(homeind, 2).DefendedByOrig = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdef2"))
        mInGame(homeind, 2).DefendedBy = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdef2"))
        mInGame(homeind, 2).Doubled = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdbl2"))
        mInGame(homeind, 3).DefendedByOrig = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdef3"))
        mInGame(homeind, 3).DefendedBy = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdef3"))
        mInGame(homeind, 3).Doubled = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdbl3"))
        mInGame(homeind, 4).DefendedByOrig = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdef4"))
        mInGame(homeind, 4).DefendedBy = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdef4"))
        mInGame(homeind, 4).Doubled = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdbl4"))
        mInGame(homeind, 5).DefendedByOrig = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdef5"))
        mInGame(homeind, 5).DefendedBy = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdef5"))
        mInGame(homeind, 5).Doubled = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vdbl5"))

        ' The away rows mirror the home rows, with the key prefix swapped to h.
        mInGame(awayind, 1).DefendedByOrig = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdef1"))
        mInGame(awayind, 1).DefendedBy = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdef1"))
        mInGame(awayind, 1).Doubled = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdbl1"))
        mInGame(awayind, 2).DefendedByOrig = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdef2"))
        mInGame(awayind, 2).DefendedBy = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdef2"))
        mInGame(awayind, 2).Doubled = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdbl2"))
        mInGame(awayind, 3).DefendedByOrig = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdef3"))
        mInGame(awayind, 3).DefendedBy = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdef3"))
        mInGame(awayind, 3).Doubled = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdbl3"))
        mInGame(awayind, 4).DefendedByOrig = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdef4"))
        mInGame(awayind, 4).DefendedBy = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdef4"))
        mInGame(awayind, 4).Doubled = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdbl4"))
        mInGame(awayind, 5).DefendedByOrig = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdef5"))
        mInGame(awayind, 5).DefendedBy = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdef5"))
        mInGame(awayind, 5).Doubled = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hdbl5"))

        ' Returns Nothing; the only result is the updated mInGame entries.
        Return Nothing

    End Function
#End Region

#Region "mTeam"

    ''' <summary>
    ''' Adds a scoring play of intPts to the team in possession's extra totals and updates the
    ''' game-wide lead-change and tie counters. The lead checks subtract intPts from the current
    ''' score to get the score before the basket, so they treat the score as already including these
    ''' points. intPts is ByRef but is never changed here.
    ''' </summary>
    Private Sub UpdateExtraTeamStats(ByRef intPts As Integer)
        'Points in the Paint

        If mWorking.BallPosition >= 12 And intPts = 2 Then
            ' Only a 2-point score with BallPosition 12 or higher counts toward points in the
            ' paint.
            mTeam(mWorking.Possession).PointsInPaint = mTeam(mWorking.Possession).PointsInPaint + (intPts)
        End If

        'Second chance points
        If mPossession.SecondChance = True Then
            ' Second-chance points count scores of any value while the possession's SecondChance
            ' flag is set.
            mTeam(mWorking.Possession).SecondChancePoints = mTeam(mWorking.Possession).SecondChancePoints + intPts
        End If

        ' Any possession value other than homeind is handled as an away score.
        If mWorking.Possession = homeind Then

            'Biggest Lead
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                ' BiggestLead only grows. For example, a home score taking the game to 60 to 52
                ' raises a stored lead of 5 to 8.
                If (mWorking.ScoreHome - mWorking.ScoreAway) > mTeam(homeind).BiggestLead Then
                    mTeam(homeind).BiggestLead = mWorking.ScoreHome - mWorking.ScoreAway
                End If

                'Lead Changes
                If (mWorking.ScoreHome - intPts) <= mWorking.ScoreAway Then
                    ' Counts a lead change when the scorer was tied or behind before the basket
                    ' and is ahead now. For example, at 50 to 51, a home 2 makes it 52 to 51, and
                    ' 52 minus 2 is 50, which is at most 51. Going ahead from a tie also counts.
                    mWorking.LeadChanges = mWorking.LeadChanges + 1
                End If
            End If

        Else

            'Biggest Lead
            If mWorking.ScoreAway > mWorking.ScoreHome Then
                ' This is the same rule as for home, applied to the away margin.
                If (mWorking.ScoreAway - mWorking.ScoreHome) > mTeam(awayind).BiggestLead Then
                    mTeam(awayind).BiggestLead = mWorking.ScoreAway - mWorking.ScoreHome
                End If

                'Lead Changes
                If (mWorking.ScoreAway - intPts) <= mWorking.ScoreHome Then
                    ' The same lead-change test as for home, with the roles of the two scores
                    ' swapped.
                    mWorking.LeadChanges = mWorking.LeadChanges + 1
                End If
            End If

        End If

        'Ties
        If mWorking.ScoreHome = mWorking.ScoreAway Then
            ' A tie is counted after any score that leaves the scores equal, whichever team
            ' scored.
            mWorking.Ties = mWorking.Ties + 1
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Starts a timeout only when the media timeout flag is set. Otherwise it does nothing.
    ''' </summary>
    Public Sub CheckForTimeOut()
        If mWorking.MediaTimeOut = True Then
            ' TimeOutTeam is set to -1 before TimeOut is called, so TimeOut reads -1 rather than a
            ' team's value. The MediaTimeOut flag is not cleared here.
            TimeOutTeam = -1
            TimeOut()
        End If
    End Sub

End Class
