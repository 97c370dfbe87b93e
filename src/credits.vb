' Page handler for the credits screen: every lifecycle hook is empty except OnLoadEnd, which
' passes an empty string to setCenterWindowRegion, and the background image comes from
' GetBackgroundURL through ICustomPageBackground.
Option Explicit On

Imports System.Collections.Specialized
Imports ElectricUI
Public Class credits : Inherits BasePageHandler : Implements ICustomPageBackground

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)

    End Sub
    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
    End Sub
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)
        webui.setCenterWindowRegion("")
    End Sub
    Public Overrides Sub CloseDown(ByVal webui As WebUI)
    End Sub
    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    '///////////////////////////////////////////////////////////////////////////////////////////////
    '// Public methods (Any methods that are called by the webpage)
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/credits.png"
    End Function

End Class
