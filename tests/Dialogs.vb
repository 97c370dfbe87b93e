Imports System.Reflection

''' <summary>
''' Answers, while an action runs, the file dialog it opens as a user would: types the path into the
''' file name box and presses Open (or Save); if the dialog refuses the path and stays open, presses
''' Cancel. Any message box is closed; with no path, every dialog is closed (cancelled).
''' </summary>
Public Module Dialogs
    Public Sub Answer(path As String, action As Action)
        Dim typed As Boolean = False
        Dim pressing As Boolean = False
        ' A dialog still shown is acted on once it is done (Listed) and no press of ours is still running: a press may
        ' open a message box (a refused path), through which the timer goes on ticking, and once that box
        ' is closed the dialog lists its folder anew before the press returns.
        Dim act = Sub(f As Form)
                      If pressing OrElse Not f.Visible OrElse Not Listed(f) Then Return
                      If path Is Nothing Then
                          f.Close()
                          Return
                      End If
                      Dim buttons = f.Controls.OfType(Of Button)()
                      Dim press = buttons.First(Function(b) b.Text = "Cancel")
                      If Not typed Then
                          typed = True
                          f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                          press = buttons.First(Function(b) b.Text = "Open" OrElse b.Text = "Save")
                      End If
                      pressing = True
                      press.PerformClick()
                      pressing = False
                  End Sub
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       f.Close()
                                   ElseIf f.GetType().Name = "DialogForm" Then
                                       ' Acted on after this tick, so the timer goes on ticking through any message box it opens.
                                       f.BeginInvoke(New Action(Sub() act(f)))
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

    ''' <summary>
    ''' Whether a dialog may be closed. Mono's file dialog lists its folder on a thread of its own, which then hands
    ''' the list to the dialog's file view, and that view draws the thumbnails of its pictures on another thread: a
    ''' dialog closed before either has reported makes it report to a closed window, and its exception ends the whole
    ''' process. So a file dialog is done once its latest listing thread has ended and the view has taken the list
    ''' (the view starts the thumbnails then; until then its thumbnail creator is Nothing). The thumbnail thread
    ''' reports only while it holds its creator's lock: that lock is taken here and kept, so it can never report to
    ''' the closed dialog (the dialog's own clean-up takes the same lock on this same thread).
    ''' </summary>
    Private Function Listed(f As Form) As Boolean
        Dim view = f.Controls.Cast(Of Control)().FirstOrDefault(Function(c) c.GetType().Name = "MWFFileView")
        If view Is Nothing Then Return True
        Dim worker = CType(Field(Field(view, "vfs"), "worker"), Threading.Thread)
        Dim thumbnails = Field(view, "thumbCreator")
        If worker Is Nothing OrElse worker.IsAlive OrElse thumbnails Is Nothing Then Return False
        Return Threading.Monitor.TryEnter(Field(thumbnails, "lockobject"))
    End Function

    Private Function Field(o As Object, name As String) As Object
        Return o.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o)
    End Function
End Module
