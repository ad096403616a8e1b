' Draws a rounded, owner-painted button whose colours come from its hover state, its style, its
' parent's background and optional overrides. It paints either text alone or text beside a
' recoloured icon. The mouse handlers and most property setters change a flag or value and call
' Refresh, so each change repaints at once through drawButton. drawButton chooses colours through
' setColours or the raw override pair, gets the icon from getStyleImage, and maps TextAlign onto
' StringFormat alignments. Painting reads Parent.BackColor, so the button must already be placed
' in a parent before it paints.
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Partial Public Class NewButton

    ''' <summary>
    ''' Each member has an explicit numeric value, and the values are not in declaration order, so
    ''' moving members does not renumber them. NORMAL, and any value that getStyleImage does not
    ''' map, draws as text only.
    ''' </summary>
    Public Enum NewButtonStyle
        NORMAL = 0
        DELETE = 1
        SAVE = 2
        ADD = 3
        EDIT = 4
        CALENDAR = 5
        PRINT = 6
        FORWARD = 7
        BACK = 8
        DOUBLE_FORWARD = 17
        DOUBLE_BACK = 18
        UNDO = 9
        REDO = 10
        CANCEL = 11
        ATTENTION = 12
        TICK = 13
        UP = 14
        DOWN = 15
        SEARCH = 16
        CAMERA = 19
        LOCK = 20
        UNLOCK = 21
    End Enum

    ''' <summary>
    ''' Icon size in pixels used when the button has text; with empty text, drawButton sizes the
    ''' icon from the button width instead.
    ''' </summary>
    Private _originalSize As Drawing.Size = New Drawing.Size(18, 18)
    Private _veryRound As Boolean = False

    ''' <summary>
    ''' Hover and press flags are set by the mouse handlers and read by setColours and drawButton.
    ''' </summary>
    Private _mouseOver As Boolean = False
    Private _highlight As Boolean = False
    Private _mouseDown As Boolean = False
    Private _invertBorder As Boolean = False

    Private _style As NewButtonStyle = NewButtonStyle.NORMAL

    ''' <summary>
    ''' Color.Transparent means "not set" for these three fields. getForeColour, getBackColour and
    ''' setColours test for it and fall back to the default colours.
    ''' </summary>
    Private _inactiveTextColour As Color = Color.Transparent
    Private _textColour As Color = Color.Transparent
    Private _backColour As Color = Color.Transparent
    Private _textAlign As ContentAlignment = ContentAlignment.MiddleCenter

    ''' <summary>
    ''' UserPaint and DoubleBuffered let the Paint handler draw the whole surface itself without
    ''' flicker.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.DoubleBuffered = True

        Me.Cursor = AppSettings.ControlHelpers.GetHandCursor()
    End Sub

    ''' <summary>
    ''' Always returns the hand cursor and ignores any assignment. It is hidden from the designer so
    ''' no cursor value is serialized.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overrides Property Cursor As System.Windows.Forms.Cursor
        Get
            Return AppSettings.ControlHelpers.GetHandCursor()
        End Get
        Set(ByVal value As System.Windows.Forms.Cursor)
        End Set
    End Property

    ''' <summary>
    ''' Stores the colour in _textColour instead of the base ForeColor, so Transparent keeps the
    ''' style's default text colour.
    ''' </summary>
    Public Overrides Property ForeColor As Color
        Get
            Return Me._textColour
        End Get
        Set(value As Color)
            Me._textColour = value
            Me.Refresh()
        End Set
    End Property

    Public Overrides Property BackColor As Color
        Get
            Return Me._backColour
        End Get
        Set(value As Color)
            Me._backColour = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The static flag guards against re-entry: if assigning Font below raises FontChanged again,
    ''' the nested call finds the flag set, clears it and returns without touching the font.
    ''' </summary>
    Private Sub changedFont(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        Static m_Changed As Boolean = False
        If m_Changed = False Then
            m_Changed = True

            Dim f As Font = Me.Font

            AppSettings.ControlHelpers.EnsureMontserratFont(f)

            Me.Font = f
            m_Changed = False
        Else
            m_Changed = False
        End If
    End Sub

    ''' <summary>
    ''' Used as the text colour only while the button is not hovered, not ADD or CANCEL, and not
    ''' highlighted. Transparent turns it off.
    ''' </summary>
    Public Property OverrideInactiveTextColour() As Color
        Set(value As Color)
            Me._inactiveTextColour = value
            Me.Refresh()
        End Set
        Get
            Return Me._inactiveTextColour
        End Get
    End Property

    Private _overrideButtonColours As Boolean = False
    ''' <summary>
    ''' When True and the button is not hovered, drawButton uses _textColour and _backColour exactly
    ''' as stored and skips setColours. A Transparent value then paints as transparent rather than
    ''' falling back. Hover colours still come from setColours.
    ''' </summary>
    Public Property OverrideButtonColours() As Boolean
        Set
            _overrideButtonColours = Value

            Me.Refresh()
        End Set
        Get
            Return _overrideButtonColours
        End Get
    End Property

    ''' <summary>
    ''' Selects the corner radius: 32 when True, 16 otherwise.
    ''' </summary>
    Public Property VeryRound() As Boolean
        Set(value As Boolean)
            Me._veryRound = value

            Me.Refresh()
        End Set
        Get
            Return Me._veryRound
        End Get
    End Property

    ''' <summary>
    ''' Flips when the border is drawn. On a white parent the border is drawn unless this is True;
    ''' on any other parent it is drawn only when this is True.
    ''' </summary>
    Public Property InvertBorder() As Boolean
        Set(value As Boolean)
            Me._invertBorder = value

            Me.Refresh()
        End Set
        Get
            Return _invertBorder
        End Get
    End Property

    Public Property Highlight() As Boolean
        Set(value As Boolean)
            Me._highlight = value

            Me.Refresh()
        End Set
        Get
            Return Me._highlight
        End Get
    End Property

    Public Property Style() As NewButtonStyle
        Set(value As NewButtonStyle)
            Me._style = value

            Me.Refresh()
        End Set
        Get
            Return Me._style
        End Get
    End Property

    ''' <summary>
    ''' CANCEL reuses the delete image. Styles with no case return Nothing, which sends drawButton
    ''' down its text-only path.
    ''' </summary>
    Private Function getStyleImage() As System.Drawing.Image
        Dim img As Drawing.Image

        Select Case Me._style
            Case NewButtonStyle.DELETE
                img = AppResources.ImageResources.Delete_Black
            Case NewButtonStyle.SAVE
                img = AppResources.ImageResources.Save_Black
            Case NewButtonStyle.ADD
                img = AppResources.ImageResources.Plus_Black
            Case NewButtonStyle.EDIT
                img = AppResources.ImageResources.Pencil_Black
            Case NewButtonStyle.CALENDAR
                img = AppResources.ImageResources.Calendar_Black
            Case NewButtonStyle.PRINT
                img = AppResources.ImageResources.Print_Black
            Case NewButtonStyle.FORWARD
                img = AppResources.ImageResources.Forward_Arrow_Black
            Case NewButtonStyle.BACK
                img = AppResources.ImageResources.Previous_Arrow_Black
            Case NewButtonStyle.UNDO
                img = AppResources.ImageResources.Undo_Black
            Case NewButtonStyle.REDO
                img = AppResources.ImageResources.Redo_Black
            Case NewButtonStyle.CANCEL
                img = AppResources.ImageResources.Delete_Black
            Case NewButtonStyle.ATTENTION
                img = AppResources.ImageResources.Question_Mark_Black
            Case NewButtonStyle.TICK
                img = AppResources.ImageResources.Tick_Black
            Case NewButtonStyle.UP
                img = AppResources.ImageResources.Collapse_Arrow_Black
            Case NewButtonStyle.DOWN
                img = AppResources.ImageResources.Expand_Arrow_Black
            Case NewButtonStyle.SEARCH
                img = AppResources.ImageResources.Search_Black
            Case NewButtonStyle.DOUBLE_FORWARD
                img = AppResources.ImageResources.Double_Forward_Arrow_Black
            Case NewButtonStyle.DOUBLE_BACK
                img = AppResources.ImageResources.Double_Previous_Arrow_Black
            Case NewButtonStyle.CAMERA
                img = AppResources.ImageResources.Camera_Black
            Case NewButtonStyle.LOCK
                img = AppResources.ImageResources.Lock_Black
            Case NewButtonStyle.UNLOCK
                img = AppResources.ImageResources.Unlock_Black
            Case Else
                img = Nothing
        End Select

        Return img
    End Function

    ''' <summary>
    ''' Fills the two ByRef colours by priority, and the first matching branch wins. When hovered,
    ''' DELETE and CANCEL use DELETE_BUTTON, ADD depends on the rebrand switch, and every other
    ''' style gets BUTTON_BLUE_HOVER with white text. When not hovered, ADD is checked first, then
    ''' CANCEL, then Highlight, then the inactive text colour, then a white parent.
    ''' </summary>
    Private Sub setColours(ByVal whiteBackground As Boolean, ByRef foreColour As Color, ByRef backColour As Color)
        If Me._mouseOver Then
            backColour = Me.Parent.BackColor

            If Me._style = NewButtonStyle.DELETE OrElse Me._style = NewButtonStyle.CANCEL Then
                backColour = modNewLookColours.DELETE_BUTTON
                foreColour = Color.White
            ElseIf Me._style = NewButtonStyle.ADD Then
                ' With the rebrand on, ADD uses the same white and magenta pair whether hovered or
                ' not, so hovering does not change its colours.
                If modRebrand.ENABLE_REBRAND Then
                    backColour = Color.White
                    foreColour = modNewLookColours.REBRAND_MAGENTA
                Else
                    backColour = modNewLookColours.ADD_BUTTON_HOVER
                    foreColour = Color.White
                End If
            ElseIf Me.Highlight Then
                backColour = modNewLookColours.BUTTON_BLUE_HOVER
                foreColour = Color.White
            ElseIf whiteBackground Then
                backColour = modNewLookColours.BUTTON_BLUE_HOVER
                foreColour = Color.White
            Else
                backColour = modNewLookColours.BUTTON_BLUE_HOVER
                foreColour = Color.White
            End If
        Else
            If Me._style = NewButtonStyle.ADD Then
                If modRebrand.ENABLE_REBRAND Then
                    backColour = Color.White
                    foreColour = modNewLookColours.REBRAND_MAGENTA
                Else
                    backColour = modNewLookColours.ADD_BUTTON
                    foreColour = Color.White
                End If
            ElseIf Me._style = NewButtonStyle.CANCEL Then
                ' A CANCEL button that is not hovered blends into the parent and shows grey text.
                backColour = Me.Parent.BackColor
                foreColour = modNewLookColours.GREY
            ElseIf Me.Highlight Then
                backColour = modNewLookColours.ADD_BUTTON_INVERTED_TEXT
                foreColour = Color.White
            ElseIf Me._inactiveTextColour <> Color.Transparent Then
                backColour = Me.getBackColour(Me.Parent.BackColor)
                foreColour = Me._inactiveTextColour
            ElseIf whiteBackground Then
                ' On a white parent the default text colour is ADD_BUTTON_INVERTED_TEXT; elsewhere
                ' it is white. In both cases ForeColor wins when it is set.
                backColour = Me.getBackColour(Me.Parent.BackColor)
                foreColour = Me.getForeColour(modNewLookColours.ADD_BUTTON_INVERTED_TEXT)
            Else
                backColour = Me.getBackColour(Me.Parent.BackColor)
                foreColour = Me.getForeColour(Color.White)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns ForeColor's stored value, or the given default when it is still Transparent.
    ''' </summary>
    Private Function getForeColour(ByVal defaultColour As Color) As Color
        If Me._textColour = Color.Transparent Then
            Return defaultColour
        Else
            Return Me._textColour
        End If
    End Function

    ''' <summary>
    ''' Returns BackColor's stored value, or the given default (the parent's background at every
    ''' call site) when it is still Transparent.
    ''' </summary>
    Private Function getBackColour(ByVal defaultColour As Color) As Color
        If Me._backColour = Color.Transparent Then
            Return defaultColour
        Else
            Return Me._backColour
        End If
    End Function

    Public Overrides Property TextAlign As ContentAlignment
        Get
            Return Me._textAlign
        End Get
        Set(value As ContentAlignment)
            Me._textAlign = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Keeps only the horizontal part of TextAlign. For example, TopRight gives Far, and
    ''' MiddleCenter or any other centre value gives Center.
    ''' </summary>
    Private Function getTextStringFormetAlignment() As StringAlignment
        Dim alignment As ContentAlignment = Me.TextAlign

        Select Case alignment
            Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                Return StringAlignment.Near
            Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                Return StringAlignment.Far
            Case Else
                Return StringAlignment.Center
        End Select
    End Function

    ''' <summary>
    ''' Keeps only the vertical part of TextAlign. For example, BottomLeft gives Far, and any Middle
    ''' value gives Center.
    ''' </summary>
    Private Function getTextStringFormetLineAlignment() As StringAlignment
        Dim alignment As ContentAlignment = Me.TextAlign

        Select Case alignment
            Case ContentAlignment.TopRight, ContentAlignment.TopCenter, ContentAlignment.TopLeft
                Return StringAlignment.Near
            Case ContentAlignment.BottomRight, ContentAlignment.BottomCenter, ContentAlignment.BottomLeft
                Return StringAlignment.Far
            Case Else
                Return StringAlignment.Center
        End Select
    End Function

    Private Sub drawButton(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Dim radius As Integer

        Dim foreColour As Color
        Dim backColour As Color

        Dim img As Drawing.Image

        Dim sf As StringFormat

        Dim drawTextArea As Drawing.Rectangle

        Dim myStyle As NewButtonStyle

        Dim imgWidth As Integer
        Dim imgHeight As Integer
        Dim imgX As Integer
        Dim textWidth As Integer
        Dim textX As Integer

        If Not Me._veryRound Then
            radius = 16
        Else
            radius = 32
        End If

        ' Clips the control to rounded corners on every paint, so a change to size or VeryRound
        ' takes effect on the next repaint.
        modNewControls.SetRoundedRegion(Me, radius)

        Dim whiteBackground As Boolean = Me.Parent.BackColor = Color.White

        ' The override pair applies only while the button is not hovered, so hovering always shows
        ' the computed hover colours.
        If Me._overrideButtonColours AndAlso Not Me._mouseOver Then
            foreColour = Me._textColour
            backColour = Me._backColour
        Else
            setColours(whiteBackground, foreColour, backColour)
        End If

        ' A disabled button greys only the text, border and recoloured icon; the fill colour is
        ' kept.
        If Not Me.Enabled Then
            foreColour = Color.DarkGray
        End If

        img = getStyleImage()

        sf = New StringFormat()

        sf.Alignment = Me.getTextStringFormetAlignment()
        sf.LineAlignment = Me.getTextStringFormetLineAlignment()

        If img Is Nothing Then
            Dim buttonPadding As Padding = Me.Padding
            ' Only the left padding is applied: it shifts the layout rectangle right without
            ' narrowing it.
            Dim clientRectangle As Rectangle = New Rectangle(buttonPadding.Left, 0, Me.Width, Me.Height)

            Using backBrush As New SolidBrush(backColour)
                e.Graphics.FillRectangle(backBrush, 0, 0, Me.Width, Me.Height)
            End Using

            ' The text-only path draws no pressed-state border; only the icon path reacts to
            ' _mouseDown.
            If whiteBackground Then
                If Not Me._invertBorder Then
                    modNewControls.DrawRoundedRectangle(Me, e.Graphics, foreColour, radius)
                End If
            ElseIf Me._invertBorder Then
                modNewControls.DrawRoundedRectangle(Me, e.Graphics, foreColour, radius)
            End If

            Using textBrush As New SolidBrush(foreColour)
                e.Graphics.DrawString(Me.Text, Me.Font, textBrush, clientRectangle, sf)
            End Using
        Else
            imgWidth = Me._originalSize.Width
            imgHeight = Me._originalSize.Height

            ' With no text, the icon fills the width less 6-pixel margins on each side. For
            ' example, Width 40 gives a 28x28 icon at imgX 40-6-28 = 6, which centres it.
            If Me.Text = "" Then
                imgWidth = Me.Width - 6 - 6
                imgHeight = imgWidth
            End If

            ' With text, the icon sits at the right with a 6-pixel margin, and the text gets the
            ' rest less a 3-pixel gap. For example, Width 100 gives imgX 76 and textWidth
            ' 100-3-18-6 = 73, starting at x 0.
            imgX = Me.Width - 6 - imgWidth

            textWidth = Me.Width - 3 - imgWidth - 6
            textX = 0

            ' Forward styles right-align the text so it sits against the icon on the right.
            If Me._style = NewButtonStyle.FORWARD OrElse Me._style = NewButtonStyle.DOUBLE_FORWARD Then
                sf.Alignment = StringAlignment.Far
            ElseIf Me._style = NewButtonStyle.BACK Then
                imgX = 6
                textX = 6 + imgWidth + 3
            End If

            drawTextArea = New Drawing.Rectangle(textX, 0, textWidth, Me.Height)

            Using backBrush As New SolidBrush(backColour)
                e.Graphics.FillRectangle(backBrush, 0, 0, Me.Width, Me.Height)
            End Using

            ' While pressed, the border is drawn grey or light grey whatever InvertBorder says.
            If Me._mouseDown Then
                If whiteBackground Then
                    modNewControls.DrawRoundedRectangle(Me, e.Graphics, Color.Gray, radius)
                Else
                    modNewControls.DrawRoundedRectangle(Me, e.Graphics, Color.LightGray, radius)
                End If
            ElseIf whiteBackground Then
                If Not Me._invertBorder Then
                    modNewControls.DrawRoundedRectangle(Me, e.Graphics, foreColour, radius)
                End If
            ElseIf Me._invertBorder Then
                modNewControls.DrawRoundedRectangle(Me, e.Graphics, foreColour, radius)
            End If

            myStyle = Me._style

            ' ATTENTION and TICK draw with fixed colour pairs and so ignore foreColour, including
            ' the disabled grey. Every other icon is recoloured with foreColour. The icon is
            ' centred vertically; for example, Height 30 with an 18-pixel icon gives y 6.
            Select Case myStyle
                Case NewButtonStyle.ATTENTION
                    ColorImaging.UiHelpers.DrawImageWithColorPair(e.Graphics, img, New Rectangle(imgX, CInt((Me.Height - imgHeight) / 2), imgWidth, imgHeight), Color.DarkOrange, Color.PeachPuff)
                Case NewButtonStyle.TICK
                    ColorImaging.UiHelpers.DrawImageWithColorPair(e.Graphics, img, New Rectangle(imgX, CInt((Me.Height - imgHeight) / 2), imgWidth, imgHeight), Color.DarkGreen, Color.LightGreen)
                Case Else
                    ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, img, New Rectangle(imgX, CInt((Me.Height - imgHeight) / 2), imgWidth, imgHeight), foreColour)
            End Select

            Using textBrush As New SolidBrush(foreColour)
                e.Graphics.DrawString(Me.Text, Me.Font, textBrush, drawTextArea, sf)
            End Using
        End If

        sf.Dispose()
    End Sub

    ''' <summary>
    ''' Refresh repaints at once, so the hover colours show as soon as the pointer enters.
    ''' </summary>
    Private Sub arrowDown_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me._mouseOver = True

        Me.Refresh()
    End Sub

    Private Sub arrowDown_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        Me._mouseOver = False

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Sets the pressed flag that drawButton uses to choose the grey border; MouseUp below clears
    ''' it.
    ''' </summary>
    Private Sub arrowDown_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        Me._mouseDown = True

        Me.Refresh()
    End Sub

    Private Sub arrowDown_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        Me._mouseDown = False

        Me.Refresh()
    End Sub

End Class
End Namespace
