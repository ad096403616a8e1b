' Draws a clickable badge control: the assigned image is scaled into the control's area inset by
' ImagePadding, and a filled circle showing Count is painted on top whenever Count is above zero.
' Every property setter stores its value and calls Refresh, so the whole control is repainted at
' once through the Paint handler. The circle's position and diameter are given as percentages of
' the control's size rather than in pixels, so the badge scales when the control is resized.
Imports System.ComponentModel
Imports System.Windows.Forms
Namespace WelroDex
<DefaultEvent("Click")> Public Class NewNotifyIcon
    Inherits System.Windows.Forms.UserControl
#Region "Properties"
    Private imgIcon As Image
    Private intCount As Integer = 0
    ''' <summary>
    ''' X and Y are percentages of Width and Height for the badge's top-left corner, not pixels.
    ''' </summary>
    Private pntCount As New Point(65, 35)
    ''' <summary>
    ''' Badge diameter as a percentage of Height.
    ''' </summary>
    Private intPCount As Integer = 45
    Private colForeColor As Color = SystemColors.WindowText
    Private colFore As Color = Color.White
    Private colBack As Color = Color.Red
    ''' <summary>
    ''' Only the family and style are used for the count text; AutoFontSize picks the size.
    ''' </summary>
    Private fntFont As Font = New Font("Arial", 8, FontStyle.Bold)
    Private pad As Padding = New Padding(0, 5, 5, 0)

    Public Sub New()
        InitializeComponent()
        If Not Global.ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Me.Cursor = Global.AppSettings.ControlHelpers.GetHandCursor()
        End If
    End Sub

    Public Property ImagePadding As Padding
        Get

            Return pad
        End Get
        Set(value As Padding)
            pad = value
            Me.Refresh()
        End Set
    End Property

    Public Property Image() As Image
        Get

            Return imgIcon
        End Get
        Set(ByVal Value As Image)
            'set o new one if passed
            imgIcon = Value
            'erase and redraw the icon
            Me.Refresh()
        End Set
    End Property

    Public Property Count As Integer
        Get
            Return intCount
        End Get
        Set(ByVal value As Integer)
            intCount = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns the hand cursor and the setter ignores its value, so any assigned
    ''' cursor has no effect.
    ''' </summary>
    Public Overrides Property Cursor As Cursor
        Get
            Return Windows.Forms.Cursors.Hand
        End Get
        Set(value As Cursor)
            MyBase.Cursor = Windows.Forms.Cursors.Hand
        End Set
    End Property

    Public Property CountLocationPercentage As Point
        Get
            Return pntCount
        End Get
        Set(ByVal value As Point)
            pntCount = value
            Me.Refresh()
        End Set
    End Property

    Public Property CountSizePercentage As Integer
        Get
            Return intPCount
        End Get
        Set(ByVal value As Integer)
            intPCount = value
            Me.Refresh()
        End Set
    End Property

    Public Property CountForeColour As Color
        Get
            Return colFore
        End Get
        Set(ByVal value As Color)
            colFore = value
            Me.Refresh()
        End Set
    End Property

    Public Property CountBackColour As Color
        Get
            Return colBack
        End Get
        Set(ByVal value As Color)
            colBack = value
            Me.Refresh()
        End Set
    End Property

    Public Overrides Property ForeColor() As Color
        Get
            Return colForeColor
        End Get
        Set(ByVal value As Color)
            colForeColor = value
            MyBase.ForeColor = colForeColor
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The stored font is passed to EnsureMontserratFont after assignment, before the repaint.
    ''' </summary>
    Public Overrides Property Font() As Font
        Get
            Return fntFont
        End Get
        Set(ByVal value As Font)
            fntFont = value
            Global.AppSettings.ControlHelpers.EnsureMontserratFont(fntFont)
            Me.Refresh()
        End Set
    End Property
#End Region

#Region "Functions"
    ''' <summary>
    ''' Grows the font from 1.5 points in half-point steps until the measured width of the count
    ''' text reaches radius - 1, so larger badges get larger digits. The caller owns the returned
    ''' font and must dispose it.
    ''' </summary>
    Private Function AutoFontSize(g As Graphics, radius As Integer) As Font
        Dim tempSize As Single = 1.5
        Dim newFont As New Font(fntFont.FontFamily, tempSize, fntFont.Style)
        Dim s As SizeF

        'Measure the width
        s = g.MeasureString(intCount, newFont, New Size(radius, radius))
        Do Until s.Width >= radius - 1
            'Increase the Text until it == at least the Radius - 1
            newFont.Dispose()
            ' The font is rebuilt before tempSize is increased, so the returned font is one
            ' half-point step behind tempSize.
            newFont = New Font(fntFont.FontFamily, tempSize, fntFont.Style)
            tempSize = tempSize + 0.5
            s = g.MeasureString(intCount, newFont, New Size(radius, radius))
        Loop

        Return newFont

    End Function

    'Return a one percentage of another number (used for circle and text sizing)
    Private Function PercentageOfNumber(percentage As Integer, number As Integer) As Integer
        ' Math.Round uses banker's rounding, so 45% of 30 (13.5) gives 14 and 25% of 2 (0.5) gives
        ' 0.
        Dim extractNumber As Integer

        'Force to 100% if user tries over 100
        If percentage > 100 Then
            ' Only the upper bound is clamped; a negative percentage passes through unchanged.
            percentage = 100
        End If

        extractNumber = Math.Round((percentage / 100) * number)

        Return extractNumber
    End Function
#End Region

#Region "Draws the Icon"

    Private Sub drawIcon(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim g As Graphics = e.Graphics
        ' Antialiasing smooths the edge of the badge circle.
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        'draw Image (resized to fit the NotifyIcon Control)
        Global.ColorImaging.UiHelpers.DrawImageWithReplacedColor(g, imgIcon, New Rectangle(pad.Left, pad.Top, Me.Width - pad.Left - pad.Right, Me.Height - pad.Top - pad.Bottom), Color.FromArgb(0, 0, 0, 0))

        'Count
        If intCount > 0 Then

            ' With the defaults on a 40 by 40 control, the diameter is 45% of 40 = 18.
            Dim radius As Integer = PercentageOfNumber(intPCount, Me.Height)
            ' With the defaults on a 40 by 40 control, the corner lands at (26, 14), so the circle
            ' spans x 26 to 44 and only part of it lies inside the control.
            Dim CircleRect As New Rectangle(PercentageOfNumber(pntCount.X, Me.Width), PercentageOfNumber(pntCount.Y, Me.Height), radius, radius)
            Using backBrush As New SolidBrush(colBack)
                ' A 0 to 360 degree pie fills the full circle.
                g.FillPie(backBrush, CircleRect, 0, 360)
            End Using

            'Get the string rendered via the g.DrawString function

            Using st As New StringFormat
            ' Centring on both axes inside CircleRect places the digits in the middle of the
            ' circle.
            st.LineAlignment = StringAlignment.Center
            st.Alignment = StringAlignment.Center

            'Draw the icon
            Using countFont As Font = AutoFontSize(g, radius), foreBrush As New SolidBrush(colFore)
                g.DrawString(intCount, countFont, foreBrush, CircleRect, st)
            End Using
            End Using
        End If
    End Sub
#End Region

End Class
End Namespace
