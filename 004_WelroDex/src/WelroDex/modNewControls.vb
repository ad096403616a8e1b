' Draws and clips rounded shapes for Windows Forms controls, and exposes a panel's protected
' double-buffering flag and a panel that paints no background. The public drawing and region
' helpers all start from the control's ClientRectangle, shrink it by one pixel in width and
' height, apply any offsets, and ask the private builders for a GraphicsPath. RoundedRectangle and
' RoundedBottomRectangle fall back to Rect, which builds a capsule or circle, when the corners
' don't fit or path building throws. The reflected DoubleBuffered property is looked up once in
' the module constructor and reused by every BooleanExtender.
Imports System.Drawing.Drawing2D

Namespace WelroDex
Public Module modNewControls
    Private PI_DoubleBuffered As System.Reflection.PropertyInfo

    ''' <summary>
    ''' Looks up Control's non-public instance DoubleBuffered property once, so BooleanExtender.Set
    ''' and Clear can share the same PropertyInfo.
    ''' </summary>
    Sub New()
        PI_DoubleBuffered = GetType(System.Windows.Forms.Control).GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    End Sub

    Public Sub DrawRoundedRectangle(ByVal control As System.Windows.Forms.Control, ByVal graphics As Graphics, ByVal colour As Color, Optional ByVal CornerDiameter As Integer = 16)
        DrawRoundedRectangleOffset(control, graphics, colour, 0, 0, 0, 0, CornerDiameter)
    End Sub

    ''' <summary>
    ''' Outlines a shape with square top corners and rounded bottom corners. The one-pixel shrink
    ''' keeps the right and bottom strokes inside the client area, and each FillRectangle sets one
    ''' pixel inset by two from a corner.
    ''' </summary>
    Public Sub DrawRoundedBottomRectangle(ByVal control As System.Windows.Forms.Control, ByVal graphics As Graphics, ByVal colour As Color, Optional ByVal CornerDiameter As Integer = 16)
        Dim DrawArea As Rectangle = control.ClientRectangle
        Using DrawPath As GraphicsPath = RoundedBottomRectangle(New Rectangle(DrawArea.Left, DrawArea.Top, DrawArea.Width - 1, DrawArea.Height - 1), CornerDiameter), DrawPen As New Pen(colour), DrawBrush As New SolidBrush(colour)
            graphics.SmoothingMode = SmoothingMode.None   ' this will ensure we get a single pixel width path
            graphics.DrawPath(DrawPen, DrawPath)
            graphics.FillRectangle(DrawBrush, DrawArea.Left + 2, DrawArea.Top + 2, 1, 1)
            graphics.FillRectangle(DrawBrush, DrawArea.Width - 3, DrawArea.Top + 2, 1, 1)
            graphics.FillRectangle(DrawBrush, DrawArea.Width - 3, DrawArea.Height - 3, 1, 1)
            graphics.FillRectangle(DrawBrush, DrawArea.Left + 2, DrawArea.Height - 3, 1, 1)
        End Using
    End Sub

    ''' <summary>
    ''' The path runs down the right edge, arcs into the bottom-right corner, crosses the bottom,
    ''' arcs up at the bottom left and climbs the left edge; CloseFigure supplies the top edge. The
    ''' radius is the side of the arc's box, so it acts as a diameter: for (0,0,99,49) and 16 the
    ''' first box is (83,33,16,16).
    ''' </summary>
    Private Function RoundedBottomRectangle(ByVal rectangle As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim path As New GraphicsPath
        Try
            Dim curve As New RectangleF(rectangle.Right - radius, rectangle.Bottom - radius, radius, radius)  ' defines curves
            path.AddLine(rectangle.Right, rectangle.Top, rectangle.Right, rectangle.Bottom - radius)
            path.AddArc(curve, 0, 90)  ' draw curves
            path.AddLine(rectangle.Right - radius, rectangle.Bottom, rectangle.Left + radius, rectangle.Bottom)
            curve.X = rectangle.Left
            path.AddArc(curve, 90, 90)  ' draw curves
            path.AddLine(rectangle.Left, rectangle.Bottom - radius, rectangle.Left, rectangle.Top)
        Catch
            ' Any exception swaps in the capsule from Rect, and Finally closes whichever path is
            ' returned.
            path = Rect(rectangle)
        Finally
            path.CloseFigure()
        End Try
        Return path
    End Function

    ''' <summary>
    ''' Offsets move the left and top edges and add to width and height before the one-pixel shrink.
    ''' With a 100x50 client area and offsets 2,2,-4,-4 the outline is (2,2,95,45), its right edge
    ''' is x=97, and the corner pixels land at x=4 or 95 and y=4 or 45, two pixels in from each
    ''' edge.
    ''' </summary>
    Public Sub DrawRoundedRectangleOffset(ByVal control As System.Windows.Forms.Control, ByVal graphics As Graphics, ByVal colour As Color, Optional ByVal OffsetLeft As Integer = 0, Optional ByVal OffsetTop As Integer = 0, Optional ByVal OffsetWidth As Integer = 0, Optional ByVal OffsetHeight As Integer = 0, Optional ByVal CornerDiameter As Integer = 16)
        Dim DrawArea As Rectangle = control.ClientRectangle
        Using DrawPath As GraphicsPath = RoundedRectangle(New Rectangle(DrawArea.Left + OffsetLeft, DrawArea.Top + OffsetTop, DrawArea.Width + OffsetWidth - 1, DrawArea.Height + OffsetHeight - 1), CornerDiameter), DrawPen As New Pen(colour), DrawBrush As New SolidBrush(colour)
            graphics.SmoothingMode = SmoothingMode.None   ' this will ensure we get a single pixel width path
            graphics.DrawPath(DrawPen, DrawPath)
            graphics.FillRectangle(DrawBrush, DrawArea.Left + OffsetLeft + 2, DrawArea.Top + OffsetTop + 2, 1, 1)
            graphics.FillRectangle(DrawBrush, DrawArea.Left + OffsetLeft + DrawArea.Width + OffsetWidth - 3, DrawArea.Top + OffsetTop + 2, 1, 1)
            graphics.FillRectangle(DrawBrush, DrawArea.Left + OffsetLeft + DrawArea.Width + OffsetWidth - 3, DrawArea.Top + OffsetTop + DrawArea.Height + OffsetHeight - 3, 1, 1)
            graphics.FillRectangle(DrawBrush, DrawArea.Left + OffsetLeft + 2, DrawArea.Top + OffsetTop + DrawArea.Height + OffsetHeight - 3, 1, 1)
        End Using
    End Sub

    ''' <summary>
    ''' Fills the same outline that DrawRoundedRectangle strokes, without the extra corner pixels.
    ''' </summary>
    Public Sub FillRoundedRectangle(ByVal control As System.Windows.Forms.Control, ByVal graphics As Graphics, ByVal colour As Color, Optional ByVal CornerDiameter As Integer = 16)
        Dim DrawArea As Rectangle = control.ClientRectangle
        Using DrawPath As GraphicsPath = RoundedRectangle(New Rectangle(DrawArea.Left, DrawArea.Top, DrawArea.Width - 1, DrawArea.Height - 1), CornerDiameter), DrawBrush As New SolidBrush(colour)
            graphics.SmoothingMode = SmoothingMode.None   ' this will ensure we get a single pixel width path
            graphics.FillPath(DrawBrush, DrawPath)
        End Using
    End Sub

    Public Sub SetRoundedRegion(ByVal control As System.Windows.Forms.Control, Optional ByVal CornerDiameter As Integer = 16)
        SetRoundedRegionOffset(control, 0, 0, 0, 0, CornerDiameter)
    End Sub

    Public Sub SetRoundedRegionOffset(ByVal control As System.Windows.Forms.Control, Optional ByVal OffsetLeft As Integer = 0, Optional ByVal OffsetTop As Integer = 0, Optional ByVal OffsetWidth As Integer = 0, Optional ByVal OffsetHeight As Integer = 0, Optional ByVal CornerDiameter As Integer = 16)
        Dim DrawArea As Rectangle = control.ClientRectangle
        Using DrawPath As GraphicsPath = RoundedRectangle(New Rectangle(DrawArea.Left + OffsetLeft, DrawArea.Top + OffsetTop, DrawArea.Width + OffsetWidth - 1, DrawArea.Height + OffsetHeight - 1), CornerDiameter)
            ' Widening with the one-pixel black pen turns the outline into the band a pen would
            ' cover, so the region takes in the edge pixels; the plain path is then appended as a
            ' further figure.
            DrawPath.Widen(Pens.Black)
            Using FillPath As GraphicsPath = RoundedRectangle(New Rectangle(DrawArea.Left + OffsetLeft, DrawArea.Top + OffsetTop, DrawArea.Width + OffsetWidth - 1, DrawArea.Height + OffsetHeight - 1), CornerDiameter)
                DrawPath.AddPath(FillPath, True)
            End Using
            ' The old region is held until the control has the new one, and only then disposed.
            Dim OldRegion As Region = control.Region
            control.Region = New Region(DrawPath)
            If OldRegion IsNot Nothing Then OldRegion.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Adds four arcs clockwise from the top left, each in a radius-by-radius box, and GDI+ joins
    ''' consecutive arcs with straight lines; CloseFigure adds the left edge. For (0,0,99,49) and 16
    ''' the boxes sit at (0,0), (83,0), (83,33) and (0,33).
    ''' </summary>
    Private Function RoundedRectangle(ByVal rectangle As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim path As New GraphicsPath
        Try
            If radius > 0 Then
                ' A corner box at least as large as the shorter side won't fit, so a radius of 49
                ' or more on a 99x49 rectangle yields the capsule from Rect instead.
                If radius < Math.Min(rectangle.Width, rectangle.Height) Then
                    Dim corner As New RectangleF(rectangle.Location, New Size(radius, radius))   ' defines curves
                    path.AddArc(corner, 180, 90)  ' draw curve
                    corner.X = rectangle.Right - radius  ' top right
                    path.AddArc(corner, 270, 90)
                    corner.Y = rectangle.Bottom - radius
                    path.AddArc(corner, 0, 90)
                    corner.X = rectangle.Left
                    path.AddArc(corner, 90, 90)  ' draw curve
                Else
                    path.CloseFigure()
                    Return Rect(rectangle)
                End If
            Else
                ' A zero or negative radius gives a plain square-cornered rectangle.
                path.AddRectangle(rectangle)
            End If
        Catch
            path = Rect(rectangle)
        Finally
            path.CloseFigure()
        End Try
        Return path
    End Function

    ''' <summary>
    ''' Builds a capsule rather than a rectangle: the shorter side sets the diameter of two half
    ''' circles at the ends of the longer side, joined by straight lines. For 99x49 the boxes are
    ''' 49x49 at x=0 and x=50, sweeping from 90 and from 270 degrees; equal sides give a circle.
    ''' </summary>
    Private Function Rect(ByVal rectangle As Rectangle) As GraphicsPath
        Dim path As New GraphicsPath
        Try
            Dim offset As Single
            Dim sz As Size
            Dim arc As Rectangle
            If rectangle.Width > rectangle.Height Then
                offset = rectangle.Height
                sz = New Size(CInt(offset), CInt(offset))
                arc = New Rectangle(rectangle.Location, sz)
                path.AddArc(arc, 90, 180)
                arc.X = CInt(rectangle.Right - offset)
                path.AddArc(arc, 270, 180)
            ElseIf rectangle.Width < rectangle.Height Then
                offset = rectangle.Width
                sz = New Size(CInt(offset), CInt(offset))
                arc = New Rectangle(rectangle.Location, sz)
                path.AddArc(arc, 180, 180)
                arc.Y = CInt(rectangle.Bottom - offset)
                path.AddArc(arc, 0, 180)
            Else
                path.AddEllipse(rectangle)
            End If
        Catch
            path.AddEllipse(rectangle)
        Finally
            path.CloseFigure()
        End Try
        Return path
    End Function

    ''' <summary>
    ''' Wraps a panel so its protected DoubleBuffered flag can be switched, as in
    ''' DoubleBuffered(panel).Set().
    ''' </summary>
    Public Function DoubleBuffered(ByVal Panel As System.Windows.Forms.Panel) As BooleanExtender
        Return New BooleanExtender(Panel)
    End Function

    Public Class BooleanExtender
        Private targetPanel As System.Windows.Forms.Panel

        Public Sub New(ByVal Panel As System.Windows.Forms.Panel)
            Me.targetPanel = Panel
        End Sub

        Public Sub [Set]()
            ' Writes through the PropertyInfo cached by the module constructor; the trailing
            ' Nothing passes no index arguments.
            PI_DoubleBuffered.SetValue(targetPanel, True, Nothing)
        End Sub

        Public Sub Clear()
            PI_DoubleBuffered.SetValue(targetPanel, False, Nothing)
        End Sub
    End Class

    Public Class TransparentPanel
        Inherits System.Windows.Forms.Panel

        Private _Alpha As Integer = 50

        Public Sub New()
            ' With Opaque set, WinForms skips the background paint, so OnPaint alone decides what
            ' is drawn.
            SetStyle(ControlStyles.Opaque, True)
        End Sub

        Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
            Get
                Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
                ' Adds extended-style bit 32 and keeps the styles the base class already set.
                cp.ExStyle = cp.ExStyle Or 32
                Return cp
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            ' A brush with alpha zero blends to nothing, so this fill leaves the pixels unchanged;
            ' base OnPaint then raises Paint for any handlers.
            Using myBrush As New SolidBrush(Color.FromArgb(0, Me.BackColor))
                e.Graphics.FillRectangle(myBrush, Me.ClientRectangle)
            End Using
            MyBase.OnPaint(e)
        End Sub
    End Class

End Module
End Namespace
