' Gives the gamescreen2d page handler its close and unload hooks, and a fixed background image
' through the custom page background interface.
Option Explicit On
Option Strict On

Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' Leaves cancel as the caller passed it, so this handler never vetoes an unload itself.
    ''' </summary>
    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://html/images/gamescreen2d/gamescreen2dbg.png"
    End Function
End Class
