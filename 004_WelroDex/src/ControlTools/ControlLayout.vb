Namespace ControlTools
''' <summary>
''' Stops a control laying out and drawing while a form rebuilds its contents, and starts it again
''' afterwards (each pair nests: only the outermost resume lays the control out and redraws it);
''' centres forms and shows the wait cursor over a control.
''' </summary>
Public NotInheritable Class ControlLayout

    Private Sub New()
    End Sub

    Public Shared Sub SuspendDrawing(ByVal ctl As Control)
        If ctl Is Nothing Then Exit Sub
        ctl.SuspendLayout()
    End Sub

    Public Shared Sub ResumeDrawing(ByVal ctl As Control)
        If ctl Is Nothing Then Exit Sub
        ctl.ResumeLayout(True)
        ctl.Invalidate(True)
    End Sub

    Public Shared Sub SuspendLayout(ByVal ctl As Control)
        SuspendDrawing(ctl)
    End Sub

    ''' <summary>
    ''' Lays the control out again with what it now holds and redraws it.
    ''' </summary>
    Public Shared Sub Apply(ByVal ctl As Control)
        If ctl Is Nothing Then Exit Sub
        ctl.PerformLayout()
        ctl.Invalidate(True)
    End Sub

    ''' <summary>
    ''' Lays the list panel out with what it holds now: the popup calls it before and after it
    ''' refills the panel.
    ''' </summary>
    Public Shared Sub Configure(ByVal ctl As Control)
        Apply(ctl)
    End Sub

    Public Shared Sub BeginUpdate(ByVal ctl As Control)
        SuspendDrawing(ctl)
    End Sub

    Public Shared Sub EndUpdate(ByVal ctl As Control)
        ResumeDrawing(ctl)
    End Sub

    ''' <summary>
    ''' While a list is refilled its changes are not laid out or drawn one by one.
    ''' </summary>
    Public Shared Sub OffChangeHandles(ByVal ctl As Control)
        SuspendDrawing(ctl)
    End Sub

    Public Shared Sub OnChangeHandles(ByVal ctl As Control)
        ResumeDrawing(ctl)
    End Sub

    ''' <summary>
    ''' Puts the form in the middle of the primary screen's working area.
    ''' </summary>
    Public Shared Sub CenterFormOnPrimaryScreen(ByVal frm As Form)
        If frm Is Nothing Then Exit Sub
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        frm.StartPosition = FormStartPosition.Manual
        frm.Location = New Point(area.Left + Math.Max(0, (area.Width - frm.Width) \ 2),
                                 area.Top + Math.Max(0, (area.Height - frm.Height) \ 2))
    End Sub

    Public Shared Sub SetWaitCursor(ByVal ctl As Control)
        If ctl Is Nothing Then Exit Sub
        ctl.Cursor = Cursors.WaitCursor
        ctl.Update()
    End Sub

    Public Shared Sub ResetCursor(ByVal ctl As Control)
        If ctl Is Nothing Then Exit Sub
        ctl.Cursor = Cursors.Default
    End Sub
End Class
End Namespace
