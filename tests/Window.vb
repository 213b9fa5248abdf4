<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs a real Form1 as the program does (Application.Run on its own thread), takes each step on that thread
' once no message box is open, and reads (Mono's MessageBoxForm keeps it in msgbox_text) and closes every
' message box rather than waiting on it. When the steps are done and the window is still open, it notes each
' control's text (and each list's items) and closes it.
Public Class Window
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Texts As New Dictionary(Of String, String)
    Public ReadOnly Items As New Dictionary(Of String, String())
    Public ClosedItself As Boolean = True

    Public Shared Function Run(ByVal ParamArray steps As Action(Of Form1)()) As Window
        Dim window As New Window
        Dim thread As New Threading.Thread(Sub() window.Drive(New Queue(Of Action(Of Form1))(steps)))
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        thread.Join()
        Return window
    End Function

    Private Sub Drive(ByVal steps As Queue(Of Action(Of Form1)))
        Dim form As New Form1
        Dim boxes As New Timer With {.Interval = 100}
        Dim stepper As New Timer With {.Interval = 300}
        AddHandler boxes.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.OfType(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                       Messages.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                       box.Close()
                                   Next
                               End Sub
        AddHandler stepper.Tick, Sub()
                                     If Application.OpenForms.Count > 1 Then Return
                                     If steps.Count > 0 Then
                                         steps.Dequeue()(form)
                                     Else
                                         For Each control As Control In form.Controls
                                             Texts(control.Name) = control.Text
                                             Dim combo = TryCast(control, ComboBox)
                                             If combo IsNot Nothing Then Items(control.Name) = combo.Items.Cast(Of Object).Select(Function(item) combo.GetItemText(item)).ToArray()
                                         Next
                                         ClosedItself = False
                                         form.Close()
                                     End If
                                 End Sub
        boxes.Start()
        stepper.Start()
        Application.Run(form)
        boxes.Dispose()
        stepper.Dispose()
    End Sub
End Class
