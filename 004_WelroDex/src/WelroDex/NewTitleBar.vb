' Turns a borderless form into a window with a custom title bar: the bar draws its own title, icon
' and minimise, maximise and close buttons, moves the form when dragged, and snaps it on release
' to the top edge (maximise) or to the left or right half of the screen. The Load handler takes
' over the parent form by removing its border, padding it, raising its minimum size and attaching
' a nested WindowDragger to its mouse events, which tracks the pointer near the form's edges for
' resizing. AllowMovement, MoveForm and RevokeMovement share the press, drag and release state,
' and they must run in that order for one drag. lastSize and _TitleIsMoving keep the size the form
' had before a half-screen snap, so a later drag can restore it.
Imports System.ComponentModel

Namespace WelroDex
Public Class NewTitleBar

    Public Enum ICON_STYLE
        FarLeft
        BesideText

    End Enum
    Public Enum TEXT_STYLE
        LeftCorner
        Center

    End Enum
    Public Enum ICON_VISIBLE
        No
        Yes

    End Enum

    ''' <summary>
    ''' The designer's constructor: takes the rebrand colours when rebranding is on.
    ''' </summary>
    Public Sub New()
        Me.New(False)
    End Sub

    ''' <summary>
    ''' UserPaint, AllPaintingInWmPaint and OptimizedDoubleBuffer together make the control paint in
    ''' one buffered pass. SupportsTransparentBackColor lets the buttons fall back to
    ''' Color.Transparent when the pointer leaves them.
    ''' </summary>
    Public Sub New(IgnoreRebrand As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)

        ' Passing True keeps the designer colours even when the global rebrand flag is on.
        If (ENABLE_REBRAND AndAlso Not IgnoreRebrand) Then
            UpdateBrandTheme()
        End If
    End Sub
    Public Sub UpdateBrandTheme()

        ' issue if btn hover etc. changes area to same colour as background
        Me.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        Me.nlbTitle.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        Me.nlbTitle.ForeColor = NewLook.Colours.modNewLookColours.REBRAND_FG

    End Sub

    Private _IsMoving As Boolean
    Private _IsResizing As Boolean
    ''' <summary>
    ''' True while the form sits snapped to a screen half; lastSize then holds the size to restore
    ''' on the next real drag.
    ''' </summary>
    Private _TitleIsMoving As Boolean = False
    Private _IconStyle As ICON_STYLE = ICON_STYLE.FarLeft
    ''' <summary>
    ''' Stored as ICON_STYLE but exposed as TEXT_STYLE and converted by number: LeftCorner and
    ''' FarLeft are 0, Center and BesideText are 1.
    ''' </summary>
    Private _TextStyle As ICON_STYLE = ICON_STYLE.FarLeft
    Private _IconVisible As ICON_VISIBLE = ICON_VISIBLE.Yes
    Private _ButtonHoverBG As Color = Color.FromArgb(63, 63, 65)
    Private _CboxImgColor As Color = Color.White
    ''' <summary>
    ''' Screen distance from the cursor to the parent's left edge at the moment of the press, so the
    ''' grab point stays under the cursor while dragging. With the parent at (100, 50) and the
    ''' cursor at (300, 60), this is 200 and _moveVar2 is 10.
    ''' </summary>
    Private _moveVar As Integer
    Private _moveVar2 As Integer
    ''' <summary>
    ''' Only overwritten when no snap is already active, so snapping twice in a row still restores
    ''' the size from before the first snap.
    ''' </summary>
    Private lastSize As Size
    Private _HighlightColor As Color = Color.FromArgb(1, 122, 204)
    Private _HighlightOnClick As Boolean = True
    Private f_List As New List(Of String)
    Private _FormBorderSize As Integer = 3
    Private _RoundedCorners As Boolean = False
    ''' <summary>
    ''' Used at Load as the parent form's padding on all four sides, 3 pixels unless changed before
    ''' then.
    ''' </summary>
    Private _LastBorderSize As Integer = _FormBorderSize
    ''' <summary>
    ''' Pointer position inside the bar at the press; mouse events at this same point count as no
    ''' movement.
    ''' </summary>
    Private _offset As Point
    Private _Resizable As Boolean = True
    Private _TitleVisible As Boolean = True

    ''' <summary>
    ''' Places the title label for the current TextStyle and icon settings. Centring uses the label
    ''' and icon widths together. For a 400x30 bar, a 100x15 label and a 37-wide icon, X = 200 -
    ''' 137/2 = 131.5 and Y = 15 - 7.5 = 7.5, rounded to whole pixels (132, 8). Properties that
    ''' change the label or icon call this again.
    ''' </summary>
    Public Sub repositionItems()

        ' Compares against BesideText because the stored value shares its number with
        ' TEXT_STYLE.Center.
        If Me._TextStyle = ICON_STYLE.BesideText Then
            nlbTitle.Location = New Point((Me.Width / 2 - ((nlbTitle.Width + picIcon.Width) / 2)), Me.Height / 2 - nlbTitle.Height / 2)
        ElseIf Me._IconVisible <> ICON_VISIBLE.No Then
            ' Measured in the bar's own coordinates, so the bar's position in its parent does not
            ' matter. With a 37-wide icon it starts at 41.
            nlbTitle.Location = New Point(picIcon.Width + 4, Me.Height / 2 - nlbTitle.Height / 2)
        Else
            ' With no icon, the title keeps a fixed 10-pixel inset from the bar's left edge.
            nlbTitle.Location = New Point(10, Me.Height / 2 - nlbTitle.Height / 2)
        End If

        ' In both icon styles the icon ends up shown exactly when IconVisible is not No.
        If Me._IconStyle = ICON_STYLE.BesideText Then
            If Me._IconVisible = ICON_VISIBLE.No Then
                picIcon.Visible = False
            Else
                picIcon.Visible = True
            End If
        ElseIf Me._IconStyle = ICON_STYLE.FarLeft Then
            If Me._IconVisible <> ICON_VISIBLE.No Then
                picIcon.Visible = True
            Else
                picIcon.Visible = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Paint handler attached to the parent form for the length of a drag, drawing a 1-pixel
    ''' outline around the whole form. It draws nothing when HighlightOnClick is off. Rebranding
    ''' replaces HighlightColor with the rebrand magenta, and rounded corners swap the square
    ''' outline for a rounded one with radius 16.
    ''' </summary>
    Private Sub BorderDrawer(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim highlightSide As Color

        If Not Me._HighlightOnClick Then Exit Sub

        highlightSide = Me.HighlightColor

        If modRebrand.ENABLE_REBRAND Then
            ' Draw "highlight" border
            highlightSide = NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
        End If

        If Me._RoundedCorners Then
            DrawRoundedRectangle(sender, e.Graphics, highlightSide, 16)
        Else
            ' The rectangle uses the form's outer size, so the outline traces the form's outer
            ' edge.
            ControlPaint.DrawBorder(e.Graphics, New Rectangle(0, 0, Me.ParentForm.Width, Me.ParentForm.Height), highlightSide, 1, ButtonBorderStyle.Solid,
                        highlightSide, 1, ButtonBorderStyle.Solid,
                        highlightSide, 1, ButtonBorderStyle.Solid,
                        highlightSide, 1, ButtonBorderStyle.Solid)
        End If
    End Sub

    ''' <summary>
    ''' Each of these layout setters re-runs repositionItems so the label follows the new setting at
    ''' once.
    ''' </summary>
    Public Property IconStyle As ICON_STYLE
        Get
            Return Me._IconStyle
        End Get
        Set(value As ICON_STYLE)
            Me._IconStyle = value
            repositionItems()
        End Set
    End Property
    Public Property TextStyle As TEXT_STYLE
        Get
            Return CType(Me._TextStyle, TEXT_STYLE)
        End Get
        Set(value As TEXT_STYLE)
            Me._TextStyle = CType(value, ICON_STYLE)
            repositionItems()
        End Set
    End Property
    Public Property IconVisible As ICON_VISIBLE
        Get
            Return Me._IconVisible
        End Get
        Set(value As ICON_VISIBLE)
            Me._IconVisible = value
            repositionItems()
        End Set
    End Property
    ''' <summary>
    ''' Setting Nothing shows the placeholder image from the resources instead of leaving the icon
    ''' empty.
    ''' </summary>
    Public Property Icon As Image
        Get
            Return picIcon.Image
        End Get
        Set(value As Image)

            If value Is Nothing Then
                picIcon.Image = AppResources.ImageResources.noimage
            Else
                picIcon.Image = value
            End If

        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the text associated with this control.
    ''' </summary>
    ''' <returns>The text associated with this control.</returns>
    <Browsable(True), _
    EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    Bindable(True)>
    Public Overrides Property Text As String
        Get
            Return nlbTitle.Text
        End Get
        Set(value As String)
            nlbTitle.Text = value
            repositionItems()
        End Set
    End Property



    ''' <summary>
    ''' Read only when the drag outline is painted; it has no effect while rebranding is enabled.
    ''' </summary>
    Public Property HighlightColor As Color
        Get
            Return Me._HighlightColor
        End Get
        Set(value As Color)
            Me._HighlightColor = value
        End Set
    End Property
    Public Property HighlightOnClick As Boolean
        Get
            Return Me._HighlightOnClick
        End Get
        Set(value As Boolean)
            Me._HighlightOnClick = value
        End Set
    End Property
    ''' <summary>
    ''' The Load handler reads this to size the WindowDragger's edge zones, so changing it after
    ''' Load leaves those zones as they were. Snapping and maximise-on-drag still read the current
    ''' value.
    ''' </summary>
    Public Property Resizable As Boolean
        Get
            Return Me._Resizable
        End Get
        Set(value As Boolean)
            Me._Resizable = value
        End Set
    End Property
    ''' <summary>
    ''' The label's Visible flag is applied from this value in the Load handler; the setter itself
    ''' only repaints.
    ''' </summary>
    Public Property TitleVisible As Boolean
        Get
            Return Me._TitleVisible
        End Get
        Set(value As Boolean)
            Me._TitleVisible = value
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Top and bottom colours of a shaded bar. Unset, the bar is filled with BackColor alone.
    ''' </summary>
    Public Property BackColor_Gradient1 As Color = Color.Empty
    Public Property BackColor_Gradient2 As Color = Color.Empty

    ''' <summary>
    ''' Falls back to the plain BackColor fill when either gradient colour is unset or the bar has
    ''' zero width or height, where no gradient brush can be built. Otherwise it fills the whole
    ''' client area top to bottom.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        If BackColor_Gradient1.IsEmpty OrElse BackColor_Gradient2.IsEmpty OrElse Me.Width <= 0 OrElse Me.Height <= 0 Then
            MyBase.OnPaintBackground(e)
            Return
        End If
        Using brush As New Drawing2D.LinearGradientBrush(Me.ClientRectangle, BackColor_Gradient1, BackColor_Gradient2, Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        End Using
    End Sub

    ''' <summary>
    ''' The Load handler reads this to decide whether to clip the form to rounded corners;
    ''' afterwards only the drag outline follows changes.
    ''' </summary>
    Public Property RoundedCorners As Boolean
        Get
            Return Me._RoundedCorners
        End Get
        Set(value As Boolean)
            Me._RoundedCorners = value
        End Set
    End Property

    ''' <summary>
    ''' The button images are drawn from black resources, with that colour replaced by this one in
    ''' each paint handler.
    ''' </summary>
    Public Property ControlBoxImageColor As Color
        Get
            Return Me._CboxImgColor
        End Get
        Set(value As Color)
            Me._CboxImgColor = value
        End Set
    End Property
    Public Overrides Property Font As Font
        Get
            Return nlbTitle.Font
        End Get
        Set(value As Font)
            ' Only sizes strictly between 9 and 16 are accepted, so 12 passes while 9 or 16 throw.
            ' Both the control and the label take the font.
            If value.Size > 9 And value.Size < 16 Then
                MyBase.Font = value
                nlbTitle.Font = value
                repositionItems()
            Else
                Throw New ArgumentOutOfRangeException
            End If

        End Set
    End Property

    Public Property ButtonHoverBackground As Color
        Get
            Return Me._ButtonHoverBG
        End Get
        Set(value As Color)
            Me._ButtonHoverBG = value
        End Set
    End Property

    ''' <summary>
    ''' Shared by the close and minimise buttons, so both are refreshed whichever one the pointer
    ''' entered.
    ''' </summary>
    Private Sub newCMinimizeHover(sender As Object, e As EventArgs) Handles picClose.MouseEnter, picMinimize.MouseEnter
        DirectCast(sender, PictureBox).BackColor = ButtonHoverBackground
        picClose.Refresh()
        picMinimize.Refresh()
    End Sub

    Private Sub newCMaximizeHover(sender As Object, e As EventArgs) Handles picMaximize.MouseEnter

        ' Refreshes the tooltip first so it names the action that matches the current window
        ' state.
        UpdateMaximizeToolTip()

        DirectCast(sender, PictureBox).BackColor = ButtonHoverBackground

        picMaximize.Refresh()
    End Sub

    Private Sub newCMaximizeLeave(sender As Object, e As EventArgs) Handles picMaximize.MouseLeave
        Dim ctlControl As PictureBox = DirectCast(sender, PictureBox)
        ctlControl.BackColor = Color.Transparent
        picMaximize.Refresh()
    End Sub

    Private Sub ButtonHoverExit(sender As Object, e As EventArgs) Handles picClose.MouseLeave, picMinimize.MouseLeave
        DirectCast(sender, PictureBox).BackColor = Color.Transparent
        picClose.Refresh()
        picMinimize.Refresh()
    End Sub

    ''' <summary>
    ''' Only closes when the bar sits directly on a Form; a bar nested in another container does
    ''' nothing.
    ''' </summary>
    Private Sub newCCtrlBoxMouseDown(sender As Object, e As MouseEventArgs) Handles picClose.Click
        If TypeOf Me.Parent Is Form Then
            DirectCast(Me.Parent, Form).Close()
        End If
    End Sub

    ''' <summary>
    ''' Takes over the parent form once the bar loads, and returns at once if the parent is not a
    ''' Form. The dragger is hooked to the form's own mouse events. Control box visibility is copied
    ''' from the form's flags before the border is removed. The minimum size is raised to at least
    ''' 200 wide and the bar's height plus 50 high, so with a 33-high bar and no minimum the form
    ''' gets 200x83.
    ''' </summary>
    Private Sub MyParentLoad(Sender As Object, e As EventArgs) Handles Me.Load

        If Not TypeOf Me.Parent Is Form Then Return

        Dim dragger As New WindowDragger(Me._Resizable)
        Dim parentCtl As Control = Me.Parent
        dragger.AttachMouseHandlers(parentCtl)
        Me.Parent = parentCtl

        SetControlBoxVisibility(Me.ParentForm.MaximizeBox,
                                Me.ParentForm.MinimizeBox,
                                    Me.ParentForm.ControlBox, False)

        Dim minHeight As Integer = Me.ParentForm.MinimumSize.Height
        Dim minWidth As Integer = Me.ParentForm.MinimumSize.Width
        Dim newHeight As Integer = minHeight
        Dim newWidth As Integer = minWidth

        If minHeight < Me.Height + 50 Then
            newHeight = Me.Height + 50
        End If

        If minWidth < 200 Then
            newWidth = 200
        End If

        If newHeight <> minHeight OrElse newWidth <> minWidth Then
            Me.ParentForm.MinimumSize = New Size(newWidth, newHeight)
        End If

        ' The padding leaves a band of the form's own surface around docked content, and there the
        ' form itself, and so the dragger, receives mouse events.
        Me.ParentForm.Padding = New Padding(Me._LastBorderSize, Me._LastBorderSize, Me._LastBorderSize, Me._LastBorderSize)

        SetControlBoxPositions()

        Me.ParentForm.FormBorderStyle = FormBorderStyle.None

        ' The resize handler is also called once here, so the rounded region applies before the
        ' first resize ever happens.
        If Me._RoundedCorners Then
            AddHandler Me.ParentForm.Paint, AddressOf ButtonHoverPress
            AddHandler Me.ParentForm.Resize, AddressOf FormIsNowResized
            FormIsNowResized(Me.ParentForm, New EventArgs())
        End If

        ' Caps MaximumSize to the working area of the form's current screen, so maximising stays
        ' within it.
        FancySnapResize(False)
        repositionItems()

        ' The form's caption is taken only when the bar has no text of its own.
        If Me.Text = "" Then
            Me.Text = Me.ParentForm.Text
        End If

        nlbTitle.Visible = Me._TitleVisible

    End Sub

    ''' <summary>
    ''' Right-aligns the three buttons against the parent's width. For an 800-wide parent and
    ''' 33-wide buttons, close sits at 757, maximise at 719 and minimise at 681, leaving 5-pixel
    ''' gaps. The button paint handlers call this on every repaint, so the buttons follow width
    ''' changes.
    ''' </summary>
    Public Sub SetControlBoxPositions()

        picClose.Left = Me.Parent.Width - picClose.Width - 10
        picMaximize.Left = Me.Parent.Width - picClose.Width - picMaximize.Width - 15
        picMinimize.Left = Me.Parent.Width - picMinimize.Width - picClose.Width - picMaximize.Width - 20

    End Sub

    ''' <summary>
    ''' Maximise and minimise show only when both their own flag and ControlBoxVisible are set;
    ''' close depends on ControlBoxVisible alone. Maximise's Enabled follows its flag, and the
    ''' double-click maximise checks both Enabled and Visible, so hiding the button also turns off
    ''' double-click maximising.
    ''' </summary>
    Public Sub SetControlBoxVisibility(ByVal MaximiseBoxVisible As Boolean,
                                       ByVal MinimiseBoxVisible As Boolean,
                                       ByVal ControlBoxVisible As Boolean,
                                       ByVal Refresh As Boolean)

        picMaximize.Enabled = MaximiseBoxVisible
        picMaximize.Visible = If(Not MaximiseBoxVisible, False, ControlBoxVisible)
        picMinimize.Visible = If(Not MinimiseBoxVisible, False, ControlBoxVisible)
        picClose.Visible = ControlBoxVisible

        If Refresh Then Me.Refresh()

    End Sub

    ''' <summary>
    ''' Starts a drag on mouse down over the bar or icon. A cursor X equal to the bar's Left selects
    ''' resizing, and only when Resizable. Any other X selects moving, which a maximised form allows
    ''' only when Resizable.
    ''' </summary>
    Private Sub AllowMovement(sender As Object, e As MouseEventArgs) Handles Me.MouseDown, picIcon.MouseDown

        _offset = e.Location

        Dim cursorPos As Point = Cursor.Position

        If cursorPos.X <> Me.Left Then
            If Me.ParentForm.WindowState <> FormWindowState.Maximized OrElse Me._Resizable Then
                _IsMoving = True
            Else
                Exit Sub
            End If
        Else
            If Me._Resizable Then
                _IsResizing = True
            Else
                Exit Sub
            End If
        End If

        ' Removing before adding keeps exactly one outline handler on the form, even when presses
        ' repeat.
        RemoveHandler Me.ParentForm.Paint, AddressOf BorderDrawer
        AddHandler Me.ParentForm.Paint, AddressOf BorderDrawer
        Me.ParentForm.Refresh()

        ' The grab offsets are taken from the parent's position, and MoveForm needs them for each
        ' step of the drag.
        _moveVar = Cursor.Position.X - Me.Parent.Left
        _moveVar2 = Cursor.Position.Y - Me.Parent.Top

    End Sub

    ''' <summary>
    ''' Ends a drag and applies edge snapping. The sum of all screens' working-area widths serves as
    ''' the right edge of the desktop: with two 1920-wide screens it is 3840, so a release at X
    ''' above 3838 snaps right. A release at Y below 1 moves the form to the top and maximises it
    ''' when Resizable. A release at X below 1 snaps to the left half. Any other release of a
    ''' snapped form restores lastSize, but only if the pointer moved since the press.
    ''' </summary>
    Private Sub RevokeMovement(sender As Object, e As MouseEventArgs) Handles Me.MouseUp, picIcon.MouseUp

        If Not _IsMoving Then Exit Sub
        If Not (TypeOf Me.Parent Is Form) Then Exit Sub

        If Not (Me.ParentForm.FormBorderStyle = FormBorderStyle.Sizable OrElse
                Me.ParentForm.FormBorderStyle = FormBorderStyle.SizableToolWindow OrElse
                Me.ParentForm.FormBorderStyle = FormBorderStyle.None) Then
            Exit Sub
        End If

        Dim screensWidth As Integer = 0

        For Each scrn As Screen In Screen.AllScreens
            screensWidth += scrn.WorkingArea.Width
        Next

        Dim cursorPos As Point = Cursor.Position

        If cursorPos.Y < 1 Then

            If Not _TitleIsMoving Then
                lastSize = Me.ParentForm.Size
            End If

            DirectCast(Me.Parent, Form).Location = New Point(DirectCast(Me.Parent, Form).Location.X, 0)

            If Me._Resizable Then
                DirectCast(Me.Parent, Form).WindowState = FormWindowState.Maximized
            End If

        Else
            cursorPos = Cursor.Position

            If cursorPos.X > screensWidth - 2 Then

                If Not _TitleIsMoving Then
                    lastSize = Me.ParentForm.Size
                End If

                If Not Me._Resizable Then
                    DirectCast(Me.Parent, Form).Location = New Point(screensWidth - Me.ParentForm.Width, Me.ParentForm.Top)
                Else
                    Dim frm As Form = DirectCast(Me.Parent, Form)
                    frm.Width = CInt(Screen.FromControl(Me.ParentForm).WorkingArea.Width / 2)
                    frm.Height = Screen.FromControl(Me.ParentForm).WorkingArea.Height
                    ' With a 3840 total and a 1920-wide screen, the form becomes 960 wide at X =
                    ' 3840 - 960 = 2880.
                    frm.Location = New Point(CInt(screensWidth - Screen.FromControl(Me.ParentForm).WorkingArea.Width / 2), 0)

                    ' If the half still overhangs the summed width, the form is moved back to half
                    ' its own width from the left.
                    If frm.Left + frm.Width > screensWidth Then
                        frm.Left = CInt(frm.Width / 2)
                    End If

                    _TitleIsMoving = True
                End If

            Else
                cursorPos = Cursor.Position

                If cursorPos.X < 1 Then

                    If Not _TitleIsMoving Then
                        lastSize = Me.ParentForm.Size
                    End If

                    If Me._Resizable Then
                        Dim frm As Form = DirectCast(Me.Parent, Form)
                        frm.Width = CInt(Screen.FromControl(Me.ParentForm).WorkingArea.Width / 2)
                        frm.Height = Screen.FromControl(Me.ParentForm).WorkingArea.Height
                        frm.Location = New Point(0, 0)
                        _TitleIsMoving = True
                    Else
                        DirectCast(Me.Parent, Form).Location = New Point(0, Me.ParentForm.Top)
                    End If

                ElseIf _TitleIsMoving Then

                    If e.Location <> Me._offset Then
                        Me.ParentForm.Size = lastSize
                        _TitleIsMoving = False
                    End If

                End If
            End If
        End If

        ' Detaches the drag outline and repaints, so the highlight shows only while the bar is
        ' held.
        RemoveHandler Me.Paint, AddressOf BorderDrawer
        RemoveHandler Me.ParentForm.Paint, AddressOf BorderDrawer
        Me.ParentForm.Refresh()

        _IsMoving = False
        _IsResizing = False

        f_List.Clear()

    End Sub

    ''' <summary>
    ''' Follows the pointer while a drag is active and ignores events at the press point. When a
    ''' maximised form is dragged more than 20 pixels below the top, the form is restored so the
    ''' same fraction of its width stays under the cursor. For example, a 1920-wide form grabbed at
    ''' X 960 gives 0.5; after restoring to 800 wide, Left becomes 960 - 400 = 560.
    ''' </summary>
    Private Sub MoveForm(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove, picIcon.MouseMove

        If _IsMoving Then

            If e.Location <> Me._offset Then

                If Not (TypeOf Me.Parent Is System.Windows.Forms.Form) Then Exit Sub

                Dim cursorPos As Point = Cursor.Position

                If cursorPos.Y > 20 AndAlso DirectCast(Me.Parent, Form).WindowState = FormWindowState.Maximized Then

                    Dim frm As Form = DirectCast(Me.Parent, Form)

                    cursorPos = Cursor.Position
                    ' The fraction is taken before the restore, while the form still has its
                    ' maximised width.
                    Dim point As Double = (cursorPos.X - Me.Parent.Left) / frm.Width

                    frm.WindowState = FormWindowState.Normal
                    frm.Location = New System.Drawing.Point(CInt(Cursor.Position.X - point * frm.Width), Cursor.Position.Y - 20)

                    ' The grab offsets are recomputed from the new position, so the next move
                    ' continues from it without a jump.
                    _moveVar = Cursor.Position.X - Me.Parent.Left
                    _moveVar2 = Cursor.Position.Y - Me.Parent.Top

                    repositionItems()
                    Exit Sub
                End If

                Me.Parent.Top = Cursor.Position.Y - _moveVar2
                Me.Parent.Left = Cursor.Position.X - _moveVar

                ' Lets MaximumSize grow to the working area of whatever screen the form is now on,
                ' keeping any larger limit already set.
                FancySnapResize(True)

            End If

            Exit Sub
        End If

        If _IsResizing Then
            If TypeOf Me.Parent Is Form Then
                ' A resize drag changes only the height: the cursor's screen Y minus the bar's Y
                ' inside the form.
                Me.ParentForm.Size = New Size(Me.ParentForm.Width, Cursor.Position.Y - Me.Location.Y)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Toggles between maximised and normal from a double-click or the maximise button, but only
    ''' while that button is enabled and visible.
    ''' </summary>
    Private Sub newMaximizeForm(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick, picIcon.DoubleClick, picMaximize.MouseClick, nlbTitle.DoubleClick

        If TypeOf Me.Parent Is Form Then
            If picMaximize.Enabled AndAlso picMaximize.Visible Then

                If DirectCast(Me.Parent, Form).WindowState = FormWindowState.Maximized Then
                    DirectCast(Me.Parent, Form).WindowState = FormWindowState.Normal
                Else
                    ' Drags may have raised MaximumSize above this screen's working area, so it is
                    ' capped again before maximising.
                    FancySnapResize(False)
                    DirectCast(Me.Parent, Form).WindowState = FormWindowState.Maximized
                End If

                repositionItems()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the form's MaximumSize from the working area of the screen that holds it. With opMan
    ''' False the size is exactly that area. With True each dimension keeps the larger of the area
    ''' and the current limit: 1920x1040 on a 2560x1400 screen becomes 2560x1400 and stays there
    ''' when moved back. A limit of 0 is replaced by the area. Nothing changes when the form is not
    ''' resizable.
    ''' </summary>
    Private Sub FancySnapResize(opMan As Boolean)

        Dim nBounds As Rectangle
        Dim tempWidth As Integer
        Dim tempHeight As Integer

        If Not TypeOf Me.Parent Is Form Then Exit Sub
        If Not Me.Resizable Then Exit Sub

        ' Per screen monitor working area
        nBounds = Screen.FromControl(Me.Parent).WorkingArea
        tempWidth = nBounds.Width
        tempHeight = nBounds.Height

        If opMan Then
            Dim maxSize As Size = DirectCast(Me.Parent, Form).MaximumSize

            If tempWidth < maxSize.Width Then
                tempWidth = maxSize.Width
            End If

            If tempHeight < maxSize.Height Then
                tempHeight = maxSize.Height
            End If
        End If

        DirectCast(Me.Parent, Form).MaximumSize = New Size(tempWidth, tempHeight)

    End Sub

    Private Sub newCMinimizeClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMinimize.Click
        If TypeOf Me.Parent Is Form Then
            DirectCast(Me.Parent, Form).WindowState = FormWindowState.Minimized
        End If
    End Sub

    ''' <summary>
    ''' Any change to the bar's size re-centres or re-insets the title.
    ''' </summary>
    Private Sub FormResizing(sender As Object, e As EventArgs) Handles Me.Resize
        repositionItems()
    End Sub

    Private Sub UpdateMaximizeToolTip()
        If TypeOf Me.Parent Is Form Then
            If Me.ParentForm.WindowState = FormWindowState.Maximized Then
                ToolTip1.SetToolTip(Me.picMaximize, "Restore")
            Else
                ToolTip1.SetToolTip(Me.picMaximize, "Maximize")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each button paint forces the 33x33 size and repositions all three buttons before drawing its
    ''' recoloured image.
    ''' </summary>
    Private Sub newCCtrlBoxPaint(sender As Object, e As PaintEventArgs) Handles picClose.Paint
        picClose.Size = New Size(33, 33)
        SetControlBoxPositions()
        ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, AppResources.ImageResources.Close_Black,
                                                          New Rectangle(0, 0, picClose.Width, picClose.Height), Me._CboxImgColor)
    End Sub

    Private Sub newCMaximizePaint(sender As Object, e As PaintEventArgs) Handles picMaximize.Paint
        picMaximize.Size = New Size(33, 33)
        SetControlBoxPositions()

        ' The Maximize image shows only in the Normal state; maximised, minimised or parentless
        ' bars draw the Restore image.
        If Me.ParentForm IsNot Nothing AndAlso Me.ParentForm.WindowState = FormWindowState.Normal Then
            ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, AppResources.ImageResources.Maximize_Black,
                                                              New Rectangle(0, 0, picMaximize.Width, picMaximize.Height), ControlBoxImageColor)
        Else
            ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, AppResources.ImageResources.Restore_Down_Black,
                                                              New Rectangle(0, 0, picMaximize.Width, picMaximize.Height), ControlBoxImageColor)
        End If
    End Sub

    Private Sub newCMinimizePaint(sender As Object, e As PaintEventArgs) Handles picMinimize.Paint
        picMinimize.Size = New Size(33, 33)
        SetControlBoxPositions()
        ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, AppResources.ImageResources.Minimize_Black,
                                                          New Rectangle(0, 0, picMinimize.Width, picMinimize.Height), ControlBoxImageColor)
    End Sub

    ''' <summary>
    ''' Added to the parent form's Paint at Load when rounded corners are on; draws a light-gray
    ''' rounded outline with radius 16.
    ''' </summary>
    Private Sub ButtonHoverPress(sender As Object, e As PaintEventArgs)

        If Me.ParentForm Is Nothing Then Exit Sub

        DrawRoundedRectangle(Me.ParentForm, e.Graphics, Color.LightGray, 16)

    End Sub

    ''' <summary>
    ''' Re-applies the rounded region of radius 16 after each resize of the form, then repaints so
    ''' the outline matches the new size.
    ''' </summary>
    Private Sub FormIsNowResized(sender As Object, e As EventArgs)
        If Me.ParentForm Is Nothing Then Exit Sub
        SetRoundedRegion(Me.ParentForm, 16)

        Me.ParentForm.Refresh()

    End Sub

    ''' <summary>
    ''' Has the TextChanged handler signature and copies the parent form's current caption through
    ''' Text, which also re-lays out the label.
    ''' </summary>
    Public Sub MyParentTextChanged(Sender As Object, e As EventArgs)
        Me.Text = Me.ParentForm.Text
    End Sub

    Partial Private Class WindowDragger

        ''' <summary>
        ''' Both declarations have empty bodies because DllImport binds them to the user32 functions
        ''' of the same names.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("user32.dll", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)>
        Public Shared Function ReleaseCapture() As Boolean
        End Function

        <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)>
        Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        End Function

        ''' <summary>
        ''' These stay at zero for a non-resizable window. Then no point inside the form falls in an
        ''' edge zone, and Mode stays None.
        ''' </summary>
        Private _borderWidth As Integer
        Private _borderHeight As Integer
        Private _cornerSize As Integer

        ''' <summary>
        ''' A resizable window takes drags on a border as wide as the system's sizing frame; one that
        ''' is not has no border to drag.
        ''' </summary>
        Public Sub New(ByVal Resizable As Boolean)
            If Resizable Then
                _borderWidth = SystemInformation.FrameBorderSize.Width
                _borderHeight = SystemInformation.FrameBorderSize.Height
                _cornerSize = 2 * _borderWidth
            End If
        End Sub

        Public Enum DragState As Integer
            None = 0
            Left = 1
            TopLeft = 2
            Top = 3
            TopRight = 4
            Right = 5
            BottomRight = 6
            Bottom = 7
            BottomLeft = 8
        End Enum

        ''' <summary>
        ''' The dragger keeps one control, the one it was attached to, and reads its size and state
        ''' in each handler.
        ''' </summary>
        Private _mode As DragState
        Private _control As System.Windows.Forms.Control
        Private _amResizing As Boolean

        ''' <summary>
        ''' Each call subscribes the handlers again, so attaching the same control twice runs them
        ''' twice per event.
        ''' </summary>
        Public Sub AttachMouseHandlers(ByRef ctlHoverOnCurrent As System.Windows.Forms.Control)

            _control = ctlHoverOnCurrent

            AddHandler ctlHoverOnCurrent.MouseDown, AddressOf ResizeMouseDown

            AddHandler ctlHoverOnCurrent.MouseMove, AddressOf ResizeMouseMove

            AddHandler ctlHoverOnCurrent.MouseLeave, AddressOf ResizeMouseLeave

        End Sub

        ''' <summary>
        ''' The getter also resets the cursor whenever it reports None. A maximised form always
        ''' reports None, and otherwise the stored mode is returned only while _amResizing is True.
        ''' </summary>
        Public Property Mode As DragState
            Get
                If TypeOf _control Is Form Then
                    If CType(_control, Form).WindowState = FormWindowState.Maximized Then
                        _control.Cursor = Cursors.Default
                        Return DragState.None
                    End If
                End If

                If _amResizing Then
                    Return _mode
                End If

                _control.Cursor = Cursors.Default
                Return DragState.None
            End Get
            Set(value As DragState)
                ' A maximised form or a false _amResizing stores None and restores the default
                ' cursor whatever value was assigned.
                If TypeOf _control Is Form Then
                    If CType(_control, Form).WindowState = FormWindowState.Maximized Then
                        _control.Cursor = Cursors.Default
                        _mode = DragState.None
                        Exit Property
                    End If
                End If

                If Not _amResizing Then
                    _control.Cursor = Cursors.Default
                    _mode = DragState.None
                    Exit Property
                End If

                _mode = value

                ' Horizontal edges get the east-west arrow, vertical edges the north-south arrow,
                ' and each diagonal gets the arrow along its corner's diagonal.
                Select Case value
                    Case DragState.Left
                        _control.Cursor = Cursors.SizeWE
                    Case DragState.TopLeft
                        _control.Cursor = Cursors.SizeNWSE
                    Case DragState.Top
                        _control.Cursor = Cursors.SizeNS
                    Case DragState.TopRight
                        _control.Cursor = Cursors.SizeNESW
                    Case DragState.Right
                        _control.Cursor = Cursors.SizeWE
                    Case DragState.BottomRight
                        _control.Cursor = Cursors.SizeNWSE
                    Case DragState.Bottom
                        _control.Cursor = Cursors.SizeNS
                    Case DragState.BottomLeft
                        _control.Cursor = Cursors.SizeNESW
                    Case Else
                        _control.Cursor = Cursors.Default
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Maps each direction to its own code. For None or any unlisted value hitTest stays -1 and
        ''' nothing is sent; otherwise mouse capture is released before the message goes to the
        ''' attached control's handle.
        ''' </summary>
        Private Sub ResizeForm(ByVal direction As DragState)

            Dim hitTest As Integer = -1

            Select Case direction
                Case DragState.Left
                    hitTest = 10
                Case DragState.TopLeft
                    hitTest = 13
                Case DragState.Top
                    hitTest = 12
                Case DragState.TopRight
                    hitTest = 14
                Case DragState.Right
                    hitTest = 11
                Case DragState.BottomRight
                    hitTest = 17
                Case DragState.Bottom
                    hitTest = 15
                Case DragState.BottomLeft
                    hitTest = 16
            End Select

            If hitTest <> -1 Then
                ReleaseCapture()
                SendMessage(_control.Handle, &HA1, hitTest, 0)
            End If

        End Sub

        Private Sub ResizeMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            ' this ensures the form cannot be resized while maximised
            If e.Button = MouseButtons.Left And sender.WindowState <> FormWindowState.Maximized AndAlso _amResizing Then
                ResizeForm(Mode)
            End If

        End Sub

        ''' <summary>
        ''' Sorts the pointer into edge zones _borderWidth wide on every side, with the four corners
        ''' tested before the plain edges so corners win. With a width of 4 and an 800x600 form, (2,
        ''' 598) gives BottomLeft and (2, 300) gives Left.
        ''' </summary>
        Private Sub ResizeMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

            If e.Location.X < _borderWidth And e.Location.Y < _borderWidth Then
                Mode = DragState.TopLeft
            ElseIf e.Location.X < _borderWidth And e.Location.Y > sender.Height - _borderWidth Then
                Mode = DragState.BottomLeft
            ElseIf e.Location.X > sender.Width - _borderWidth And e.Location.Y > sender.Height - _borderWidth Then
                Mode = DragState.BottomRight
            ElseIf e.Location.X > sender.Width - _borderWidth And e.Location.Y < _borderWidth Then
                Mode = DragState.TopRight
            ElseIf e.Location.X < _borderWidth Then
                Mode = DragState.Left
            ElseIf e.Location.X > sender.Width - _borderWidth Then
                Mode = DragState.Right
            ElseIf e.Location.Y < _borderWidth Then
                Mode = DragState.Top
            ElseIf e.Location.Y > sender.Height - _borderWidth Then
                Mode = DragState.Bottom
            Else
                Mode = DragState.None
            End If

        End Sub

        Private Sub ResizeMouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)

            ' Leaving the control resets the mode, which also puts back the default cursor.
            Mode = DragState.None

        End Sub

    End Class
End Class
End Namespace
