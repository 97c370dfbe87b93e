' Builds HTML table fragments (a blank header plus a body) listing the selected player's
' transaction history and awards. Each function looks up the player in PlayerList at
' g_SelectedPID, queries the game database by that player's unique ID and returns the markup as a
' string.
Imports System.Data.SQLite

Partial Public Class playercard
  Implements ElectricUI.IPageModal

    Public Function ShowPCHistory()
    Dim sbPCTable As New System.Text.StringBuilder
    Dim o_HistoryDict As New List(Of Dictionary(Of String, Object))
    ' The unique ID, not the list index g_SelectedPID, is the key the Transactions rows are
    ' matched on.
    Dim iUniquePID As Integer = PlayerList(g_SelectedPID).UniquePID

    sbPCTable.Append("<thead><tr><th></th></tr></thead>")
    sbPCTable.Append("<tbody>")

    ' Rows come newest first, by season and then day; no rows leaves an empty tbody.
    o_HistoryDict = g_gameDB.loadDataListSQL("SELECT [Transaction] FROM Transactions Where PlayerID = '" & iUniquePID & "' ORDER BY Season DESC, Day DESC")

        For Each kvp In o_HistoryDict

            sbPCTable.Append("<tr><td>" & kvp("Transaction") & "</td></tr>")
        Next
        sbPCTable.Append("</tbody>")

    Return sbPCTable.ToString()

    End Function

    Public Function ShowPCAwards()
    Dim sbPCTable As New System.Text.StringBuilder
    Dim o_HistoryDict As New List(Of Dictionary(Of String, Object))
    Dim iUniquePID As Integer = PlayerList.Item(g_SelectedPID).UniquePID
    Dim bAdd As Boolean

    sbPCTable.Append("<thead><tr><th></th></tr></thead>")
    sbPCTable.Append("<tbody>")

    o_HistoryDict = g_gameDB.loadDataListSQL("SELECT Season, PlayerName, AwardName FROM Awards Where PlayerID = '" & iUniquePID & "' ORDER BY Season Desc")

        For Each kvp In o_HistoryDict

            bAdd = True

            ' Coach awards are dropped: either the exact name "WS Coach of the Year" or any
            ' conference abbreviation followed by " Coach of the Year", such as "ABC Coach of the
            ' Year" for abbreviation "ABC".
            If kvp("AwardName") = "WS Coach of the Year" Then
                bAdd = False
            Else
                For i As Integer = 1 To ConferenceList.Count
                    If kvp("AwardName") = ConferenceList.Item(i).GetConfAbbrev & " Coach of the Year" Then
                        bAdd = False
                    End If
                Next
            End If

            If bAdd = True Then
                ' Season 3 gives a row reading "3 - " followed by the award name.
                sbPCTable.Append("<tr><td>" & kvp("Season") & " - " & kvp("AwardName") & "</td></tr>")
            End If
        Next
        sbPCTable.Append("</tbody>")

        Return sbPCTable.ToString()

    End Function

 End Class
