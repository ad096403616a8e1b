' Gives a borderless form its own title bar, drag-to-move, grip resizing and caption buttons. The
' constructor strips the form's border and either hosts the form inside this control's body panel
' or docks this control over the form, then keeps the reference that every handler acts on. A left
' press on the tool strip starts a drag that moves the form and halves its opacity until release.
' While the grip is held, a timer resizes the form to follow the cursor.
Option Strict Off
Namespace WelroDex
Public Class ucfwrapper
    Dim form2wrap As Form
    Dim appWasClosing As Boolean = False
    Dim forceClose As Boolean = False
    Dim Exposed As Boolean
    Dim x, y As Integer
    ''' <summary>
    ''' Set by a left press and cleared by a left release; frmMove moves the form only while it is
    ''' True.
    ''' </summary>
    Dim mouseDowned As Boolean = False
    Dim firstMove As Boolean = False
    ''' <summary>
    ''' Press point in the pressed control's client coordinates, used as the drag anchor.
    ''' </summary>
    Dim formx, formy As Integer

    Public Sub New(ByVal thisform As Form, Optional ByVal EmbedFormInMe As Boolean = False)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler thisform.TextChanged, AddressOf captionChanged

        thisform.FormBorderStyle = FormBorderStyle.None

        If EmbedFormInMe = True Then
            ' A form must stop being top-level before it can be added to another control's
            ' Controls collection.
            thisform.TopLevel = False
            _pnlBody.Controls.Add(thisform)
            thisform.Dock = DockStyle.Fill
        Else
            ' Without embedding, this control fills the form and provides its frame.
            thisform.Controls.Add(Me)
            Me.Dock = DockStyle.Fill
        End If

        form2wrap = thisform

        ' Tool strip events go to the same drag handlers as this control's own mouse events.
        AddHandler _ts.MouseDown, AddressOf formMouseDown
        AddHandler _ts.MouseUp, AddressOf formMouseUp
        AddHandler _ts.MouseMove, AddressOf frmMove
    End Sub
    Public Sub captionChanged(ByVal sender As Object, ByVal e As Object)
        ' Late-bound under Option Strict Off; sender is the wrapped form.
        lblcaption.Text = sender.Text()
    End Sub

    Private Sub setToolstrip()
    End Sub

#Region "Move Form"

    Private Sub formMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        mouseDowned = True
        formx = e.X
        formy = e.Y
        form2wrap.Opacity = 0.5
    End Sub


    Private Sub formMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        mouseDowned = False
        form2wrap.Opacity = 1
    End Sub

    Private Sub frmMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        Dim temp As Point
        If mouseDowned Then
            temp = New Point()
            ' The client-relative mouse position moves with the form, so each event applies only
            ' the new offset. A press at (10, 5) followed by a move to (30, 8) shifts the form by
            ' (20, 3).
            temp.X = form2wrap.Location.X + (e.X - formx)
            temp.Y = form2wrap.Location.Y + (e.Y - formy)
            form2wrap.Location = temp
            temp = Nothing
        End If

    End Sub

    Private Sub frmTempSize(ByVal sender As Object, ByVal e As EventArgs) Handles _rtnr.Tick
        ' The form's size is the cursor's screen position less the form's location, so a cursor at
        ' (800, 600) over a form at (100, 50) gives a 700 x 550 form.
        form2wrap.Size = New Size(MousePosition.X - form2wrap.Location.X, MousePosition.Y - form2wrap.Location.Y)
    End Sub

#End Region

    ''' <summary>
    ''' Actions are chosen by the button's trimmed text. Any other text does nothing, and pressing
    ''' minimize or maximize again restores the Normal state.
    ''' </summary>
    Private Sub mcloseClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click, cmdMax.Click, cmdMin.Click
        Dim btntxt As Object
        Dim frm As Object
        frm = form2wrap

        If TypeOf frm Is Form Then
            btntxt = sender.text.Trim
            If btntxt = "Minimize This Form" Then
                If frm.WindowState = FormWindowState.Minimized Then
                    frm.WindowState = FormWindowState.Normal
                Else
                    frm.WindowState = FormWindowState.Minimized
                End If
            ElseIf btntxt = "Maximize This Form" Then
                If frm.WindowState = FormWindowState.Maximized Then
                    frm.WindowState = FormWindowState.Normal
                Else
                    frm.WindowState = FormWindowState.Maximized
                End If
            ElseIf btntxt = "Close" Then
                frm.Close()
            End If
        End If
    End Sub

    Private Sub gripMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Grip.MouseDown
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        ' The timer resizes the form on each tick until the grip is released.
        _rtnr.Enabled = True
        Me.Cursor = AppSettings.ControlHelpers.GetHandCursor()
    End Sub

    Private Sub gripMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Grip.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        _rtnr.Enabled = False
        Me.Cursor = Cursors.Default
        firstMove = False
    End Sub

    Private Sub formMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
    End Sub

    Private Sub footPaint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _pnlfoot.Paint
    End Sub

    Private Sub gripClick(ByVal sender As Object, ByVal e As EventArgs) Handles Grip.Click
    End Sub
End Class
End Namespace
