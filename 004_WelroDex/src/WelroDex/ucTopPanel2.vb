' Turns this control into a custom title bar that moves, snaps and maximises its form. DoSetup
' docks it to the top and records the form's border style before setting the border to none,
' because StopDrag and Maximise branch on that recorded style. Mouse events from the caption label
' and the control panel share one drag path. MouseDown records the grab point, MouseMove and a 50
' ms timer both feed DragForm, and MouseUp ends in StopDrag, which snaps the form to a screen edge
' or restores its held size. The icon boxes close, minimise, toggle maximise and open a skin
' preview.
Namespace WelroDex
Public Class ucTopPanel2
    Private mDrag As Boolean
    ''' <summary>
    ''' Together with mYPos, this is the grab point in client coordinates of mDragSource. DragForm
    ''' subtracts it from each new cursor position to get the movement.
    ''' </summary>
    Private mXPos As Integer
    Private mYPos As Integer
    Private mDragSource As Control
    ''' <summary>
    ''' Set to true once a drag really changes the location. StopDrag restores the held size only
    ''' when this is set, so a click without a move keeps a snapped size.
    ''' </summary>
    Private mMoved As Boolean

#Region " Maximise Restore code "
    Private RefForm As System.Windows.Forms.Form
    Private DragCheckTimer As New System.Windows.Forms.Timer
    Private _offset As System.Drawing.Point
    Private FormBorder As FormBorderStyle
    Private BackColorHold As Color
    ''' <summary>
    ''' Holds the form size from before the first snap. A snap or maximise stores it only while
    ''' MaxFormWidth is false, so later snaps keep the first size.
    ''' </summary>
    Private TextSize As Size
    ''' <summary>
    ''' Set to true only by the left and right half-screen snaps. It is cleared when a drop away
    ''' from the edges restores TextSize.
    ''' </summary>
    Private MaxFormWidth As Boolean
    ''' <summary>
    ''' Set to true only while Maximise changes WindowState. DragForm does nothing while it is set.
    ''' </summary>
    Private mMaximized As Boolean
    Private mThemeIcons As Boolean

    ''' <summary>
    ''' The title bar of RefForm; with ThemeIcons the picture boxes take the bar's colour and are
    ''' kept square.
    ''' </summary>
    Public Sub New(ByVal RefForm As System.Windows.Forms.Form, ByVal ThemeIcons As Boolean)
        InitializeComponent()
        ' DoSetup later replaces this reference with ParentForm, so the form that hosts the
        ' control is the one that gets moved.
        Me.RefForm = RefForm
        mThemeIcons = ThemeIcons
    End Sub

    ''' <summary>
    ''' e.X and e.Y are relative to the pressed control, and that control is kept as mDragSource for
    ''' later conversions. Only the left button starts a drag. The form stays half transparent until
    ''' StopDrag sets its opacity back to 1.
    ''' </summary>
    Private Sub lblcaption_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            mDrag = True
            mDragSource = CType(sender, Control)
            mMoved = False
            mXPos = e.X
            mYPos = e.Y
            RefForm.Opacity = 0.5
        Else
            Exit Sub
        End If
    End Sub

    Private Sub lblcaption_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then StopDrag() Else Exit Sub
    End Sub

    ''' <summary>
    ''' Snapping happens only when the recorded border style is Sizable or SizableToolWindow. For
    ''' any parent, the method always ends the drag and restores full opacity.
    ''' </summary>
    Public Sub StopDrag()
        If TypeOf Me.Parent Is Form Then
            If FormBorder = System.Windows.Forms.FormBorderStyle.Sizable OrElse FormBorder = FormBorderStyle.SizableToolWindow Then
                Dim totalWidth As Integer = 0
                ' The right-edge test uses the sum of all working-area widths. For example,
                ' screens 1920 and 1280 wide give totalWidth 3200, so a drop at X 3199 counts as
                ' the right edge.
                Dim bounds() As Screen = Screen.AllScreens
                Dim counta As Integer = 0
                Dim goodbound As Screen
                Do While counta < bounds.Length
                    goodbound = bounds(counta)
                    totalWidth = totalWidth + goodbound.WorkingArea.Width
                    counta = counta + 1
                Loop
                Dim mousePos As Point = System.Windows.Forms.Cursor.Position
                If mousePos.Y < 1 Then
                    'dropped on the top edge: maximise
                    If Not MaxFormWidth Then TextSize = Me.ParentForm.Size
                    CType(Me.Parent, Form).Location = New Point(CType(Me.Parent, Form).Location.X, 0)
                    CType(Me.Parent, Form).WindowState = FormWindowState.Maximized
                    ShowMaxIcon(True)
                Else
                    mousePos = System.Windows.Forms.Cursor.Position
                    If mousePos.X > totalWidth - 2 Then
                        'dropped on the right edge: half of the last screen
                        If Not MaxFormWidth Then TextSize = Me.ParentForm.Size
                        ' The form takes half the width and the full height of the last screen in
                        ' AllScreens. With the 1920 and 1280 example, the width is 640 and X is
                        ' 3200 − 640 = 2560.
                        CType(Me.Parent, Form).Width = CInt(Screen.AllScreens(Screen.AllScreens.Count - 1).WorkingArea.Width / 2)
                        CType(Me.Parent, Form).Height = Screen.AllScreens(Screen.AllScreens.Count - 1).WorkingArea.Height
                        CType(Me.Parent, Form).Location = New Point(CInt(totalWidth - Screen.AllScreens(Screen.AllScreens.Count - 1).WorkingArea.Width / 2), 0)
                        ' If the form still runs past totalWidth, Left is moved to half the form's
                        ' width.
                        If CType(Me.Parent, Form).Left + CType(Me.Parent, Form).Width > totalWidth Then
                            CType(Me.Parent, Form).Left = CInt(CType(Me.Parent, Form).Width / 2)
                        End If
                        MaxFormWidth = True
                    Else
                        mousePos = System.Windows.Forms.Cursor.Position
                        ' X >= 1 means the drop was not on the left edge. The stored size comes
                        ' back only if the form was snapped and then moved.
                        If mousePos.X >= 1 Then
                            'dropped away from the edges: restore the size held
                            If MaxFormWidth AndAlso mMoved Then
                                ShowMaxIcon(False)
                                Me.ParentForm.Size = TextSize
                                MaxFormWidth = False
                            End If
                        Else
                            'dropped on the left edge: half of the screen
                            If Not MaxFormWidth Then TextSize = Me.ParentForm.Size
                            ' My.Computer.Screen is the primary screen, so a left-edge drop uses
                            ' the primary screen's half and places the form at 0,0.
                            CType(Me.Parent, Form).Width = CInt(My.Computer.Screen.WorkingArea.Width / 2)
                            CType(Me.Parent, Form).Height = My.Computer.Screen.WorkingArea.Height
                            CType(Me.Parent, Form).Location = New Point(0, 0)
                            MaxFormWidth = True
                        End If
                    End If
                End If
            End If
        End If
        Refresh()
        Invalidate()
        mDrag = False
        RefForm.Opacity = 1
    End Sub

    ''' <summary>
    ''' Disabling and then enabling the timer restarts its interval, so a tick comes 50 ms after the
    ''' latest move. _offset records the location before that move is applied.
    ''' </summary>
    Public Sub StartDragCheck(ByVal Temp As Point)
        DragCheckTimer.Enabled = False
        _offset = RefForm.Location
        DragCheckTimer.Enabled = True
    End Sub

    Private Sub lblcaption_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        DragForm(e)
    End Sub

    ''' <summary>
    ''' A call with mDrag false only resets the cursors. A drag only moves the form while mMaximized
    ''' is false.
    ''' </summary>
    Private Sub DragForm(ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.ParentForm.Cursor = Cursors.Default
        Me.Cursor = Cursors.Default
        If mDrag Then
            If Not mMaximized Then
                Dim mousePos As Point = System.Windows.Forms.Cursor.Position
                ' A maximised form is restored once the cursor is more than 20 pixels below the
                ' top of the screen. This keeps a drop at Y < 1 free to maximise it again.
                If mousePos.Y > 20 And CType(Me.Parent, Form).WindowState = FormWindowState.Maximized Then
                    'dragging a maximised form: restore it under the mouse
                    Dim ourform As Form = CType(Me.Parent, Form)
                    mousePos = System.Windows.Forms.Cursor.Position
                    ' The cursor keeps its relative place along the title bar. For example, a
                    ' 1920-wide form at Left 0 with the cursor at 960 gives 0.5, and a restored
                    ' width of 800 puts X at 960 − 400 = 560.
                    Dim widthpercent As Double = (mousePos.X - Me.Parent.Left) / ourform.Width
                    ourform.WindowState = FormWindowState.Normal
                    ourform.Location = New Point(CInt(System.Windows.Forms.Cursor.Position.X - widthpercent * ourform.Width), System.Windows.Forms.Cursor.Position.Y - 20)
                    ' The drag start is set again as the cursor's offset from the drag source's
                    ' top-left, because the form moved under the cursor.
                    Dim grabPoint As Point = mDragSource.PointToClient(System.Windows.Forms.Cursor.Position)
                    mXPos = grabPoint.X
                    mYPos = grabPoint.Y
                    ShowMaxIcon(False)
                Else
                    Dim newPosition As Point
                    ' mDragSource moves with the form, so e.X − mXPos is how far the cursor has
                    ' moved since the grab. Adding it to the form's location keeps the grab point
                    ' under the cursor.
                    newPosition.X = RefForm.Location.X + (e.X - mXPos)
                    newPosition.Y = RefForm.Location.Y + (e.Y - mYPos)
                    ' Rearming the timer lets DragCheck keep feeding positions when no MouseMove
                    ' reaches the caption.
                    StartDragCheck(newPosition)
                    If newPosition <> RefForm.Location Then mMoved = True
                    RefForm.Location = newPosition
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs DoSetup first, so the border style is recorded and the handlers are wired before the
    ''' maximise icon is chosen.
    ''' </summary>
    Private Sub ucTopPanel2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DoSetup()
        lblcaption.Dock = DockStyle.Fill
        lblcaption.Refresh()
        If TypeOf Me.Parent Is Form Then
            If Me.ParentForm.WindowState <> FormWindowState.Maximized Then
                ' Size + Size adds width and height separately. The form counts as filling the
                ' screen when the form plus this bar equal the primary working area.
                If Me.ParentForm.Size + Me.Size = Screen.PrimaryScreen.WorkingArea.Size Then
                    picMaximise.Image = pbholdmax1.Image
                Else
                    picMaximise.BackColor = picClose.BackColor
                    picMaximise.Image = pbholdmax2.Image
                End If
            Else
                picMaximise.Image = pbholdmax1.Image
            End If
        End If
        Application.DoEvents()
        Invalidate()
    End Sub

    Public Sub TitleChanged(ByVal Sender As Object, ByVal e As EventArgs)
        ' Sender is typed Object, so .Text is bound at run time and needs a sender with a Text
        ' property.
        lblcaption.Text = CStr(Sender.Text)
    End Sub

#Region "Additional Sizes beside caption "
    ''' <summary>
    ''' The height is the caption font height plus _pnltop's vertical padding. When pnlctl is
    ''' visible, its height and padding are added. For example, font 15 and padding 4+4 give 23, and
    ''' a visible 24-high pnlctl with padding 2+2 brings the total to 51.
    ''' </summary>
    Public Function TotalSizes() As Integer
        Dim RetInt As Integer = 0
        Dim MeasureLabel As New Label With {.AutoSize = True, .Font = lblcaption.Font, .Text = lblcaption.Text}

        RetInt = MeasureLabel.Font.Height + Me._pnltop.Padding.Top + Me._pnltop.Padding.Bottom
        If pnlctl.Visible Then
            RetInt = RetInt + (pnlctl.Height + pnlctl.Padding.Top + pnlctl.Padding.Bottom)
        End If
        Return RetInt
    End Function

    Public Sub ParentCaptionChanged(ByVal Sender As Object, ByVal e As Object)
        lblcaption.Text = CStr(Sender.Text)
        Me.Height = TotalSizes()
        ' SendToBack puts the bar last in the z-order, which WinForms docks first, so it stays
        ' above other top-docked controls.
        Me.SendToBack()
        RefForm.Invalidate()
    End Sub
#End Region
#End Region

#Region " Theme Setups "
    Public Sub DoSetup()
        Me.SendToBack()
        Me.Dock = DockStyle.Top
        RefForm = Me.ParentForm
        ' Read before the border is set to None below. Reading it afterwards would always give
        ' None and turn off edge snapping.
        FormBorder = Me.ParentForm.FormBorderStyle

        AddHandler Me.ParentForm.TextChanged, AddressOf ParentCaptionChanged

        AddHandler pnlctl.MouseDown, AddressOf lblcaption_MouseDown
        AddHandler pnlctl.MouseUp, AddressOf lblcaption_MouseUp
        AddHandler pnlctl.MouseMove, AddressOf lblcaption_MouseMove
        AddHandler lblcaption.MouseDown, AddressOf lblcaption_MouseDown
        AddHandler lblcaption.MouseUp, AddressOf lblcaption_MouseUp
        AddHandler lblcaption.MouseMove, AddressOf lblcaption_MouseMove
        ' Maximise takes no arguments. VB's relaxed delegates let it handle DoubleClick directly.
        AddHandler lblcaption.DoubleClick, AddressOf Maximise
        AddHandler pnlctl.DoubleClick, AddressOf Maximise

        Me.ParentForm.FormBorderStyle = FormBorderStyle.None
        Me.picMaximise.Visible = Me.ParentForm.MaximizeBox
        Me.picMinimize.Visible = Me.ParentForm.MinimizeBox
        Me.picClose.Visible = Me.ParentForm.ControlBox
        If Not Me.ParentForm.ControlBox Then
            Me.pnlctl.Visible = False
        End If

        If Me.ParentForm IsNot Nothing Then
            ' A Fixed3D form keeps only the close icon.
            If FormBorder = FormBorderStyle.Fixed3D Then
                Me.picMaximise.Visible = False
                Me.picMinimize.Visible = False
            End If
            ShowMaxIcon(False)
            Me.Height = TotalSizes()
            ' The timer starts off. StartDragCheck enables it once a drag moves the form.
            DragCheckTimer.Interval = 50
            DragCheckTimer.Enabled = False
            AddHandler DragCheckTimer.Tick, AddressOf DragCheck
            Me.SendToBack()
        End If
    End Sub
#End Region

#Region " Timer to monitor the form drag "
    ''' <summary>
    ''' Passing true shows the maximised image even while WindowState is still Normal, because
    ''' StopDrag calls this before the state change shows. Both branches apply the same background.
    ''' </summary>
    Public Sub ShowMaxIcon(Optional ByVal maximized As Boolean = False)
        Dim refPictureBox As PictureBox = picMaximise
        If Me.ParentForm IsNot Nothing Then
            If Me.ParentForm.WindowState = FormWindowState.Maximized OrElse maximized Then
                refPictureBox.Image = pbholdmax1.Image
                refPictureBox.BackColor = Color.Transparent
                If mThemeIcons Then refPictureBox.BackColor = _pnltop.BackColor
            Else
                refPictureBox.Image = pbholdmax2.Image
                refPictureBox.BackColor = Color.Transparent
                If mThemeIcons Then refPictureBox.BackColor = _pnltop.BackColor
            End If
        End If
        refPictureBox = Nothing
    End Sub

    ''' <summary>
    ''' The timer is switched off at once and switched back on only while the left button is held.
    ''' Releasing the button therefore ends the polling.
    ''' </summary>
    Public Sub DragCheck(ByVal sender As Object, ByVal e As EventArgs)
        DragCheckTimer.Enabled = False
        If (Control.MouseButtons And Windows.Forms.MouseButtons.Left) <> Windows.Forms.MouseButtons.None Then
            ' The coordinates are relative to the control the drag started on, matching the
            ' drag start.
            Dim dragAt As Point = mDragSource.PointToClient(MousePosition)
            Dim dragArgs As New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, dragAt.X, dragAt.Y, 0)
            If TypeOf Me.Parent Is Global.System.Windows.Forms.Form Then
                ' A maximised form is not moved by the timer. It keeps polling and leaves the
                ' restore step to MouseMove.
                If CType(Me.Parent, Global.System.Windows.Forms.Form).WindowState = FormWindowState.Maximized Then
                    DragCheckTimer.Enabled = True
                    Exit Sub
                End If
            End If
            DragForm(dragArgs)
            DragCheckTimer.Enabled = True
        End If
    End Sub
#End Region

#Region "Control Box Icons"
    Private Sub pnlctl_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlctl.VisibleChanged
        Me.Height = TotalSizes()
    End Sub

    Private Sub lblcaption_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblcaption.FontChanged
        Me.Height = TotalSizes()
        ' The pair ends with the bar last in the z-order, so it docks above other top-docked
        ' controls with its new height.
        Me.BringToFront()
        Me.SendToBack()
    End Sub

    Private Sub lblcaption_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblcaption.TextChanged
        Me.Height = TotalSizes()
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' BackColorHold is _pnltop's colour, recorded when that colour changes. picMaximise is not in
    ''' this list, so its background is left to ShowMaxIcon.
    ''' </summary>
    Private Sub pics_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMinimize.MouseEnter, picClose.MouseEnter, picTheme.MouseEnter
        CType(sender, PictureBox).BackColor = BackColorHold
    End Sub

    Private Sub pics_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMinimize.MouseLeave, picClose.MouseLeave, picTheme.MouseLeave
        CType(sender, PictureBox).BackColor = Color.Transparent
    End Sub

    Private Sub picClose_Click(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picClose.Click
        If Not TypeOf Me.Parent Is Global.System.Windows.Forms.Form Then Exit Sub
        CType(Me.Parent, Global.System.Windows.Forms.Form).Close()
    End Sub

    Private Sub picMaximise_Click(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picMaximise.Click
        Maximise()
    End Sub

    Private Sub picMinimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMinimize.Click
        If Not TypeOf Me.Parent Is Global.System.Windows.Forms.Form Then Exit Sub
        CType(Me.Parent, Global.System.Windows.Forms.Form).WindowState = System.Windows.Forms.FormWindowState.Minimized
    End Sub

    Private Sub lblcaption_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If FormBorder = System.Windows.Forms.FormBorderStyle.Sizable Then
            Maximise()
        Else
            If FormBorder = System.Windows.Forms.FormBorderStyle.None Then
                Maximise()
            Else
                If FormBorder = System.Windows.Forms.FormBorderStyle.SizableToolWindow Then Maximise()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only for the recorded styles Sizable, None and SizableToolWindow. It toggles between
    ''' Normal and Maximized and swaps the icon image to match.
    ''' </summary>
    Private Sub Maximise()
        If Not TypeOf Me.Parent Is Global.System.Windows.Forms.Form Then Exit Sub
        Select Case FormBorder
            Case System.Windows.Forms.FormBorderStyle.Sizable, System.Windows.Forms.FormBorderStyle.None, System.Windows.Forms.FormBorderStyle.SizableToolWindow
                If CType(Me.Parent, Global.System.Windows.Forms.Form).WindowState = Windows.Forms.FormWindowState.Maximized Then
                    CType(Me.Parent, Global.System.Windows.Forms.Form).WindowState = Windows.Forms.FormWindowState.Normal
                    picMaximise.Image = pbholdmax2.Image
                Else
                    ' mMaximized is true only while WindowState changes, so any DragForm call
                    ' during that change leaves the form alone.
                    mMaximized = True
                    CType(Me.Parent, Global.System.Windows.Forms.Form).WindowState = Windows.Forms.FormWindowState.Maximized
                    mMaximized = False
                    picMaximise.Image = pbholdmax1.Image
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Previews the skin on the host form when there is one, otherwise on this control.
    ''' </summary>
    Private Sub picTheme_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTheme.Click
        If Me.ParentForm IsNot Nothing Then
            Helpers2.SkinModule.ShowSkinPreview(Me.ParentForm)
            Exit Sub
        End If
        Helpers2.SkinModule.ShowSkinPreview(Me)
    End Sub

    Private Sub picMaximise_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMaximise.MouseHover
        If Me.ParentForm.WindowState <> FormWindowState.Maximized Then
            ToolTip1.SetToolTip(picMaximise, "")
        Else
            ToolTip1.SetToolTip(picMaximise, "")
        End If
    End Sub

    Private Sub picMaximise_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMaximise.BackColorChanged
    End Sub

    Private Sub pnlctl_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlctl.SizeChanged
    End Sub

    Private Sub lblcaption_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblcaption.SizeChanged
    End Sub

    Private Sub _pnltop_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pnltop.BackColorChanged
        ' The stored colour becomes the hover highlight that pics_MouseEnter uses.
        BackColorHold = _pnltop.BackColor
        For Each ctrl As Object In _pnltop.Controls
            Application.DoEvents()
        Next
    End Sub

    Private Sub _pnltop_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pnltop.SizeChanged
        If Not mThemeIcons Then Exit Sub
        ' With ThemeIcons, each PictureBox directly inside _pnltop has its width set to its
        ' height, so the icons stay square as the bar resizes.
        For Each ctrl As Object In _pnltop.Controls
            Application.DoEvents()
            If TypeOf ctrl Is PictureBox Then
                CType(ctrl, PictureBox).Width = CType(ctrl, PictureBox).Height
            End If
        Next
    End Sub

    Public Sub picsmouseenter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMinimize.MouseEnter, picClose.MouseEnter, picClose.MouseEnter, picTheme.MouseEnter, picMaximise.MouseEnter
        ' The cursor is set on this control, not on the picture box. Child controls that have no
        ' cursor of their own show it as well.
        Me.Cursor = AppSettings.ControlHelpers.GetHandCursor()
    End Sub

    Public Sub picsmouseleave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMinimize.MouseLeave, picClose.MouseLeave, picClose.MouseLeave, picTheme.MouseLeave, picMaximise.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub
#End Region
End Class
End Namespace
