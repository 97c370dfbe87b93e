' Supplies a tournament game page with its display data: the league logo, the tournament name, a
' round label picked by game date, and each team's logo path and seeded name. loadGetItems reads
' the shared HomeTeamTemp, AwayTeamTemp and GamePosition values, so those must be set before it
' runs.
Imports ElectricUI

Public Class cs_tournament
    Inherits BasePageHandler

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        MyBase.OnLoadEnd(webui, queryStringParams)
    End Sub

    Public Function loadGetItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim retDict As New Dictionary(Of String, Object)
        Dim tempLogoPath As String

        tempLogoPath = "disk://graphics/logos/assn/" & League.GetLeagueLogoPath()

        retDict.Add("logo", tempLogoPath)
        retDict.Add("tournament", League.GetMainTourn & " Tournament")
        ' Bounds are inclusive and checked in order. For example, date 322 fails the 319 and 321
        ' checks and lands on "Second Round". A date past 338 adds no "round" key.
        If League.GameDate <= 319 Then
            retDict.Add("round", "Play In Round")
        ElseIf League.GameDate <= 321 Then
            retDict.Add("round", "First Round")
        ElseIf League.GameDate <= 323 Then
            retDict.Add("round", "Second Round")
        ElseIf League.GameDate <= 328 Then
            retDict.Add("round", League.GetMainTourn16)
        ElseIf League.GameDate <= 330 Then
            retDict.Add("round", League.GetMainTourn8)
        ElseIf League.GameDate <= 336 Then
            retDict.Add("round", League.GetMainTourn4)
        ElseIf League.GameDate <= 338 Then
            retDict.Add("round", "Championship Game")
        End If

        tempLogoPath = "disk://graphics/logos/" & TeamList(HomeTeamTemp).GetLogoPath
        retDict.Add("logohome", tempLogoPath)
        ' Schedule entries are indexed by game date minus 196, so date 320 reads entry 124.
        retDict.Add("hometeam", "(" & ScheduleList(League.GameDate - 196)(GamePosition).HomeSeed & ") " & TeamList(HomeTeamTemp).GetSchoolName & " " & TeamList(HomeTeamTemp).GetMascotName())

        tempLogoPath = "disk://graphics/logos/" & TeamList(AwayTeamTemp).GetLogoPath
        retDict.Add("logoaway", tempLogoPath)
        retDict.Add("awayteam", "(" & ScheduleList(League.GameDate - 196)(GamePosition).VisitorSeed & ") " & TeamList(AwayTeamTemp).GetSchoolName & " " & TeamList(AwayTeamTemp).GetMascotName())
        Return retDict
    End Function



End Class
