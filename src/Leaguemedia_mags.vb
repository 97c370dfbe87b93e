' Drives the league magazines page. On load it saves the outgoing form name, shows the league name
' (with its logo when the logo file exists) and today's date, and sets the banner. When
' loadPageItems is called, it returns the game date and a first-season flag, and replaces the
' markup of magazine buttons that are not yet open with a note of when they open.
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports ElectricUI

Public Class leaguemedia_mags
    Inherits BasePageHandler
    Implements ICustomPageBackground
    Private Structure typInjured
        Public PlayerName As String
        Public TimeInjured As Integer
        Public InjuryName As String
        Public PositionName As String
        Public InjuryDate As String
    End Structure
    Dim iLgMedia As Integer
    Dim iMinTeam As Integer
    Dim iMaxTeam As Integer
    Dim sCollegeLogoPath As String

    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' The outgoing form name is copied before sActiveForm is overwritten, because after that
        ' assignment it would be lost.
        sLastForm = sActiveForm
        sActiveForm = "LeagueMags"
        UseCardOrder = False
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sLeagueName As String
        Dim sTodaysDate As String

        sLeagueName = League.GetLeagueName

        ' The logo image is added only when its file exists on disk; otherwise the region holds
        ' just the league name.
        If fileExists(League.GetLogoPath & "assn/" + League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" + League.GetLeagueLogoPath + "> " + sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If

        sTodaysDate = GetToday()
        webui.setRightWindowRegion(sTodaysDate)

        ShowLeagueBanner(1000, "Magazines")

    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    Public Function loadPageItems(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim returnObj As Dictionary(Of String, Object)
        Dim sButtonData As String

        returnObj = New Dictionary(Of String, Object)
        returnObj.Add("gamedate", League.GameDate)

        If League.SeasonID = League.FirstYear Then
            returnObj.Add("firstyr", "Y")
        Else
            returnObj.Add("firstyr", "N")
        End If

        ' In the first season buttons 1 and 2 read Available Next Season. The game-date checks
        ' below still run, so buttons 3 and 4 can also be rewritten in that season.
        If League.SeasonID = League.FirstYear Then
            sButtonData = "<i class='open book icon'></i>"
            sButtonData += "Available Next Season"
            webui.html("#btnmag1", sButtonData, False)
            webui.html("#btnmag2", sButtonData, False)
        ElseIf League.GameDate < 22 Then
            sButtonData = "<i class='open book icon'></i>"
            sButtonData += "Guide Available " + ConvertShortDate(22)
            webui.html("#btnmag2", sButtonData, False)
        End If

        ' Each later guide opens on a fixed game date, and a button keeps its page markup once
        ' that date is reached. For example, at game date 40 outside the first season, button 2 is
        ' left alone, while buttons 3 and 4 show the dates for days 56 and 155.
        If League.GameDate < 56 Then
            sButtonData = "<i class='open book icon'></i>"
            sButtonData += "Guide Available " + ConvertShortDate(56)
            webui.html("#btnmag3", sButtonData, False)
        End If

        If League.GameDate < 155 Then
            sButtonData = "<i class='open book icon'></i>"
            sButtonData += "Guide Available " + ConvertShortDate(155)
            webui.html("#btnmag4", sButtonData, False)
        End If

        BackToMags = False
        Return returnObj
    End Function
End Class
