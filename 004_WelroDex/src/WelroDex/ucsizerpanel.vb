' Lets the user resize the parent form by dragging a grip. A left-button press on the grip starts
' a timer, each tick resizes the form so its bottom-right corner follows the mouse, and releasing
' the button stops the timer. The parent form is captured on Load, which must run before any tick.
Namespace WelroDex
Public Class ucsizerpanel
    Dim _P As Form
    Dim _IsMousing As Boolean
    Public Sub New()
        _IsMousing = False
        InitializeComponent()
    End Sub

    Private Sub Grip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grip.MouseDown
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        _rtnr.Enabled = True
        _IsMousing = True
    End Sub
    Private Sub Grip_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grip.MouseHover
        Me.Cursor = Cursors.SizeNWSE
    End Sub
    Private Sub Grip_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grip.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        _rtnr.Enabled = False
        _IsMousing = False
    End Sub
    Private Sub _rtnr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _rtnr.Tick
        Dim Delta As Point
        With Me

            ' The new size is the screen mouse position minus the form's top-left corner; a mouse
            ' at (500,400) with the form at (100,100) gives 400x300.
            Delta = New Point(System.Windows.Forms.Control.MousePosition.X - _P.Left, _
                    System.Windows.Forms.Control.MousePosition.Y - _P.Top)

            If Delta.X >= _P.MinimumSize.Width AndAlso _
               Delta.Y >= _P.MinimumSize.Height Then
                ' A zero maximum dimension means that axis has no limit. Sizes outside the limits
                ' are skipped, not clamped.
                If (_P.MaximumSize.Width = 0 OrElse Delta.X <= _P.MaximumSize.Width) AndAlso _
                   (_P.MaximumSize.Height = 0 OrElse Delta.Y <= _P.MaximumSize.Height) Then
                    _P.Size = Delta
                End If
            End If

        End With
    End Sub

    Private Sub ucsizerpanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _P = Me.ParentForm
        _rtnr.Enabled = False
    End Sub

    Private Sub Grip_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Grip.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub
End Class
End Namespace
