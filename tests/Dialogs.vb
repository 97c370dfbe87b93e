''' <summary>
''' Answers the next file dialog as a user would: types the path into its file name box and presses
''' Open (or Save) once the dialog shows.
''' </summary>
Public Module Dialogs
    Public Sub ChooseFile(path As String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                   Dim name = f.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                   Dim ok = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Open" OrElse b.Text = "Save")
                                   If name IsNot Nothing AndAlso ok IsNot Nothing Then
                                       t.Stop()
                                       name.Text = path
                                       ok.PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub
End Module
