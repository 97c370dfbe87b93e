''' <summary>
''' Answers, while an action runs, the file dialog it opens as a user would: types the path into the
''' file name box and presses Open (or Save); if the dialog refuses the path and stays open, presses
''' Cancel. Any message box is closed; with no path, every dialog is closed (cancelled).
''' </summary>
Public Module Dialogs
    Public Sub Answer(path As String, action As Action)
        Dim typed As Boolean = False
        Dim seen As Integer = 0
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If path Is Nothing OrElse f.GetType().Name = "MessageBoxForm" Then
                                       f.Close()
                                   ElseIf f.GetType().Name = "DialogForm" Then
                                       ' The dialog lists its folder on a thread of its own; it is answered once that is done.
                                       seen += 1
                                       If seen < 5 Then Continue For
                                       Dim buttons = f.Controls.OfType(Of Button)()
                                       Dim press = buttons.First(Function(b) b.Text = "Cancel")
                                       If Not typed Then
                                           typed = True
                                           f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                                           press = buttons.First(Function(b) b.Text = "Open" OrElse b.Text = "Save")
                                       End If
                                       ' Pressed after this tick, so the timer goes on ticking through any message box it opens.
                                       f.BeginInvoke(New Action(AddressOf press.PerformClick))
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
        End Try
    End Sub
End Module
