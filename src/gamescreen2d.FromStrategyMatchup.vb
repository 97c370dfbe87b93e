' Keeps game state in sync with a strategy page and the scoring flow. One method copies defensive
' matchup choices from a page data object into the mInGame table, another updates scoring
' statistics, and a third starts a time-out when a media break is flagged. All three work through
' shared fields (mInGame, mTeam, mWorking, mPossession) rather than through return values.
' UpdateExtraTeamStats expects the score to already include the new points, because its
' lead-change test subtracts them back out.
Imports System.Threading
Imports Steamworks
Imports ElectricUI


Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground


    ''' <summary>
    ''' Fills row 0 of mInGame from the "v" keys and row 1 from the "h" keys, for slots 1 to 5 each,
    ''' and always returns Nothing.
    ''' </summary>
    Public Function loadUpdateFromStrategyMatchupPage(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        ' Only slot 1's choice is compared against the other four. For example, vdef1 = 3 and
        ' vdef4 = 3 sends this side to the fallback below, but vdef2 = vdef3 is not caught here.
        If getValueFromJSDataObject(jsonObj, "vdef1") = getValueFromJSDataObject(jsonObj, "vdef2") Or
            getValueFromJSDataObject(jsonObj, "vdef1") = getValueFromJSDataObject(jsonObj, "vdef3") Or
            getValueFromJSDataObject(jsonObj, "vdef1") = getValueFromJSDataObject(jsonObj, "vdef4") Or
            getValueFromJSDataObject(jsonObj, "vdef1") = getValueFromJSDataObject(jsonObj, "vdef5") Then

            ' On a detected duplicate, the side falls back to an identity mapping where slot i is
            ' defended by i, with no doubling.
            For i = 1 To 5
                mInGame(0, i).DefendedBy = i
                mInGame(0, i).DefendedByOrig = i
                mInGame(0, i).Doubled = False
            Next i
        Else
            ' DefendedByOrig and DefendedBy start equal, so the current assignment begins from the
            ' page's choice. Doubled comes from the matching "dbl" key.
            mInGame(0, 1).DefendedByOrig = getValueFromJSDataObject(jsonObj, "vdef1")
            mInGame(0, 1).DefendedBy = getValueFromJSDataObject(jsonObj, "vdef1")
            mInGame(0, 1).Doubled = getValueFromJSDataObject(jsonObj, "vdbl1")

            mInGame(0, 2).DefendedByOrig = getValueFromJSDataObject(jsonObj, "vdef2")
            mInGame(0, 2).DefendedBy = getValueFromJSDataObject(jsonObj, "vdef2")
            mInGame(0, 2).Doubled = getValueFromJSDataObject(jsonObj, "vdbl2")

            mInGame(0, 3).DefendedByOrig = getValueFromJSDataObject(jsonObj, "vdef3")
            mInGame(0, 3).DefendedBy = getValueFromJSDataObject(jsonObj, "vdef3")
            mInGame(0, 3).Doubled = getValueFromJSDataObject(jsonObj, "vdbl3")

            mInGame(0, 4).DefendedByOrig = getValueFromJSDataObject(jsonObj, "vdef4")
            mInGame(0, 4).DefendedBy = getValueFromJSDataObject(jsonObj, "vdef4")
            mInGame(0, 4).Doubled = getValueFromJSDataObject(jsonObj, "vdbl4")

            mInGame(0, 5).DefendedByOrig = getValueFromJSDataObject(jsonObj, "vdef5")
            mInGame(0, 5).DefendedBy = getValueFromJSDataObject(jsonObj, "vdef5")
            mInGame(0, 5).Doubled = getValueFromJSDataObject(jsonObj, "vdbl5")
        End If

        ' Same duplicate test and fallback as above, applied to the "h" keys and row 1.
        If getValueFromJSDataObject(jsonObj, "hdef1") = getValueFromJSDataObject(jsonObj, "hdef2") Or
            getValueFromJSDataObject(jsonObj, "hdef1") = getValueFromJSDataObject(jsonObj, "hdef3") Or
            getValueFromJSDataObject(jsonObj, "hdef1") = getValueFromJSDataObject(jsonObj, "hdef4") Or
            getValueFromJSDataObject(jsonObj, "hdef1") = getValueFromJSDataObject(jsonObj, "hdef5") Then

            For i = 1 To 5
                mInGame(1, i).DefendedBy = i
                mInGame(1, i).DefendedByOrig = i
                mInGame(1, i).Doubled = False
            Next i
        Else
            mInGame(1, 1).DefendedByOrig = getValueFromJSDataObject(jsonObj, "hdef1")
            mInGame(1, 1).DefendedBy = getValueFromJSDataObject(jsonObj, "hdef1")
            mInGame(1, 1).Doubled = getValueFromJSDataObject(jsonObj, "hdbl1")

            mInGame(1, 2).DefendedByOrig = getValueFromJSDataObject(jsonObj, "hdef2")
            mInGame(1, 2).DefendedBy = getValueFromJSDataObject(jsonObj, "hdef2")
            mInGame(1, 2).Doubled = getValueFromJSDataObject(jsonObj, "hdbl2")

            mInGame(1, 3).DefendedByOrig = getValueFromJSDataObject(jsonObj, "hdef3")
            mInGame(1, 3).DefendedBy = getValueFromJSDataObject(jsonObj, "hdef3")
            mInGame(1, 3).Doubled = getValueFromJSDataObject(jsonObj, "hdbl3")

            mInGame(1, 4).DefendedByOrig = getValueFromJSDataObject(jsonObj, "hdef4")
            mInGame(1, 4).DefendedBy = getValueFromJSDataObject(jsonObj, "hdef4")
            mInGame(1, 4).Doubled = getValueFromJSDataObject(jsonObj, "hdbl4")

            mInGame(1, 5).DefendedByOrig = getValueFromJSDataObject(jsonObj, "hdef5")
            mInGame(1, 5).DefendedBy = getValueFromJSDataObject(jsonObj, "hdef5")
            mInGame(1, 5).Doubled = getValueFromJSDataObject(jsonObj, "hdbl5")
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Counts two-point scores at BallPosition 12 or more as paint points, and adds second-chance
    ''' points when mPossession flags it. intPts is only read here, even though it is passed ByRef.
    ''' </summary>
    Private Sub UpdateExtraTeamStats(ByRef intPts As Integer)

        If (mWorking.BallPosition >= 12 And intPts = 2) Then mTeam(mWorking.Possession).PointsInPaint += intPts
        If mPossession.SecondChance = True Then mTeam(mWorking.Possession).SecondChancePoints += intPts

        ' Possession 0 is paired with ScoreHome and team 0; any other possession is paired with
        ' ScoreAway and team 1.
        If (mWorking.Possession = 0) Then
            If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                If (mWorking.ScoreHome - mWorking.ScoreAway > mTeam(0).BiggestLead) Then mTeam(0).BiggestLead = (mWorking.ScoreHome - mWorking.ScoreAway)
                ' A lead change is counted when the scorer was level or behind before these
                ' points. For example, 50 to 50 becomes 52 to 50 after 2 points, and 52 - 2 = 50
                ' <= 50 counts a lead change, including when the score moves out of a tie.
                If (((mWorking.ScoreHome - intPts) <= mWorking.ScoreAway) = True) Then mWorking.LeadChanges += 1
            End If
        Else
            If (mWorking.ScoreAway > mWorking.ScoreHome) Then
                If (mWorking.ScoreAway - mWorking.ScoreHome > mTeam(1).BiggestLead) Then mTeam(1).BiggestLead = (mWorking.ScoreAway - mWorking.ScoreHome)
                If (((mWorking.ScoreAway - intPts) <= mWorking.ScoreHome) = True) Then mWorking.LeadChanges += 1
            End If
        End If
        ' Checked after either side scores, so every score that leaves the game level adds one
        ' tie.
        If (mWorking.ScoreHome = mWorking.ScoreAway) Then mWorking.Ties += 1
    End Sub

    Public Sub CheckForTimeOut()

        If (mWorking.MediaTimeOut = True) Then
            ' TimeOutTeam is set to -1, outside the team indexes 0 and 1 used here, before TimeOut
            ' is called, so the value is in place when TimeOut runs.
            TimeOutTeam = -1
            TimeOut()
        End If
    End Sub

End Class
