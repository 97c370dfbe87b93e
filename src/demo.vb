' Implements the ElectricUI modal page contract with empty lifecycle hooks, so its only behavior
' is loadStore asking the Windows shell to open a fixed web address.
Option Explicit On

Imports System.Runtime.InteropServices
Public Class demo
    Implements ElectricUI.IPageModal

    ''' <summary>
    ''' Every interface callback here does nothing, so hosting, showing or closing this modal
    ''' changes no state.
    ''' </summary>
    Public Sub OnShowFromLink(webui As ElectricUI.WebUI, activePageHandler As ElectricUI.IPageHandler, queryStringParams As Dictionary(Of String, Object)) Implements ElectricUI.IPageModal.OnShowFromLink

    End Sub
    Public Sub OnHostPageLoad(webui As ElectricUI.WebUI, activePageHandler As ElectricUI.IPageHandler) Implements ElectricUI.IPageModal.OnHostPageLoad
    End Sub
    Public Sub OnHostPageCloseDown(webui As ElectricUI.WebUI) Implements ElectricUI.IPageModal.OnHostPageCloseDown
    End Sub

    Public Sub OnShow(webui As ElectricUI.WebUI, activePageHandler As ElectricUI.IPageHandler, params As Object) Implements ElectricUI.IPageModal.OnShow

    End Sub

    Public Sub OnClose(webui As ElectricUI.WebUI, activePageHandler As ElectricUI.IPageHandler) Implements ElectricUI.IPageModal.OnClose

    End Sub
    Public Sub loadStore()
        ' A zero handle gives no owner window, Nothing selects the default verb, and 1 requests a
        ' normally shown window.
        ShellExecute(0, Nothing, "https://shop.example/", Nothing, Nothing, 1)
    End Sub

    ''' <summary>
    ''' Declare binds the ANSI entry point, so strings go out as ANSI text.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (
ByVal hWnd As Integer,
<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpOperation As String,
<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFile As String,
<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpParameters As String,
<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpDirectory As String,
ByVal nShowCmd As Integer) As Integer
End Class
