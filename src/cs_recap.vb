' Feeds the tournament recap page with dictionaries of logos, scores and player lines that the
' page requests one call at a time. loadGetItems must come first: it resets the iRecapCount field
' that loadGetGame advances before each read, so successive game calls return games 1, 2, 3 in
' order. Final-four logos come from games 61 and 62 and the champion logo from game 63, while
' loadGetRecapPlayer returns a stat leader or the most outstanding player depending on the
' requested spot.
Imports ElectricUI
Imports System.Collections.Specialized

Public Class cs_recap : Inherits BasePageHandler
    Dim iRecapCount As Integer

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        MyBase.OnLoadEnd(webui, queryStringParams)
    End Sub
    Public Function loadGetItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim gameitem As New Dictionary(Of String, Object)
        ' Each call restarts the game sequence, so the next loadGetGame returns game 1.
        iRecapCount = 0
        gameitem.Add("logo", "disk://graphics/logos/assn/" & League.GetLeagueLogoPath())
        gameitem.Add("tournament", League.GetMainTourn & " Tournament")
        ' Games 61 and 62 each supply both team logos, giving the four final-four entries.
        gameitem.Add("finalfour1", RecapTeamLogo1(61))
        gameitem.Add("finalfour2", RecapTeamLogo2(61))
        gameitem.Add("finalfour3", RecapTeamLogo1(62))
        gameitem.Add("finalfour4", RecapTeamLogo2(62))
        gameitem.Add("round16", League.GetMainTourn16)
        gameitem.Add("round8", League.GetMainTourn8)
        gameitem.Add("round4", League.GetMainTourn4)
        gameitem.Add("trophy", "disk://graphics/trophies/champ0.png")
        Return gameitem
    End Function
    Public Function loadGetGame(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim gameitem As New Dictionary(Of String, Object)
        ' Incremented before use, so the first call after loadGetItems reads game 1.
        iRecapCount += 1
        gameitem.Add("logo1", RecapTeamLogo1(iRecapCount))
        gameitem.Add("teamscore1", RecapTeam1(iRecapCount))
        gameitem.Add("logo2", RecapTeamLogo2(iRecapCount))
        gameitem.Add("teamscore2", RecapTeam2(iRecapCount))
        Return gameitem
    End Function
    Public Function loadGetRecapPlayer(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim playeritem As New Dictionary(Of String, Object)
        ' spot comes from the page's data object; 1 to 6 select a stat leader and 7 or more
        ' selects the most outstanding player.
        Dim intMyItem As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "spot", Nothing)
        If intMyItem < 7 Then
            With PlayerList(iRecapPlayers(intMyItem))
                playeritem.Add("playerimage", "disk://graphics/logos/" & TeamList(.TeamID).GetLogoPath())
                playeritem.Add("stattext", ConvertPosition(.Position) & " " & .GetFirstName() & " " & .GetLastName())
                ' Spots 1 to 3 are per-game averages and 4 to 6 totals, both in points, assists,
                ' rebounds order.
                If intMyItem = 1 Then
                    playeritem.Add("stattext2", iRecapStats(intMyItem) & " Points Per Game")
                ElseIf intMyItem = 2 Then
                    playeritem.Add("stattext2", iRecapStats(intMyItem) & " Assists Per Game")
                ElseIf intMyItem = 3 Then
                    playeritem.Add("stattext2", iRecapStats(intMyItem) & " Rebounds Per Game")
                ElseIf intMyItem = 4 Then
                    playeritem.Add("stattext2", iRecapStats(intMyItem) & " Total Points Scored")
                ElseIf intMyItem = 5 Then
                    playeritem.Add("stattext2", iRecapStats(intMyItem) & " Total Assists")
                ElseIf intMyItem = 6 Then
                    playeritem.Add("stattext2", iRecapStats(intMyItem) & " Total Rebounds")
                End If
            End With
        Else
            With PlayerList(iRecapMOP)
                playeritem.Add("playerimage", "disk://graphics/logos/" & TeamList(.TeamID).GetLogoPath())
                playeritem.Add("stattext", ConvertPosition(.Position) & " " & .GetFirstName() & " " & .GetLastName())
            End With
            playeritem.Add("stattext2", "Most Outstanding Player")
        End If
        Return playeritem
    End Function
    Public Function loadGetChamp(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim gameitem As New Dictionary(Of String, Object)
        ' The first team logo of game 63 is shown as the champion image.
        gameitem.Add("champimage", RecapTeamLogo1(63))
        Return gameitem
    End Function

End Class
