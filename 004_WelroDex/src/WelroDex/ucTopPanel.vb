' Turns a user control into a custom title bar for the form that hosts it. It removes the form's
' native border, shows the caption and minimise, maximise and close buttons, and lets the user
' drag the form by the caption or toolstrip. DoSetup runs on Load and stores the parent form in
' MyForm, which the drag handlers rely on. While the left button is held, a 50 ms timer replays
' mouse moves, and releasing the button lets StopDrag maximise the form or snap it to half a
' screen.
Namespace WelroDex
Public Class ucTopPanel
    ''' <summary>
    ''' True from a left-button press until StopDrag; while false, mouse moves only reset the
    ''' cursor.
    ''' </summary>
    Dim MovingWindow As Boolean = False
    ''' <summary>
    ''' Offset from the grab point, taken on mouse-down; each later move shifts the form by how far
    ''' the cursor has drifted from it.
    ''' </summary>
    Private MoveXDiff As Integer
    Private MoveYDiff As Integer
    Private MovingTimer As Timer = New Timer()
    Private MovingLocation As Point
    ''' <summary>
    ''' Control that received the mouse-down; DragCheck converts the cursor into this control's
    ''' client coordinates so replayed moves match real ones.
    ''' </summary>
    Private MovingSource As Control
    Public Sub New(ByVal AttachToForm As Form)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.lblcaption.Text = AttachToForm.Text

        ' A form with a control box keeps the toolstrip visible; only forms without one fall
        ' through and hide it.
        If AttachToForm.ControlBox = True Then Exit Sub

        Me.MainToolStrip.Visible = False
    End Sub

    ''' <summary>
    ''' Height is the caption font height plus the panel's vertical padding, plus the toolstrip when
    ''' visible. For example, font 16 with padding 4 and 4 gives 24, and a visible 25 px toolstrip
    ''' with no padding raises it to 49.
    ''' </summary>
    Public Function TotalSizes() As Integer
        Dim rtn As Integer = 0

        Dim tempLabel As New Label()
        tempLabel.AutoSize = True
        tempLabel.Font = lblcaption.Font
        tempLabel.Text = CType(Me.lblcaption, Label).Text
        rtn = tempLabel.Font.Height + TopPanel.Padding.Top + TopPanel.Padding.Bottom

        If Me.MainToolStrip.Visible = True Then
            rtn += Me.MainToolStrip.Height + Me.MainToolStrip.Padding.Top + Me.MainToolStrip.Padding.Bottom
        End If

        Return rtn
    End Function

    ''' <summary>
    ''' Bound to the parent form's TextChanged event in DoSetup; Sender is read late-bound, so it
    ''' must expose Text.
    ''' </summary>
    Public Sub ParentCaptionChanged(ByVal Sender As Object, ByVal e As Object)
        Me.lblcaption.Text = Sender.Text
        Me.Height = Me.TotalSizes
        Me.SendToBack()
        MyForm.Invalidate()
    End Sub

    Public Sub DoSetup()

        ' Docked controls at the back of the z-order are laid out first, so sending the panel back
        ' before docking it to the top keeps it above the form's other docked controls.
        Me.SendToBack()
        Me.Dock = DockStyle.Top

        MyForm = Me.ParentForm

        AddHandler Me.ParentForm.TextChanged, AddressOf ParentCaptionChanged

        AddHandler Me.MainToolStrip.MouseDown, AddressOf MoveWindowDownHandler
        AddHandler Me.MainToolStrip.MouseUp, AddressOf StopMove
        AddHandler Me.MainToolStrip.MouseMove, AddressOf MovingMouseHandler
        AddHandler Me.lblcaption.MouseDown, AddressOf MoveWindowDownHandler
        AddHandler Me.lblcaption.MouseUp, AddressOf StopMove
        AddHandler Me.lblcaption.MouseMove, AddressOf MovingMouseHandler

        AddHandler Me.lblcaption.DoubleClick, AddressOf MinMax
        AddHandler Me.MainToolStrip.DoubleClick, AddressOf MinMax

        Dim OriginalBorderStyle As Windows.Forms.FormBorderStyle = Me.ParentForm.FormBorderStyle
        ' Dropping the native border hides the system title bar; the buttons then copy the form's
        ' original MaximizeBox, MinimizeBox and ControlBox settings.
        Me.ParentForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.cmdMax.Visible = Me.ParentForm.MaximizeBox
        Me.cmdMin.Visible = Me.ParentForm.MinimizeBox
        Me.cmdClose.Visible = Me.ParentForm.ControlBox

        If Not Me.ParentForm.ControlBox Then
            Me.MainToolStrip.Visible = False
        End If

        If Me.ParentForm Is Nothing Then Exit Sub
        If OriginalBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D Then
            Me.cmdMax.Visible = False
            Me.cmdMin.Visible = False
        End If

        Me.ShowMaxIcon(False)

        Me.Height = Me.TotalSizes

        ' The timer stays off until a drag starts; StartDragCheck switches it on.
        MovingTimer.Interval = 50
        MovingTimer.Enabled = False

        AddHandler MovingTimer.Tick, AddressOf DragCheck

        Me.SendToBack()
    End Sub
    ''' <summary>
    ''' Image 4 is shown when the form is maximised or the caller passes True, and image 1
    ''' otherwise. StopDrag passes True because it has just maximised the form.
    ''' </summary>
    Public Sub ShowMaxIcon(Optional ByVal maximized As Boolean = False)
        If Me.ParentForm Is Nothing Then Exit Sub

        If Me.ParentForm.WindowState = FormWindowState.Maximized Or maximized Then
            Me.cmdMax.Image = Me.img.Images(4)
        Else
            Me.cmdMax.Image = Me.img.Images(1)
        End If
    End Sub

    Dim MyForm As Form

    ''' <summary>
    ''' Only a left press starts a drag, and the form goes half transparent until StopDrag sets
    ''' opacity back to 1.
    ''' </summary>
    Private Sub MoveWindowDownHandler(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        MovingWindow = True
        MovingSource = CType(sender, Control)
        MoveXDiff = e.X - Me.Left
        MoveYDiff = e.Y - Me.Top
        MyForm.Opacity = 0.5
    End Sub

    Private Sub StopMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.StopDrag()
        End If
    End Sub

    ''' <summary>
    ''' Runs three snap checks in order. A form whose top is above 1 px is maximised. A form that
    ''' goes past the right edge of all working areas combined is snapped to the right half of the
    ''' last screen. A cursor within 20 px of the left edge snaps the form to the left half of the
    ''' primary screen.
    ''' </summary>
    Public Sub StopDrag()
        Dim TotalWidth As Integer
        Dim FormPos As Point

        If TypeOf Me.Parent Is Form Then
            FormPos = CType(Me.Parent, Form).Location
            If FormPos.Y < 1 Then
                CType(Me.Parent, Form).Location = New Point(CType(Me.Parent, Form).Location.X, 0)
                CType(Me.Parent, Form).WindowState = FormWindowState.Maximized
                Me.ShowMaxIcon(True)
            End If

            TotalWidth = 0
            For Each scr As Screen In Screen.AllScreens
                TotalWidth += scr.WorkingArea.Width
            Next

            FormPos = CType(Me.Parent, Form).Location
            ' With two 1920 px screens, TotalWidth is 3840. An 800 px form snaps once X exceeds
            ' 3042, becoming 960 wide and moving to X 2880, Y 0.
            If FormPos.X > TotalWidth + 2 - CType(Me.Parent, Form).Width Then
                CType(Me.Parent, Form).Width = CInt(Screen.AllScreens(Screen.AllScreens.Count - 1).WorkingArea.Width / 2)
                CType(Me.Parent, Form).Height = Screen.AllScreens(Screen.AllScreens.Count - 1).WorkingArea.Height
                CType(Me.Parent, Form).Location = New Point(CInt(TotalWidth - Screen.AllScreens(Screen.AllScreens.Count - 1).WorkingArea.Width / 2), 0)
            End If

            FormPos = Cursor.Position
            If FormPos.X < 20 Then
                CType(Me.Parent, Form).Width = CInt(My.Computer.Screen.WorkingArea.Width / 2)
                CType(Me.Parent, Form).Height = My.Computer.Screen.WorkingArea.Height
                CType(Me.Parent, Form).Location = New Point(0, 0)
            End If
        End If

        Me.Invalidate()
        MovingWindow = False
        MyForm.Opacity = 1
    End Sub

    ''' <summary>
    ''' Turning the timer off and on again restarts its 50 ms countdown, so DragCheck only fires
    ''' after real mouse moves have paused for that long.
    ''' </summary>
    Public Sub StartDragCheck(Temp As Point)
        Me.MovingTimer.Enabled = False
        MovingLocation = MyForm.Location
        Me.MovingTimer.Enabled = True
    End Sub

    Private Sub MovingMouseHandler(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        ActionMovingMouseHandler(e)
    End Sub

    Private Sub ActionMovingMouseHandler(ByVal e As MouseEventArgs)
        Me.ParentForm.Cursor = Cursors.Default
        Me.Cursor = Cursors.Default

        If Not MovingWindow Then Exit Sub

        ' Dragging a maximised form more than 20 px down restores it first. The ratio keeps the
        ' grab point at the same fraction of the width: with a 1920 px maximised width, the cursor
        ' at 960 and a restored width of 800, the form moves to X 560.
        If Cursor.Position.Y > 20 And CType(Me.Parent, Form).WindowState = FormWindowState.Maximized Then
            Dim ParentWindow As Form = CType(Me.Parent, Form)
            Dim Ratio As Double = (Cursor.Position.X - Me.Parent.Left) / ParentWindow.Width
            ParentWindow.WindowState = FormWindowState.Normal
            ParentWindow.Location = New Point(CInt(Cursor.Position.X - Ratio * ParentWindow.Width), Cursor.Position.Y - 20)
            ' The offsets are re-based after the restore so the next move continues from the new
            ' position without a jump.
            MoveXDiff = Cursor.Position.X - Me.Parent.Left
            MoveYDiff = Cursor.Position.Y - Me.Parent.Top
            Me.ShowMaxIcon(False)
            Exit Sub
        End If

        Dim NewLocation As New Point
        ' e is in the grabbing control's client coordinates, so e.X minus MoveXDiff is the
        ' distance the form still has to move to stay under the cursor.
        NewLocation.X = MyForm.Location.X + (e.X - MoveXDiff)
        NewLocation.Y = MyForm.Location.Y + (e.Y - MoveYDiff)
        StartDragCheck(NewLocation)
        MyForm.Location = NewLocation
    End Sub

    ''' <summary>
    ''' The control stops getting MouseMove events once the cursor leaves it, so this tick keeps the
    ''' form following the cursor. When the button is released the timer stays off, and the drag
    ''' ends in StopDrag.
    ''' </summary>
    Public Sub DragCheck(ByVal sender As Object, ByVal e As EventArgs)
        MovingTimer.Enabled = False
        If (Control.MouseButtons And Windows.Forms.MouseButtons.Left) <> 0 Then
            Dim FakeDrop As MouseEventArgs
            Dim DropAt As Point = If(MovingSource, CType(Me, Control)).PointToClient(Control.MousePosition)

            ' Screen position converted to the grabbing control's client coordinates gives the
            ' coordinates a real MouseMove would carry.
            FakeDrop = New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, DropAt.X, DropAt.Y, 0)

            ActionMovingMouseHandler(FakeDrop)
            MovingTimer.Enabled = True
        End If
    End Sub

#Region "New Width Height"


    ''' <summary>
    ''' Double-click handler for the caption and toolstrip, which toggle between maximised and
    ''' normal. It also accepts the three buttons as Sender.
    ''' </summary>
    Public Sub MinMax(ByVal Sender As Object, ByVal e As EventArgs)
        If (Me.ParentForm IsNot Nothing And Sender Is Me.cmdMin) Then
            Me.ParentForm.WindowState = FormWindowState.Minimized
        End If

        If (Me.ParentForm IsNot Nothing And Sender Is Me.cmdMax) Then
            If (Me.ParentForm.WindowState = FormWindowState.Maximized) Then
                Me.ParentForm.WindowState = FormWindowState.Normal
                Me.Invalidate()
            Else
                Me.ParentForm.WindowState = FormWindowState.Maximized
            End If
        End If

        If (Sender Is Me.lblcaption Or Sender Is Me.MainToolStrip) Then
            If (Me.ParentForm.WindowState = FormWindowState.Maximized) Then
                Me.ParentForm.WindowState = FormWindowState.Normal
                Me.Invalidate()
            Else
                Me.ParentForm.WindowState = FormWindowState.Maximized
            End If
        End If

        If (Sender Is Me.cmdClose) Then
            Me.ParentForm.Close()
        End If

        ' Passing False lets the icon follow the form's actual WindowState after the toggle.
        Me.ShowMaxIcon(False)
    End Sub


#End Region

    ''' <summary>
    ''' Button clicks take the same minimise, maximise and close path as MinMax.
    ''' </summary>
    Private Sub WindowButtons_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click, cmdMax.Click, cmdMin.Click
        If (Me.ParentForm IsNot Nothing And sender Is Me.cmdMin) Then
            Me.ParentForm.WindowState = FormWindowState.Minimized
        End If

        If (Me.ParentForm IsNot Nothing And sender Is Me.cmdMax) Then
            If (Me.ParentForm.WindowState = FormWindowState.Maximized) Then
                Me.ParentForm.WindowState = FormWindowState.Normal
                Me.Invalidate()
            Else
                Me.ParentForm.WindowState = FormWindowState.Maximized
            End If
        End If

        If (sender Is Me.cmdClose) Then
            Me.ParentForm.Close()
        End If

        Me.ShowMaxIcon(False)
    End Sub

    ''' <summary>
    ''' Setup waits for Load because ParentForm is only set once the control is sited on a form.
    ''' </summary>
    Private Sub LoadHandler(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.DoSetup()
        Me.lblcaption.Dock = DockStyle.Fill
        Me.lblcaption.Refresh()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Hiding or showing the toolstrip changes TotalSizes, so the panel height is recomputed.
    ''' </summary>
    Private Sub MainToolStrip_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MainToolStrip.VisibleChanged
        Me.Height = Me.TotalSizes
    End Sub

    Private Sub butSelectTheme_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butSelectTheme.Click
        Helpers2.SkinModule.ShowSkinPreview(Me)
    End Sub

    ''' <summary>
    ''' Moving the panel to the front and then the back again re-triggers the parent's docking
    ''' layout at the new height, and leaves the panel first in docking order.
    ''' </summary>
    Private Sub lblcaption_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lblcaption.FontChanged
        Me.Height = Me.TotalSizes
        Me.BringToFront()
        Me.SendToBack()
    End Sub

    ''' <summary>
    ''' The height is recomputed for the new caption.
    ''' </summary>
    Private Sub lblcaption_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lblcaption.TextChanged
        Me.Height = Me.TotalSizes
        Me.BringToFront()
    End Sub
End Class
End Namespace
