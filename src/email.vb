Imports ElectricUI
Imports ElectricUI.Au.DataAccess

''' <summary>
''' Inbox page: the logged-in user's Emails rows (the coach's own file, or the commissioner file for
''' UserLoaded 0). Opening a mail marks it read; the summer and transfer skip buttons run the skips.
''' </summary>
Public Class email
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "Email"
    End Sub

    Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    Private Function MailDB() As ElectricUI.Au.DataAccess.SQLite
        If UserLoaded > 0 Then Return g_ownerDB(CoachList.Item(UserLoaded).CoachID)
        Return g_commishDB
    End Function

    ''' <summary>Rows addressed to the loaded user, newest first, as email-link rows.</summary>
    Function returnItems(webui As WebUI, jsonObj As Object) As Object
        Dim sb As New Text.StringBuilder("<table class='ui inverted selectable table'>")
        For Each m In MailDB().loadDataListSQL("SELECT * FROM Emails ORDER BY Day DESC, ID DESC")
            If m("CoachID") <> UserLoaded Then Continue For
            sb.Append("<tr class='email-link' emailID='" & m("ID") & "'" & If(m("Read") = 0, " style='font-weight:bold'", "") & "><td>" & ConvertDate(m("Day")) & "</td><td>" & m("From") & "</td><td>" & m("Subject") & "</td></tr>")
        Next
        webui.html("#emaillist", sb.Append("</table>").ToString(), False)
        Return Nothing
    End Function

    ''' <summary>Shows mail i1 and marks it read. Skip mail gets its skip buttons.</summary>
    Function loadShowEmail(webui As WebUI, jsonObj As Object) As Object
        Dim iID As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "i1", 0)
        Dim p As New List(Of insertParameterSQLite) From {New insertParameterSQLite With {.name = "@ID", .value = iID}}
        MailDB().preparedInsert("UPDATE Emails SET Read = 1 WHERE ID = @ID", p, Nothing)
        For Each m In MailDB().loadDataListSQL("SELECT * FROM Emails")
            If m("ID") <> iID Then Continue For
            Dim s As String = "<h4>" & m("Subject") & "</h4><p>From: " & m("From") & "<br>" & ConvertDate(m("Day")) & "</p><p>" & m("Message") & "</p>"
            If m("Type") = "skipsummer" And m("ActionTaken") = 0 Then
                s &= "<button class='bluebutton' id='btnskip1'>Skip to " & ConvertDate(141) & "</button><button class='bluebutton' id='btnskip2'>Skip to " & ConvertDate(155) & "</button><button class='bluebutton' id='btnskip3'>Skip to " & ConvertDate(197) & "</button>"
            ElseIf m("Type") = "transfersession" And m("ActionTaken") = 0 And League.GameDate <= 53 Then
                s &= "<button class='bluebutton' id='btnskiptransfers'>Skip Sessions</button>"
            End If
            webui.html("#emailbody", s, False)
        Next
        Return Nothing
    End Function

    Private Sub MarkTaken(jsonObj As Object)
        Dim p As New List(Of insertParameterSQLite) From {New insertParameterSQLite With {.name = "@ID", .value = HelperLib.getValueFromJSDataObject(jsonObj, "i1", 0)}}
        MailDB().preparedInsert("UPDATE Emails SET ActionTaken = 1 WHERE ID = @ID", p, Nothing)
    End Sub

    ''' <summary>Skip button of mail i1: iTime 1, 2 or 3 as SkipSummer takes it.</summary>
    Function loadSkipSummer(webui As WebUI, jsonObj As Object) As Object
        MarkTaken(jsonObj)
        SkipSummer(HelperLib.getValueFromJSDataObject(jsonObj, "iTime", 0))
        Return Nothing
    End Function

    ''' <summary>Skip sessions button of mail i1: the AI runs the transfer sessions up to day 56.</summary>
    Function loadSkipTransfers(webui As WebUI, jsonObj As Object) As Object
        MarkTaken(jsonObj)
        TransferSkip = True
        TempAIControl = League.AutoOffseason
        League.AutoOffseason = True
        While League.GameDate <= 53
            AdvanceClick(webui)
        End While
        League.AutoOffseason = TempAIControl
        TransferSkip = False
        If UserLoaded > 0 Then
            webui.GoToPage(If(CoachList.Item(UserLoaded).TeamID > 0, "dashboard.html", "office.html"), True)
        Else
            webui.GoToPage("commishoffice.html", True)
        End If
        Return Nothing
    End Function

End Class
