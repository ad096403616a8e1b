' Draws a clickable caption with a coloured bar along its bottom edge, and the bar's colour
' depends on the selected and hover flags. Mouse enter and leave and the Selected setter update
' those flags and repaint at once. When Animate is on, they also reset the bar length to zero and
' start Timer1, whose ticks lengthen the bar until it spans the control. Paint reads this shared
' state to pick the bar colour, the bar length and the text colour, where the text colour comes
' from ForeColor or from the parent's background depending on ENABLE_REBRAND. A FontChanged
' handler passes the font through EnsureMontserratFont and assigns it back, using a flag to ignore
' the event that this assignment raises.
Imports WelroDex.NewLook.Colours

Namespace WelroDex
''' <summary>
''' Makes Click the event the designer wires up when the control is double-clicked.
''' </summary>
<System.ComponentModel.DefaultEvent("Click")> _
Public Class NewLineButton

    Private _TransparencyKey As Color = Color.Transparent
    ''' <summary>
    ''' Thickness in pixels of the bottom bar; the bar's top edge sits at Height minus this value.
    ''' </summary>
    Private _LineHeight As Integer = 5
    Private _BarColor As Color = Color.Transparent
    Private _TextColor As Color = Color.Black
    Private _SelectedTextColor As Color = Color.Black
    Private _SelectedColor As Color = Color.White
    Private _SelectedHoverColor As Color = Color.White
    Private _HoverBarColor As Color = Color.White
    Private _SelectedBackColor As Color = Color.Transparent
    Private _SelectedHoverTextColor As Color = Color.Black
    Private _HoverTextColor As Color = Color.Black
    ''' <summary>
    ''' The caption starts from a resource string, and the Text property reads and writes this field
    ''' rather than the base control's text.
    ''' </summary>
    Private _Text As String = My.Resources.NewLineButton
    Private _Selected As Boolean = False
    Private _Hover As Boolean = False
    Private _Animate As Boolean = False
    ''' <summary>
    ''' Bar length in pixels while Animate is on; it is reset to 0 on hover or deselect and grown by
    ''' Timer1 up to Width.
    ''' </summary>
    Private _HoverSize As Integer = 0

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Cursor = Cursors.Hand
    End Sub

    ''' <summary>
    ''' The getter always returns the hand cursor and the setter discards its value, so the
    ''' constructor's assignment has no effect; the property is hidden from the grid and not
    ''' serialized.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Overrides Property Cursor() As System.Windows.Forms.Cursor
        Get
            Return Windows.Forms.Cursors.Hand
        End Get
        Set(ByVal value As System.Windows.Forms.Cursor)

        End Set
    End Property

    Private Sub NewLineButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim g As Graphics = e.Graphics
        Dim sf As New StringFormat

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' This reads the parent's BackColor, so the control must have a parent when it paints; a
        ' white parent gives the blue hover text colour and any other parent gives white text.
        Dim isParentDefaultBackground As Boolean = Me.Parent.BackColor = Color.White
        Dim b As Color = Color.Transparent
        Dim defaultHoverForecolor As Color
        ' With ENABLE_REBRAND the text is drawn in ForeColor, which is _TextColor; otherwise
        ' ForeColor plays no part in drawing.
        If ENABLE_REBRAND Then
            defaultHoverForecolor = DirectCast(Me, NewLineButton).ForeColor
        Else
            defaultHoverForecolor = If(isParentDefaultBackground, BUTTON_BLUE_HOVER, Color.White)
        End If

        ' Bar colour by state: selected and hovered uses SelectedHoverColor, selected uses
        ' SelectedColor, hovered uses HoverBarColor, and otherwise BarColor, which defaults to
        ' transparent.
        If Selected Then
            If _Hover Then
                b = _SelectedHoverColor
            Else
                b = _SelectedColor
            End If
        Else
            If _Hover Then
                b = _HoverBarColor
            Else
                b = _BarColor
            End If
        End If

        Dim LengthVal As Integer = Me.Width
        ' While animating, the bar uses the timer-driven length instead of the full width; before
        ' any hover, _HoverSize is 0 and no bar shows.
        If _Animate Then
            LengthVal = _HoverSize
        End If

        Dim rect As New Rectangle(0, 0, Me.Width, Me.Height)

        Using barBrush As New SolidBrush(b), textBrush As New SolidBrush(defaultHoverForecolor)
            ' Example: with Height 40 and LineHeight 5, the bar covers y 35 to 40 and x 0 to
            ' LengthVal.
            g.FillRectangle(barBrush, 0, Height - _LineHeight, LengthVal, _LineHeight)
            g.DrawString(_Text, Font, textBrush, rect, sf)
        End Using
        sf.Dispose()
    End Sub
    Public Overrides Property ForeColor As System.Drawing.Color
        Get
            Return _TextColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The value is stored in both the base control and _TextColor, and the getter returns
            ' _TextColor.
            MyBase.ForeColor = value
            _TextColor = value
            Refresh()
        End Set
    End Property


    ''' <summary>
    ''' Each setter below stores its value and calls Refresh, which repaints synchronously, so the
    ''' change shows immediately.
    ''' </summary>
    Public Property BarColor() As Color
        Get
            Return _BarColor
        End Get
        Set(ByVal value As Color)
            _BarColor = value
            Refresh()
        End Set
    End Property
    Public Property HoverBarColor() As Color
        Get
            Return _HoverBarColor
        End Get
        Set(ByVal value As Color)
            _HoverBarColor = value
            Refresh()
        End Set
    End Property


    Public Property SelectedBackColor As Color
        Get
            Return _SelectedBackColor
        End Get
        Set(value As Color)
            _SelectedBackColor = value

            Refresh()
        End Set
    End Property
    Public Property SelectedHoverTextColor As System.Drawing.Color
        Get
            Return _SelectedHoverTextColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _SelectedHoverTextColor = value
            Refresh()
        End Set
    End Property
    Public Property SelectedHoverColor As System.Drawing.Color
        Get
            Return _SelectedHoverColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _SelectedHoverColor = value
            Refresh()
        End Set
    End Property

    Public Property SelectedTextColor As System.Drawing.Color
        Get
            Return _SelectedTextColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _SelectedTextColor = value
            Refresh()
        End Set
    End Property
    Public Property SelectedColor As Color
        Get
            Return _SelectedColor
        End Get
        Set(ByVal value As Color)
            _SelectedColor = value
            Refresh()
        End Set
    End Property
    Public Property HoverFontColor As Color
        Get
            Return _HoverTextColor
        End Get
        Set(ByVal value As Color)
            _HoverTextColor = value
            Refresh()
        End Set
    End Property


    Public Property LineHeight As Integer
        Get
            Return _LineHeight
        End Get
        Set(ByVal value As Integer)
            _LineHeight = value
            Refresh()
        End Set
    End Property

    <System.ComponentModel.Browsable(True), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), System.ComponentModel.Bindable(True)> Public Overrides Property Text() As [String]
        Get
            Return _Text
        End Get
        Set(ByVal value As [String])
            _Text = value
            Refresh()
        End Set
    End Property
    Public Property Selected As Boolean
        Get
            Return _Selected
        End Get
        Set(ByVal value As Boolean)
            _Selected = value
            ' Deselecting while animating restarts the bar from zero so it sweeps in again;
            ' selecting leaves _HoverSize unchanged.
            If _Animate Then
                If Not _Selected Then
                    _HoverSize = 0
                    Timer1.Start()
                End If
            End If
            Refresh()
        End Set
    End Property
    Public Property Animate As Boolean
        Get
            Return _Animate
        End Get
        Set(ByVal value As Boolean)
            ' This only sets the flag: turning it on neither resets _HoverSize nor starts the
            ' timer, because that waits for the next hover or deselect.
            _Animate = value
        End Set
    End Property

    Private Sub NewLineButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' If animating and not selected, the bar restarts at zero and Timer1 grows it; a selected
        ' button keeps its current bar length.
        _Hover = True
        If _Animate Then
            If Not _Selected Then
                _HoverSize = 0
                Timer1.Start()
            End If
        End If
        Refresh()
    End Sub

    Private Sub NewLineButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' Only the hover flag is cleared, and _HoverSize is kept, so an animated bar stays at the
        ' length the timer reached.
        _Hover = False
        Me.Refresh()
    End Sub

    Private Sub NewLineButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Queues a repaint so the bar and the centred caption follow the new size.
        Me.Invalidate()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The bar grows 10 px per tick until it reaches Width, then is clamped to Width and the
        ' timer stops. For example, Width 45 gives 10, 20, 30, 40, 50, then 45, and the timer
        ' stops.
        If _HoverSize < Me.Width Then
            _HoverSize += 10
            Me.Refresh()
        Else
            _HoverSize = Me.Width
            Me.Refresh()
            Timer1.Stop()
        End If
    End Sub

    Private Sub SetDefaultHoverSize(sender As Object, e As EventArgs) Handles Me.FontChanged
        ' A Static local keeps its value between calls for this instance; here it marks that the
        ' handler itself is assigning Font.
        Static s_cancelling As Boolean = False
        ' Assigning Font below raises FontChanged again, and this branch swallows that nested call
        ' and clears the flag.
        If s_cancelling Then
            s_cancelling = False
            Return
        End If

        s_cancelling = True
        Dim f As Font = DirectCast(Me, NewLineButton).Font
        Global.AppSettings.ControlHelpers.EnsureMontserratFont(f)
        Me.Font = f
        ' This clears the flag even when the assignment raised no FontChanged event, so the next
        ' real font change is still handled.
        s_cancelling = False
    End Sub
End Class
End Namespace
