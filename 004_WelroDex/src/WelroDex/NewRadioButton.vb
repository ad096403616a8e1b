Imports System.ComponentModel
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class NewRadioButton

    Const BUTTON_MARGIN As Integer = 6

    ''' <summary>
    ''' The size of the radio button image.
    ''' </summary>
    ''' <remarks></remarks>
    Private radio_button_size As Size

    ''' <summary>
    ''' Toggle whether the mouse is currently hovering over this control.
    ''' </summary>
    ''' <remarks></remarks>
    Private _mouseInside As Boolean

    ''' <summary>
    ''' Toggle whether the mouse is currently pressing this control.
    ''' </summary>
    ''' <remarks></remarks>
    Private _mouseDown As Boolean

    ''' <summary>
    ''' Toggle whether this control is "highlighted" so it can be clearly seen when enabled or disabled.
    ''' </summary>
    ''' <remarks></remarks>
    Private _Highlight As Boolean

    ''' <summary>
    ''' Toggle whether this control is set to "autosize" or not.
    ''' </summary>
    ''' <remarks></remarks>
    Private _AutoSize As Boolean

    ''' <summary>
    ''' Hidden from the designer so no cursor is serialized. The getter always returns the hand
    ''' cursor and the setter discards its value.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Cursor() As Cursor
        Get
            Return AppSettings.ControlHelpers.GetHandCursor()
        End Get
        Set(ByVal value As Cursor)
        End Set
    End Property

    ''' <summary>
    ''' The value is kept in _AutoSize, which only the Paint handler reads, rather than in the base
    ''' property.
    ''' </summary>
    Public Overrides Property AutoSize() As Boolean
        Get
            Return _AutoSize
        End Get
        Set(ByVal value As Boolean)
            _AutoSize = value
            Me.Refresh()
        End Set
    End Property

    Public Property Highlight() As Boolean
        Get
            Return _Highlight
        End Get
        Set(ByVal value As Boolean)
            _Highlight = value
            Me.Refresh()
        End Set
    End Property

    Private Function GetCheckedImage(ByVal ForeColourer As Color) As Image

        Dim buttonImage As Image

        If Me.Checked = True Then
            buttonImage = AppResources.ImageResources.Radio_Button_Checked_Black
        Else
            buttonImage = AppResources.ImageResources.Radio_Button_Unchecked_Black
        End If

        Return buttonImage

    End Function

    ''' <summary>
    ''' Me.Parent must not be Nothing. While hovering, every branch ends with the hover blue
    ''' background and white text. Otherwise a highlight gives blue with white text, a white parent
    ''' gives black text, and any other parent gives white text.
    ''' </summary>
    Private Sub GetColouring(ByVal DoColouring As Boolean, ByRef ForeColourer As Color, ByRef BackColourer As Color)

        If _mouseInside Then
            BackColourer = Me.Parent.BackColor

            If Highlight Then
                BackColourer = modNewLookColours.BUTTON_BLUE_HOVER
                ForeColourer = Color.White
            ElseIf DoColouring Then
                BackColourer = modNewLookColours.BUTTON_BLUE_HOVER
                ForeColourer = Color.White
            Else
                BackColourer = modNewLookColours.BUTTON_BLUE_HOVER
                ForeColourer = Color.White
            End If
        ElseIf Highlight Then
            BackColourer = modNewLookColours.BUTTON_BLUE
            ForeColourer = Color.White
        ElseIf DoColouring Then
            BackColourer = Me.Parent.BackColor
            ForeColourer = Color.Black
        Else
            BackColourer = Me.Parent.BackColor
            ForeColourer = Color.White
        End If

    End Sub

    Private Sub OrbButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim DoColouring As Boolean
        Dim ForeColourer As Color
        Dim BackColourer As Color

        'We cannot be using the 'ClientSize' property to get the bounds coz that will cause infinite recursion

        If _AutoSize Then

            'Get the text size as that will determine our size
            Dim txtSize = e.Graphics.MeasureString(Me.Text, Me.Font)
            ' Worked example: a text height of 17 gives Height 33 and an image of 21. The image is
            ' capped at 25 from Height 37 upward.
            Dim Height As Integer = Math.Round(txtSize.Height + 16)

            'We need to alter the size of the radio button if we are autosizing
            Dim RB_Size As Integer = Height - 12

            If RB_Size > 25 Then
                RB_Size = 25
            End If

            Me.radio_button_size = New Size(RB_Size, RB_Size)

            ' Layout is margin 6, image, 2 gap, text, margin 6, plus 4 spare pixels.
            Dim TotalWidth As Integer = Math.Round(BUTTON_MARGIN + Me.radio_button_size.Width + 2 + txtSize.Width + BUTTON_MARGIN + 4)

            ' BoundsSpecified.Size leaves the location alone, so the 0, 0 arguments are ignored.
            ' The size comes only from the text, so the repaint triggered by a resize computes the
            ' same bounds and stops there.
            Me.SetBounds(0, 0, TotalWidth, Height, BoundsSpecified.Size)

        Else

            'If we are not autosizing then re-size the images according to the current height which can be altered using the font size
            Dim RB_Size As Integer = Me.Height - 12

            If RB_Size > 25 Then
                RB_Size = 25
            End If

            Me.radio_button_size = New Size(RB_Size, RB_Size)
        End If

        DoColouring = (Me.Parent.BackColor = Color.White)

        GetColouring(DoColouring, ForeColourer, BackColourer)

        ' This runs after GetColouring, so disabled grey overrides hover and highlight.
        If Not Me.Enabled Then
            ForeColourer = Color.DarkGray
        End If

        Dim buttonImage = GetCheckedImage(ForeColourer)

        '16 seems to be about the max BevelRadius you can achieve
        Const BevelRadius As Integer = 16

        'Redefine the region based on the current size
        SetRoundedRegion(Me, BevelRadius)

        Dim MyString As New StringFormat

        MyString.Alignment = StringAlignment.Near
        MyString.LineAlignment = StringAlignment.Center

        ' The width limit makes the text wrap in the space left after the image and margins.
        Dim TextSize = e.Graphics.MeasureString(Me.Text, Me.Font, Me.Width - BUTTON_MARGIN - Me.radio_button_size.Width - BUTTON_MARGIN - 2)

        Dim TextWidth As Integer = Math.Round(TextSize.Width)

        Dim ButtonTextStartLocationX As Integer = BUTTON_MARGIN + Me.radio_button_size.Width + 2

        Dim ButtonImageStartLocationX As Integer = BUTTON_MARGIN

        ' The rectangle spans the full height so the Center line alignment centres the text
        ' vertically.
        Dim MyRect As New Rectangle(ButtonTextStartLocationX, 0, TextWidth + 1, Me.Height)

        ' The fill is drawn first so the border, image and text are drawn over it.
        FillRoundedRectangle(Me, e.Graphics, BackColourer, BevelRadius)

        If _mouseDown Then
            If DoColouring Then
                DrawRoundedRectangle(Me, e.Graphics, Color.Gray, BevelRadius)
            Else
                DrawRoundedRectangle(Me, e.Graphics, Color.LightGray, BevelRadius)
            End If
        End If

        ' Centres the image vertically: Height 33 with size 21 gives y = 6.
        ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, buttonImage, New Rectangle(ButtonImageStartLocationX, Math.Round((Me.Height - Me.radio_button_size.Height) / 2), Me.radio_button_size.Width, Me.radio_button_size.Height), ForeColourer)

        Using ForeBrush As New SolidBrush(ForeColourer)
            e.Graphics.DrawString(Me.Text, Me.Font, ForeBrush, MyRect, MyString)
        End Using
        MyString.Dispose()

    End Sub

    ''' <summary>
    ''' No refresh happens here, so the hover colour shows on the next repaint.
    ''' </summary>
    Private Sub OrbButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        _mouseInside = True
    End Sub

    Private Sub OrbButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        _mouseInside = False
    End Sub

    ''' <summary>
    ''' Refresh shows the pressed border immediately.
    ''' </summary>
    Private Sub NewRadioButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _mouseDown = True
        Me.Refresh()
    End Sub

    Private Sub NewRadioButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _mouseDown = False
        Me.Refresh()
    End Sub

    Private Sub NewRadioButton_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Static keeps this flag per instance across calls. Assigning Me.Font below raises
        ' FontChanged again, and the flag makes that nested call return without reapplying the
        ' font.
        Static ChangingFont As Boolean = False

        If ChangingFont Then
            Return
        End If

        ChangingFont = True

        Dim NewFont As Font = Me.Font
        AppSettings.ControlHelpers.EnsureMontserratFont(NewFont)
        Me.Font = NewFont
        ChangingFont = False

    End Sub

    ''' <summary>
    ''' UserPaint stops the base radio button from drawing. The buffering styles prevent flicker.
    ''' </summary>
    Public Sub New()
        'Prevent Flickering
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.ResizeRedraw Or _
            ControlStyles.DoubleBuffer Or _
            ControlStyles.UserPaint, True)
        Me.DoubleBuffered = True

        Me.Cursor = Cursors.Hand

        AddHandler Me.Paint, AddressOf OrbButton_Paint
        AddHandler Me.MouseEnter, AddressOf OrbButton_MouseEnter
        AddHandler Me.MouseLeave, AddressOf OrbButton_MouseLeave
        AddHandler Me.MouseDown, AddressOf NewRadioButton_MouseDown
        AddHandler Me.MouseUp, AddressOf NewRadioButton_MouseUp
        AddHandler Me.FontChanged, AddressOf NewRadioButton_FontChanged
    End Sub

End Class
End Namespace
