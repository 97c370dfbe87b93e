Imports ElectricUI
Public Class _inpage
    Implements IPageModal

    Public Sub OnShowFromLink(webui As WebUI, activePageHandler As IPageHandler, queryStringParams As Dictionary(Of String, Object)) Implements IPageModal.OnShowFromLink
        'optional code that executes when shown from hyperlink, globally rather than locally, 
        'global links replace the whole page, local links just insert/swap around a <div>

    End Sub

    Public Sub OnHostPageLoad(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnHostPageLoad
        setStandardContent(webui)
    End Sub

    Public Sub OnHostPageCloseDown(webui As WebUI) Implements IPageModal.OnHostPageCloseDown
        'called when main page that hosts modals is closing down due to link being clicked on 
        'to change to lets say the HOME page.. 
    End Sub

    Public Sub OnShow(webui As WebUI, activePageHandler As IPageHandler, params As Object) Implements IPageModal.OnShow
        'normal code that executes when opened (things like setting states and so on should happen here)
        webui.html("#_inpage-someContent", "<br><span style='margin:4px' class='ui teal label'>Content added from VB in IPageModal::OnShow</span>", True)


    End Sub

    Public Sub OnClose(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnClose
        'called when close button clicked, or the open class called via js unload() function
        setStandardContent(webui)

    End Sub


    ''' <summary>
    ''' This is the only place the standard label markup is written.
    ''' </summary>
    Private Sub setStandardContent(webui As WebUI)
        webui.html("#_inpage-someContent", "<span class='ui purple label'>Content added from VB</span>", False)
    End Sub

End Class
