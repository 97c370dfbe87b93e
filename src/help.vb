' Page handler for the help screen. On load it records itself as the active form; when loading
' ends it fills the window header regions and the banner, and it supplies a fixed background
' image. Its data handler, loadHelp, maps a numeric choice from the page to an outside web page or
' a bundled PDF manual.
Imports ElectricUI
Imports ElectricUI.Au.DataAccess
Imports ElectricUI.HelperLib
Public Class help
    Inherits ElectricUI.BasePageHandler

    Implements ICustomPageBackground

    ''' <summary>
    ''' ANSI Win32 ShellExecute, used by loadHelp to open web addresses with the system's default
    ''' handler.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    ''' <summary>
    ''' The previous active form is saved into sLastForm before sActiveForm changes, so these two
    ''' lines must stay in this order.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "Help"
    End Sub
    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sRegion As String = "Draft Day Sports: College Basketball 2024"
        webui.setCenterWindowRegion(sRegion)
        Dim sToday As String = GetToday()
        webui.setRightWindowRegion(sToday)
        ShowLeagueBanner(0, "Help")
    End Sub
    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function
    ''' <summary>
    ''' Choices 1, 2 and 4 to 9 open web pages through ShellExecute with no owner window, the
    ''' default verb and show command 1. Choice 3 starts the PDF under app\data with Process.Start,
    ''' and any other value does nothing.
    ''' </summary>
    Public Function loadHelp(webui As WebUI, jsonObj As Object) As Object

        Dim iLink As Integer = getValueFromJSDataObject(jsonObj, "i", Nothing)

        If iLink = 1 Then
            ShellExecute(0, Nothing, "http://www.eltaras.example/support/", Nothing, Nothing, 1)
        ElseIf iLink = 2 Then
            ShellExecute(0, Nothing, "http://www.eltaras.example/board/", Nothing, Nothing, 1)
        ElseIf iLink = 3 Then
            Process.Start(My.Application.Info.DirectoryPath & "\app\data\DDSCBhelp.pdf")
        ElseIf iLink = 4 Then
            ShellExecute(0, Nothing, "http://www.twitter.com/eltara/", Nothing, Nothing, 1)
        ElseIf iLink = 5 Then
            ShellExecute(0, Nothing, "http://www.youtube.com/c/eltaras/", Nothing, Nothing, 1)
        ElseIf iLink = 6 Then
            ShellExecute(0, Nothing, "http://www.facebook.com/eltaras/", Nothing, Nothing, 1)
        ElseIf iLink = 7 Then
            ShellExecute(0, Nothing, "http://www.instagram.com/eltarasgames/", Nothing, Nothing, 1)
        ElseIf iLink = 8 Then
            ShellExecute(0, Nothing, "http://www.twitch.tv/eltaras/", Nothing, Nothing, 1)
        ElseIf iLink = 9 Then
            ShellExecute(0, Nothing, "https://discord.com/invite/INVITE_CODE", Nothing, Nothing, 1)

        End If
        Return Nothing
    End Function

End Class
