Imports ElectricUI
''' <summary>
''' All IPageModal handlers here are left empty, but the class must still implement every one of
''' them. Removing a handler breaks the build.
''' </summary>
Public Class _incModal
    Implements IPageModal


    Public Sub OnShowFromLink(webui As WebUI, activePageHandler As IPageHandler, queryStringParams As Dictionary(Of String, Object)) Implements IPageModal.OnShowFromLink
        'optional code that executes when shown from hyperlink, globally rather than locally, 
        'global links replace the whole page, local links just insert/swap around a <div>

    End Sub

    Public Sub OnHostPageLoad(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnHostPageLoad

    End Sub

    Public Sub OnHostPageCloseDown(webui As WebUI) Implements IPageModal.OnHostPageCloseDown
        'called when main page that hosts modals is closing down due to link being clicked on 
        'to change to lets say the HOME page.. 
    End Sub

    Public Sub OnShow(webui As WebUI, activePageHandler As IPageHandler, params As Object) Implements IPageModal.OnShow
        'normal code that executes when opened (things like setting states and so on should happen here)

    End Sub

    Public Sub OnClose(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnClose
        'called when close button clicked, or the open class called via js unload() function

    End Sub


    Public Sub testMe()
        ' This uses g_webUI rather than a WebUI argument, so callers need none, and runOnUIThread
        ' raises the message box instead of the calling thread.
        g_webUI.runOnUIThread(New WebUI.invokeUIThread(Sub()
                                                           'this can interact with UI...
                                                           MsgBox("hello from _incModal.testMe()")
                                                       End Sub))
    End Sub


    Public Sub anotherTest(ByVal i As Integer, ByVal s As String)
        ' The lambda captures i and s, so the box shows the values passed to this call.
        g_webUI.runOnUIThread(New WebUI.invokeUIThread(Sub()
                                                           'this can interact with UI...
                                                           MsgBox($"hello from _incModal.anotherTest() you passed: {i}, {s}")
                                                       End Sub))
    End Sub

End Class
