' A checkbox that paints itself: a box image, its text and a background, with colours chosen from
' the hover state, the Highlight flag and whether the parent's background is white. Mouse events
' set the Hover and mouse_down_check flags, and the Paint handler reads them. When AutoSize is on,
' the Paint handler also resizes the control, then sets a rounded region and draws. Setting
' Highlight or AutoSize, and pressing or releasing the mouse, call Refresh to repaint, and the
' cursor is always a hand cursor.
Namespace WelroDex

#Region "NewLook"

    ''' <summary>
    ''' A theme for a CheckBox keeping in style with the new form design
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class NewCheckBox
        Inherits CheckBox

        ''' <summary>
        ''' Recomputed on every paint, so 18x18 only holds until the first paint.
        ''' </summary>
        Private CheckboxSize As New Drawing.Size(18, 18)

        ''' <summary>
        ''' Changed by MouseEnter and MouseLeave without a repaint, so a hover change shows on the
        ''' next paint.
        ''' </summary>
        Private Hover As Boolean = False
        Public Property Highlight() As Boolean
            Get
                Return _Highlight
            End Get
            Set(ByVal value As Boolean)
                _Highlight = value
                Me.Refresh()
            End Set
        End Property
        Private _Highlight As Boolean = False
        ''' <summary>
        ''' Backs the AutoSize override instead of the base property, and defaults to True. The
        ''' Paint handler reads it to decide whether to measure the text and resize the control.
        ''' </summary>
        Private _CustomAutoSize As Boolean = True
        Public Overrides Property AutoSize() As Boolean
            Get
                Return _CustomAutoSize
            End Get
            Set(ByVal value As Boolean)
                _CustomAutoSize = value
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' The setter discards its value and the getter returns the hand cursor, so the cursor
        ''' cannot be changed. The attributes hide the property from the designer and keep it out of
        ''' serialization.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Overrides Property Cursor() As System.Windows.Forms.Cursor
            Set(ByVal value As System.Windows.Forms.Cursor)

            End Set
            Get
                Return AppSettings.ControlHelpers.GetHandCursor()
            End Get
        End Property

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
            SetStyle(ControlStyles.UserPaint, True)
            ' Together with UserPaint, this makes the Paint handler draw the whole control instead
            ' of the system checkbox. Double buffering keeps the full redraw from flickering.
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
            Me.DoubleBuffered = True

            Me.Cursor = AppSettings.ControlHelpers.GetHandCursor()

        End Sub

        Private Sub Font_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
            Hover = True
        End Sub

        Private Sub Font_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
            Hover = False
        End Sub

        ''' <summary>
        ''' Chooses the image only from Checked. The image is recoloured to the foreground colour
        ''' later, at draw time.
        ''' </summary>
        Private Function GetCHeckImage(ByVal ForeColor As System.Drawing.Color) As Image
            If Me.Checked = True Then
                Return AppResources.ImageResources.Checked_Checkbox_Black
            Else
                Return AppResources.ImageResources.Unchecked_Checkbox_Black
            End If
        End Function

        ''' <summary>
        ''' Returns the colours through its ByRef arguments and reads Me.Parent, so the control must
        ''' have a parent when painted. While hovering, every branch gives the blue hover background
        ''' with white text. When not hovering, Highlight gives BUTTON_BLUE with white text.
        ''' Otherwise the parent's background is used, with black text on a white parent and white
        ''' text on any other.
        ''' </summary>
        Private Sub GetColours(ByVal MainColour As Boolean, ByRef ForeColour As System.Drawing.Color, ByRef BackColour As System.Drawing.Color)
            If Hover = True Then
                BackColour = Me.Parent.BackColor
                If Highlight = True Then
                    BackColour = NewLook.Colours.modNewLookColours.BUTTON_BLUE_HOVER
                    ForeColour = System.Drawing.Color.White
                    Exit Sub
                ElseIf MainColour = True Then
                    BackColour = NewLook.Colours.modNewLookColours.BUTTON_BLUE_HOVER
                    ForeColour = System.Drawing.Color.White
                    Exit Sub
                Else
                    BackColour = NewLook.Colours.modNewLookColours.BUTTON_BLUE_HOVER
                    ForeColour = System.Drawing.Color.White
                    Exit Sub
                End If
            Else
                If Highlight = True Then
                    BackColour = NewLook.Colours.modNewLookColours.BUTTON_BLUE
                    ForeColour = System.Drawing.Color.White
                    Exit Sub
                ElseIf MainColour = True Then
                    BackColour = Me.Parent.BackColor
                    ForeColour = System.Drawing.Color.Black
                    Exit Sub
                Else
                    BackColour = Me.Parent.BackColor
                    ForeColour = System.Drawing.Color.White
                    Exit Sub
                End If
            End If
        End Sub

        ''' <summary>
        ''' True between mouse press and release. While it is set, the paint draws a pressed
        ''' outline.
        ''' </summary>
        Private mouse_down_check As Boolean = False

        Private Sub mouse_down(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
            mouse_down_check = True
            Me.Refresh()
        End Sub

        Private Sub mouse_up(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
            mouse_down_check = False
            Me.Refresh()
        End Sub

        Private Sub Font_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
            ' Assigning Me.Font below raises FontChanged again. This flag makes that nested call
            ' reset itself and return at once, so the font is adjusted once and not recursively.
            Static Changing As Boolean = False
            If Changing = True Then
                Changing = False
                Exit Sub
            End If
            Changing = True
            Dim TextFont As System.Drawing.Font = Me.Font
            AppSettings.ControlHelpers.EnsureMontserratFont(TextFont)
            Me.Font = TextFont
            Changing = False
        End Sub

        Private Sub draw_CheckBoxes(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
            Dim BackgroundColour As System.Drawing.Color
            Dim ForeColour As System.Drawing.Color
            Dim IsMainColour As Boolean

            Dim sSize As System.Drawing.SizeF
            Dim TextX, TextWdth As Integer

            Dim FillArea As Rectangle
            Dim IconX As Integer

            ' Example: a text height of 20 gives NewHeight 36 and BoxSize 24. The width is 6 + 24
            ' + 2 + text width + 6 + 4, so the text width plus 42. A text height of 30 gives
            ' BoxSize 34, which is capped to 25. BoundsSpecified.Size means the zero X and Y are
            ' ignored.
            If _CustomAutoSize = True Then
                sSize = e.Graphics.MeasureString(Me.Text, Me.Font)
                Dim NewHeight As Integer = CInt(sSize.Height + 16)
                Dim BoxSize As Integer = NewHeight - 12
                If BoxSize > 25 Then
                    BoxSize = 25
                End If
                CheckboxSize = New Drawing.Size(BoxSize, BoxSize)
                Dim NewWidth As Integer = CInt(6 + CheckboxSize.Width + 2 + sSize.Width + 6 + 4)
                Me.SetBounds(0, 0, NewWidth, NewHeight, BoundsSpecified.Size)
            Else
                ' With a fixed size, the box is the height minus 12, capped at 25; for example,
                ' Height 30 gives 18.
                Dim BoxSize As Integer = Me.Height - 12
                If BoxSize > 25 Then
                    BoxSize = 25
                End If
                CheckboxSize = New Drawing.Size(BoxSize, BoxSize)
            End If

            ' Only a white parent background selects the main scheme, which uses black text when
            ' not hovered.
            IsMainColour = (Me.Parent.BackColor = System.Drawing.Color.White)
            GetColours(IsMainColour, ForeColour, BackgroundColour)
            ' Applied after GetColours, so a disabled control draws both text and icon in DarkGray
            ' whatever the other flags.
            If Me.Enabled = False Then
                ForeColour = System.Drawing.Color.DarkGray
            End If

            Dim Check_Image As Image = GetCHeckImage(ForeColour)
            modNewControls.SetRoundedRegion(Me, 16)

            Dim Format As New StringFormat
            Format.Alignment = StringAlignment.Near
            Format.LineAlignment = StringAlignment.Center

            ' The text is wrapped to the width left after a 6 px margin, the box, a 2 px gap and a
            ' 6 px right margin. It starts at 6 + box + 2, just right of the icon.
            Dim TextSize As System.Drawing.SizeF = e.Graphics.MeasureString(Me.Text, Me.Font, Me.Width - 6 - CheckboxSize.Width - 6 - 2)
            TextWdth = CInt(TextSize.Width)
            TextX = 6 + CheckboxSize.Width + 2
            IconX = 6

            FillArea = New Rectangle(TextX, 0, TextWdth + 1, Me.Height)

            Using BackBrush As New SolidBrush(BackgroundColour)
                e.Graphics.FillRectangle(BackBrush, 0, 0, Me.Width, Me.Height)
            End Using
            ' The pressed outline is gray on a white parent and light gray on any other.
            If mouse_down_check = True Then
                If IsMainColour = True Then
                    modNewControls.DrawRoundedRectangle(Me, e.Graphics, Color.Gray, 16)
                Else
                    modNewControls.DrawRoundedRectangle(Me, e.Graphics, Color.LightGray, 16)
                End If
            End If
            ' Centres the icon vertically: Height 36 with a box of 24 gives Y 6. CInt rounds
            ' halves to even, so a 3.5 offset becomes 4.
            ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, Check_Image, New Rectangle(IconX, CInt((Me.Height - CheckboxSize.Height) / 2), CheckboxSize.Width, CheckboxSize.Height), ForeColour)
            Using TextBrush As New SolidBrush(ForeColour)
                e.Graphics.DrawString(Me.Text, Me.Font, TextBrush, CType(FillArea, RectangleF), Format)
            End Using
            ' Format was not created in a Using block, so it is disposed here by hand.
            Format.Dispose()

        End Sub

    End Class

#End Region

End Namespace
