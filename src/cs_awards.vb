' Page handler for the awards screen that only forwards OnLoadEnd to the base handler.
Imports ElectricUI
Imports System.Collections.Specialized

Public Class cs_awards : Inherits BasePageHandler
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        MyBase.OnLoadEnd(webui, queryStringParams)
    End Sub

End Class
