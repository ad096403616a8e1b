' Stand-in for ComponentOne's chart control (C1.Win.C1Chart): a WinForms control that holds chart
' groups of data series, a header, footer, legend, axes and free labels, and draws them as pies,
' bars or lines. Only the members the program calls; written from its callers.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Namespace C1.Win.C1Chart

    Public Enum Chart2DTypeEnum
        XYPlot = 0
        Bar = 1
        Pie = 2
    End Enum

    Public Enum LabelCompassEnum
        Auto = 0
        North = 1
        South = 2
        East = 3
        West = 4
        NorthEast = 5
        NorthWest = 6
        SouthEast = 7
        SouthWest = 8
        Orthogonal = 9
    End Enum

    Public Enum BorderStyleEnum
        None = 0
        Empty = 1
        Solid = 2
    End Enum

    Public Enum AnnotationMethodEnum
        Values = 0
        ValueLabels = 1
    End Enum

    Public Enum GradientStyleEnum
        None = 0
        Horizontal = 1
    End Enum

    Public Enum AttachMethodEnum
        Coordinate = 0
    End Enum

    Public Enum CoordinateFocusEnum
        XandYCoord = 0
        XCoord = 1
        YCoord = 2
    End Enum

    Public Enum PrintScaleEnum
        ScaleToFit = 0
    End Enum

    ''' <summary>Base of the chart's parts: a change repaints the chart that owns the part.</summary>
    Public MustInherit Class ChartPart
        Friend Owner As C1Chart
        Friend Sub New(ByVal owner As C1Chart)
            Me.Owner = owner
        End Sub
        Friend Sub Changed()
            If Owner IsNot Nothing AndAlso Owner.IsHandleCreated Then Owner.Invalidate()
        End Sub
    End Class

    Public Class BorderInfo
        Public Property BorderStyle As BorderStyleEnum = BorderStyleEnum.None
    End Class

    ''' <summary>Colours, font and border of a title or label.</summary>
    Public Class TextStyle
        Public Property BackColor As Color = Color.Transparent
        Public Property BackColor2 As Color = Color.Empty
        Public Property GradientStyle As GradientStyleEnum = GradientStyleEnum.None
        Public Property ForeColor As Color = Color.Black
        Public Property Font As Font
        Public ReadOnly Property Border As New BorderInfo
    End Class

    Public Class Title
        Inherits ChartPart
        Private _text As String = ""
        Private _location As New Point(-1, -1)
        Private _visible As Boolean = True
        Public ReadOnly Property Style As New TextStyle
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
        End Sub
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = If(value, "")
                Changed()
            End Set
        End Property
        ''' <summary>Top-left corner of the text; (-1, -1) centres it.</summary>
        Public Property Location As Point
            Get
                Return _location
            End Get
            Set(ByVal value As Point)
                _location = value
                Changed()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property
    End Class

    Public Class Legend
        Inherits ChartPart
        Private _visible As Boolean
        Friend Bounds As Rectangle
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
        End Sub
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property
        ''' <summary>Where the legend is drawn at the chart's current size.</summary>
        Public ReadOnly Property Location As Point
            Get
                Owner.DoLayout(Owner.ClientSize)
                Return Bounds.Location
            End Get
        End Property
    End Class

    Public Class ValueLabel
        Public Property NumericValue As Double
        Public Property Text As String
    End Class

    Public Class ValueLabelsCollection
        Inherits ChartPart
        Friend ReadOnly Items As New List(Of ValueLabel)
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
        End Sub
        Public Sub Clear()
            Items.Clear()
            Changed()
        End Sub
        Public Function Add(ByVal value As Object, ByVal text As String) As ValueLabel
            Dim vl As New ValueLabel With {.NumericValue = CDbl(value), .Text = text}
            Items.Add(vl)
            Changed()
            Return vl
        End Function
        Friend Function TextAt(ByVal value As Double) As String
            For Each vl In Items
                If Math.Abs(vl.NumericValue - value) < 0.000001 Then Return vl.Text
            Next
            Return Nothing
        End Function
    End Class

    Public Class GridLines
        Public Property Thickness As Integer = 1
    End Class

    Public Class Axis
        Inherits ChartPart
        ''' <summary>
        ''' None of the axis properties call Changed, so setting them does not repaint the chart
        ''' until some other change or a resize, unlike the library, where an axis change redraws
        ''' the chart.
        ''' </summary>
        Public Property Min As Double = Double.NaN
        Public Property Max As Double = Double.NaN
        Public Property AutoMax As Boolean = True
        Public Property Text As String = ""
        Public Property AnnoMethod As AnnotationMethodEnum = AnnotationMethodEnum.Values
        Public Property AnnotationRotation As Integer
        Public ReadOnly Property GridMinor As New GridLines
        Public ReadOnly Property ValueLabels As ValueLabelsCollection
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
            ValueLabels = New ValueLabelsCollection(owner)
        End Sub
        Friend Function Annotation(ByVal value As Double) As String
            If AnnoMethod = AnnotationMethodEnum.ValueLabels Then Return If(ValueLabels.TextAt(value), "")
            Return value.ToString("0.##")
        End Function
    End Class

    Public Class Area
        Inherits ChartPart
        Private _inverted As Boolean
        Public ReadOnly Property AxisX As Axis
        Public ReadOnly Property AxisY As Axis
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
            AxisX = New Axis(owner)
            AxisY = New Axis(owner)
        End Sub
        ''' <summary>Swaps the axes: X runs up the side and bars lie across.</summary>
        Public Property Inverted As Boolean
            Get
                Return _inverted
            End Get
            Set(ByVal value As Boolean)
                _inverted = value
                Changed()
            End Set
        End Property
    End Class

    Public Class LineStyleInfo
        Public Property Color As Color = Color.Empty
    End Class

    Public Class AttachData
        Inherits ChartPart
        Private _x As Double, _y As Double
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
        End Sub
        Public Property X As Double
            Get
                Return _x
            End Get
            Set(ByVal value As Double)
                _x = value
                Changed()
            End Set
        End Property
        Public Property Y As Double
            Get
                Return _y
            End Get
            Set(ByVal value As Double)
                _y = value
                Changed()
            End Set
        End Property
    End Class

    ''' <summary>Text drawn beside a point (a series' DataLabel) or at a coordinate (a chart label).</summary>
    Public Class Label
        Inherits ChartPart
        ''' <summary>
        ''' Like the axis properties, these setters do not call Changed, so a new Text, Offset,
        ''' Compass or Visible value shows only at the next repaint, unlike the library, which
        ''' redraws on such a change.
        ''' </summary>
        Public Property Compass As LabelCompassEnum = LabelCompassEnum.Auto
        Public Property Offset As Integer
        Public Property Text As String = ""
        Public Property Visible As Boolean
        Public Property AttachMethod As AttachMethodEnum = AttachMethodEnum.Coordinate
        Public ReadOnly Property Style As New TextStyle
        Public ReadOnly Property AttachMethodData As AttachData
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
            AttachMethodData = New AttachData(owner)
        End Sub

        ''' <summary>Draws the text on the side of (x, y) that Compass names, Offset pixels away.</summary>
        Friend Sub Draw(ByVal g As Graphics, ByVal text As String, ByVal x As Single, ByVal y As Single, ByVal fallbackFont As Font)
            If String.IsNullOrEmpty(text) Then Return
            Dim f As Font = If(Style.Font, fallbackFont)
            Dim sz As SizeF = g.MeasureString(text, f)
            Dim off As Single = Offset
            Dim px As Single = x - sz.Width / 2, py As Single = y - sz.Height / 2
            Select Case Compass
                ' Auto is drawn above the point in this stub, unlike the library, where Auto lets
                ' the chart choose the side itself.
                Case LabelCompassEnum.North, LabelCompassEnum.Auto, LabelCompassEnum.Orthogonal
                    py = y - sz.Height - off
                Case LabelCompassEnum.South
                    py = y + off
                Case LabelCompassEnum.East
                    px = x + off
                Case LabelCompassEnum.West
                    px = x - sz.Width - off
                Case LabelCompassEnum.NorthEast
                    px = x + off : py = y - sz.Height - off
                Case LabelCompassEnum.NorthWest
                    px = x - sz.Width - off : py = y - sz.Height - off
                Case LabelCompassEnum.SouthEast
                    px = x + off : py = y + off
                Case LabelCompassEnum.SouthWest
                    px = x - sz.Width - off : py = y + off
            End Select
            Dim r As New RectangleF(px, py, sz.Width, sz.Height)
            If Style.BackColor.A > 0 Then
                Using b As New SolidBrush(Style.BackColor)
                    g.FillRectangle(b, r)
                End Using
            End If
            If Style.Border.BorderStyle = BorderStyleEnum.Solid Then g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
            Using b As New SolidBrush(Style.ForeColor)
                g.DrawString(text, f, b, px, py)
            End Using
        End Sub
    End Class

    Public Class LabelsCollection
        Inherits ChartPart
        Friend ReadOnly Items As New List(Of Label)
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
        End Sub
        Public Function AddNewLabel() As Label
            Dim l As New Label(Owner)
            Items.Add(l)
            Changed()
            Return l
        End Function
        Default Public ReadOnly Property Item(ByVal index As Integer) As Label
            Get
                Return Items(index)
            End Get
        End Property
    End Class

    Public Class ChartLabels
        Public ReadOnly Property LabelsCollection As LabelsCollection
        Friend Sub New(ByVal owner As C1Chart)
            LabelsCollection = New LabelsCollection(owner)
        End Sub
    End Class

    ''' <summary>The X or Y values of one series, in the order they were added.</summary>
    Public Class ChartDataArray
        Inherits ChartPart
        Friend ReadOnly Values As New List(Of Object)
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
        End Sub
        Public Sub Add(ByVal value As Object)
            Values.Add(value)
            Changed()
        End Sub
        Friend ReadOnly Property Count As Integer
            Get
                Return Values.Count
            End Get
        End Property
        ''' <summary>The value at index as a number: a value that is not numeric counts as its index (X) or 0 (Y).</summary>
        Friend Function NumberAt(ByVal index As Integer, ByVal fallback As Double) As Double
            If index >= Values.Count Then Return fallback
            Dim v As Object = Values(index)
            If v IsNot Nothing AndAlso IsNumeric(v) Then Return CDbl(v)
            Return fallback
        End Function
    End Class

    Public Class ChartDataSeries
        Inherits ChartPart
        Public Property Label As String = ""
        Public ReadOnly Property X As ChartDataArray
        Public ReadOnly Property Y As ChartDataArray
        Public ReadOnly Property LineStyle As New LineStyleInfo
        Public ReadOnly Property DataLabel As Label
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
            X = New ChartDataArray(owner)
            Y = New ChartDataArray(owner)
            DataLabel = New Label(owner)
        End Sub
    End Class

    Public Class ChartDataSeriesCollection
        Inherits ChartPart
        Friend ReadOnly Items As New List(Of ChartDataSeries)
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
        End Sub
        Public Function AddNewSeries() As ChartDataSeries
            Dim s As New ChartDataSeries(Owner)
            Items.Add(s)
            Changed()
            Return s
        End Function
        Public Sub Clear()
            Items.Clear()
            Changed()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    Public Class ChartData
        Public ReadOnly Property SeriesList As ChartDataSeriesCollection
        Friend Sub New(ByVal owner As C1Chart)
            SeriesList = New ChartDataSeriesCollection(owner)
        End Sub
    End Class

    Public Class PieInfo
        Public Property OtherOffset As Integer
    End Class

    Public Class ChartGroup
        Inherits ChartPart
        Private _chartType As Chart2DTypeEnum = Chart2DTypeEnum.XYPlot
        Public ReadOnly Property ChartData As ChartData
        Public ReadOnly Property Pie As New PieInfo
        Friend Sub New(ByVal owner As C1Chart)
            MyBase.New(owner)
            ChartData = New ChartData(owner)
        End Sub
        Public Property ChartType As Chart2DTypeEnum
            Get
                Return _chartType
            End Get
            Set(ByVal value As Chart2DTypeEnum)
                _chartType = value
                Changed()
            End Set
        End Property

        ''' <summary>Where point pointIndex of series seriesIndex is drawn now (for a pie, the whole pie); Empty when it is not drawn.</summary>
        Public Function DataIndexToRect(ByVal seriesIndex As Integer, ByVal pointIndex As Integer) As Rectangle
            Owner.DoLayout(Owner.ClientSize)
            Dim r As RectangleF
            If Owner.Shapes.TryGetValue(New Point(seriesIndex, pointIndex), r) Then Return Rectangle.Round(r)
            Return Rectangle.Empty
        End Function

        ''' <summary>
        ''' Finds the drawn point nearest to (x, y): its series, index and distance in pixels (0 when
        ''' (x, y) lies on it). XCoord measures across only; a pie always measures to its edge.
        ''' False when nothing is drawn.
        ''' </summary>
        Public Function CoordToDataIndex(ByVal x As Integer, ByVal y As Integer, ByVal focus As CoordinateFocusEnum, ByRef seriesIndex As Integer, ByRef pointIndex As Integer, ByRef distance As Integer) As Boolean
            Owner.DoLayout(Owner.ClientSize)
            Dim best As Double = Double.MaxValue
            For Each kv In Owner.Shapes
                Dim r As RectangleF = kv.Value
                Dim d As Double
                If ChartType = Chart2DTypeEnum.Pie Then
                    Dim cx As Double = r.X + r.Width / 2, cy As Double = r.Y + r.Height / 2
                    d = Math.Max(0, Math.Sqrt((x - cx) ^ 2 + (y - cy) ^ 2) - r.Width / 2)
                    If d = 0 AndAlso Not Owner.InSlice(kv.Key, x, y) Then Continue For
                Else
                    Dim dx As Double = Math.Max(0, Math.Max(r.Left - x, x - r.Right))
                    Dim dy As Double = Math.Max(0, Math.Max(r.Top - y, y - r.Bottom))
                    d = If(focus = CoordinateFocusEnum.XCoord, dx, If(focus = CoordinateFocusEnum.YCoord, dy, Math.Sqrt(dx * dx + dy * dy)))
                End If
                If d < best Then
                    best = d
                    seriesIndex = kv.Key.X
                    pointIndex = kv.Key.Y
                End If
            Next
            If best = Double.MaxValue Then
                ' Nothing is drawn: every coordinate is as far as can be from a point.
                distance = Integer.MaxValue
                Return False
            End If
            distance = CInt(Math.Round(best))
            Return True
        End Function
    End Class

    Public Class ChartGroupsCollection
        Friend ReadOnly Items As New List(Of ChartGroup)
        Default Public ReadOnly Property Item(ByVal index As Integer) As ChartGroup
            Get
                Return Items(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    Public Class C1Chart
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private Shared ReadOnly Palette As Color() = {Color.SteelBlue, Color.IndianRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.Chocolate, Color.CadetBlue, Color.OliveDrab}

        Public ReadOnly Property ChartGroups As New ChartGroupsCollection
        Public ReadOnly Property ChartArea As Area
        Public ReadOnly Property Header As Title
        Public ReadOnly Property Footer As Title
        Public ReadOnly Property Legend As Legend
        Public ReadOnly Property ChartLabels As ChartLabels
        ''' <summary>The designer's saved layout; kept as given.</summary>
        Public Property PropBag As String
        Public Property UsePrintDialog As Boolean = True

        ' Layout at the last size laid out: plot area, and each drawn point keyed (series, index).
        Friend Shapes As New Dictionary(Of Point, RectangleF)
        Private _plot As RectangleF
        Private _xMin, _xMax, _yMin, _yMax As Double
        Private _headerAt, _footerAt As PointF

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
            ' Only one chart group is created here, so ChartGroups.Count is 1 and index 1 throws,
            ' unlike the library, whose chart always has two groups; layout and drawing read group
            ' 0 alone.
            ChartGroups.Items.Add(New ChartGroup(Me))
            ChartArea = New Area(Me)
            Header = New Title(Me)
            Footer = New Title(Me)
            Legend = New Legend(Me)
            ChartLabels = New ChartLabels(Me)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Private ReadOnly Property Series As List(Of ChartDataSeries)
            Get
                Return ChartGroups(0).ChartData.SeriesList.Items
            End Get
        End Property

        Private Function SeriesColor(ByVal i As Integer) As Color
            Dim c As Color = Series(i).LineStyle.Color
            Return If(c.IsEmpty, Palette(i Mod Palette.Length), c)
        End Function

        Private Function TitleFont(ByVal t As Title) As Font
            Return If(t.Style.Font, Font)
        End Function

        ''' <summary>Works out where header, footer, legend, plot and every point go at size sz.</summary>
        Friend Sub DoLayout(ByVal sz As Size)
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
                DoLayout(g, sz)
            End Using
        End Sub

        Private Sub DoLayout(ByVal g As Graphics, ByVal sz As Size)
            Dim top As Single = 5, bottom As Single = sz.Height - 5
            If Header.Visible AndAlso Header.Text <> "" Then
                Dim hs As SizeF = g.MeasureString(Header.Text, TitleFont(Header))
                _headerAt = If(Header.Location.X < 0, New PointF((sz.Width - hs.Width) / 2, top), New PointF(Header.Location.X, Header.Location.Y))
                top = Math.Max(top, _headerAt.Y + hs.Height) + 5
            End If
            If Footer.Visible AndAlso Footer.Text <> "" Then
                Dim fs As SizeF = g.MeasureString(Footer.Text, TitleFont(Footer))
                bottom -= fs.Height + 5
                _footerAt = If(Footer.Location.X < 0, New PointF((sz.Width - fs.Width) / 2, bottom + 5), New PointF(Footer.Location.X, Footer.Location.Y))
            End If
            Dim right As Single = sz.Width - 5
            Legend.Bounds = New Rectangle(CInt(right), CInt(top), 0, 0)
            If Legend.Visible AndAlso Series.Count > 0 Then
                Dim w As Single = 0
                For Each s In Series
                    w = Math.Max(w, g.MeasureString(s.Label, Font).Width)
                Next
                Dim lw As Integer = CInt(w) + 30
                Legend.Bounds = New Rectangle(CInt(right) - lw, CInt(top), lw, CInt(Series.Count * (Font.Height + 4) + 6))
                right = Legend.Bounds.Left - 10
            End If

            Shapes.Clear()
            Dim n As Integer = 0
            For Each s In Series
                n = Math.Max(n, s.Y.Count)
            Next
            Dim group As ChartGroup = ChartGroups(0)
            If group.ChartType = Chart2DTypeEnum.Pie Then
                _plot = New RectangleF(5, top, Math.Max(1, right - 5), Math.Max(1, bottom - top))
                If n = 0 Then Return
                Dim cols As Integer = CInt(Math.Ceiling(Math.Sqrt(n)))
                Dim rows As Integer = CInt(Math.Ceiling(n / cols))
                Dim cw As Single = _plot.Width / cols, ch As Single = _plot.Height / rows
                Dim d As Single = Math.Max(1, Math.Min(cw, ch) - 20)
                For p As Integer = 0 To n - 1
                    Dim r As New RectangleF(_plot.X + (p Mod cols) * cw + (cw - d) / 2, _plot.Y + (p \ cols) * ch + (ch - d) / 2, d, d)
                    For si As Integer = 0 To Series.Count - 1
                        If p < Series(si).Y.Count Then Shapes(New Point(si, p)) = r
                    Next
                Next
                Return
            End If

            ' Axes: room on the left for Y annotations and on the bottom for X annotations.
            Dim leftRoom As Single = 50 + If(ChartArea.AxisY.Text <> "", Font.Height, 0)
            Dim bottomRoom As Single = Font.Height + 8 + If(ChartArea.AxisX.Text <> "", Font.Height, 0)
            If ChartArea.AxisX.AnnotationRotation <> 0 Then
                Dim w As Single = 0
                For Each vl In ChartArea.AxisX.ValueLabels.Items
                    w = Math.Max(w, g.MeasureString(vl.Text, Font).Width)
                Next
                bottomRoom += w
            End If
            If ChartArea.Inverted Then
                Dim t As Single = leftRoom : leftRoom = bottomRoom + 40 : bottomRoom = t - 30
            End If
            _plot = New RectangleF(5 + leftRoom, top, Math.Max(1, right - 5 - leftRoom), Math.Max(1, bottom - top - bottomRoom))

            _xMin = Double.MaxValue : _xMax = Double.MinValue : _yMin = 0 : _yMax = 0
            For Each s In Series
                For p As Integer = 0 To s.Y.Count - 1
                    Dim xv As Double = s.X.NumberAt(p, p), yv As Double = s.Y.NumberAt(p, 0)
                    _xMin = Math.Min(_xMin, xv) : _xMax = Math.Max(_xMax, xv)
                    _yMin = Math.Min(_yMin, yv) : _yMax = Math.Max(_yMax, yv)
                Next
            Next
            If _xMin > _xMax Then _xMin = 0 : _xMax = 1
            If group.ChartType = Chart2DTypeEnum.Bar Then _xMin -= 0.5 : _xMax += 0.5
            If Not Double.IsNaN(ChartArea.AxisX.Min) Then _xMin = ChartArea.AxisX.Min
            If Not ChartArea.AxisX.AutoMax AndAlso Not Double.IsNaN(ChartArea.AxisX.Max) Then _xMax = ChartArea.AxisX.Max
            If _xMax <= _xMin Then _xMax = _xMin + 1
            _yMax = NiceCeiling(_yMax)
            If _yMax <= _yMin Then _yMax = _yMin + 1

            Dim barWidth As Double = 0.8 / Math.Max(1, Series.Count)
            For si As Integer = 0 To Series.Count - 1
                Dim s As ChartDataSeries = Series(si)
                For p As Integer = 0 To s.Y.Count - 1
                    Dim xv As Double = s.X.NumberAt(p, p), yv As Double = s.Y.NumberAt(p, 0)
                    If group.ChartType = Chart2DTypeEnum.Bar Then
                        Dim x0 As Double = xv - 0.4 + si * barWidth
                        Shapes(New Point(si, p)) = ToScreen(x0, Math.Min(0, yv), x0 + barWidth, Math.Max(0, yv))
                    Else
                        Dim c As RectangleF = ToScreen(xv, yv, xv, yv)
                        Shapes(New Point(si, p)) = New RectangleF(c.X - 3, c.Y - 3, 6, 6)
                    End If
                Next
            Next
        End Sub

        Private Shared Function NiceCeiling(ByVal v As Double) As Double
            If v <= 0 Then Return 0
            Dim m As Double = 10 ^ Math.Floor(Math.Log10(v))
            For Each f In {1.0, 2.0, 2.5, 5.0, 10.0}
                If f * m >= v Then Return f * m
            Next
            Return v
        End Function

        ''' <summary>The screen rectangle between data points (x1, y1) and (x2, y2).</summary>
        Private Function ToScreen(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As RectangleF
            Dim fx1 As Double = (x1 - _xMin) / (_xMax - _xMin), fx2 As Double = (x2 - _xMin) / (_xMax - _xMin)
            Dim fy1 As Double = (y1 - _yMin) / (_yMax - _yMin), fy2 As Double = (y2 - _yMin) / (_yMax - _yMin)
            If ChartArea.Inverted Then
                Return RectangleF.FromLTRB(CSng(_plot.Left + fy1 * _plot.Width), CSng(_plot.Bottom - fx2 * _plot.Height), CSng(_plot.Left + fy2 * _plot.Width), CSng(_plot.Bottom - fx1 * _plot.Height))
            End If
            Return RectangleF.FromLTRB(CSng(_plot.Left + fx1 * _plot.Width), CSng(_plot.Bottom - fy2 * _plot.Height), CSng(_plot.Left + fx2 * _plot.Width), CSng(_plot.Bottom - fy1 * _plot.Height))
        End Function

        ''' <summary>Start angle and sweep of series key.X's slice in pie key.Y.</summary>
        Private Function SliceAngles(ByVal key As Point, ByRef start As Single, ByRef sweep As Single) As Boolean
            Dim total As Double = 0, before As Double = 0
            For si As Integer = 0 To Series.Count - 1
                Dim v As Double = Math.Abs(Series(si).Y.NumberAt(key.Y, 0))
                If si < key.X Then before += v
                total += v
            Next
            If total = 0 Then Return False
            start = CSng(before / total * 360 - 90)
            sweep = CSng(Math.Abs(Series(key.X).Y.NumberAt(key.Y, 0)) / total * 360)
            Return True
        End Function

        Friend Function InSlice(ByVal key As Point, ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim start, sweep As Single
            If Not SliceAngles(key, start, sweep) Then Return False
            Dim r As RectangleF = Shapes(key)
            Dim a As Double = Math.Atan2(y - (r.Y + r.Height / 2), x - (r.X + r.Width / 2)) * 180 / Math.PI
            Dim rel As Double = ((a - start) Mod 360 + 360) Mod 360
            Return rel <= sweep
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ' The Paint event goes first, so a handler that moves the header or labels is drawn at once.
            MyBase.OnPaint(e)
            Render(e.Graphics, ClientSize)
        End Sub

        Private Sub Render(ByVal g As Graphics, ByVal sz As Size)
            DoLayout(g, sz)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Using b As New SolidBrush(BackColor)
                g.FillRectangle(b, 0, 0, sz.Width, sz.Height)
            End Using
            If Header.Visible Then DrawTitle(g, Header, _headerAt)
            If Footer.Visible Then DrawTitle(g, Footer, _footerAt)

            Dim group As ChartGroup = ChartGroups(0)
            If group.ChartType = Chart2DTypeEnum.Pie Then
                For Each kv In Shapes
                    Dim start, sweep As Single
                    If SliceAngles(kv.Key, start, sweep) AndAlso sweep > 0 Then
                        Using b As New SolidBrush(SeriesColor(kv.Key.X))
                            g.FillPie(b, kv.Value.X, kv.Value.Y, kv.Value.Width, kv.Value.Height, start, sweep)
                        End Using
                        g.DrawPie(Pens.White, kv.Value.X, kv.Value.Y, kv.Value.Width, kv.Value.Height, start, sweep)
                    End If
                Next
            Else
                DrawAxes(g)
                For si As Integer = 0 To Series.Count - 1
                    Using b As New SolidBrush(SeriesColor(si)), pen As New Pen(SeriesColor(si), 2)
                        Dim last As PointF? = Nothing
                        For p As Integer = 0 To Series(si).Y.Count - 1
                            Dim r As RectangleF = Shapes(New Point(si, p))
                            If group.ChartType = Chart2DTypeEnum.Bar Then
                                g.FillRectangle(b, r)
                            Else
                                Dim c As New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
                                If last.HasValue Then g.DrawLine(pen, last.Value, c)
                                g.FillEllipse(b, r)
                                last = c
                            End If
                        Next
                    End Using
                Next
            End If

            ' Data labels: "#VAL" in the text stands for the point's value.
            For si As Integer = 0 To Series.Count - 1
                Dim s As ChartDataSeries = Series(si)
                If Not s.DataLabel.Visible OrElse s.DataLabel.Text = "" Then Continue For
                For p As Integer = 0 To s.Y.Count - 1
                    Dim r As RectangleF
                    If Not Shapes.TryGetValue(New Point(si, p), r) Then Continue For
                    Dim text As String = s.DataLabel.Text.Replace("#VAL", s.Y.NumberAt(p, 0).ToString("0.##"))
                    Dim ax As Single = r.X + r.Width / 2, ay As Single = If(ChartArea.Inverted, r.Y + r.Height / 2, r.Y)
                    If group.ChartType = Chart2DTypeEnum.Pie Then
                        Dim start, sweep As Single
                        If Not SliceAngles(New Point(si, p), start, sweep) Then Continue For
                        Dim mid As Double = (start + sweep / 2) * Math.PI / 180
                        ax = CSng(r.X + r.Width / 2 + Math.Cos(mid) * r.Width / 3)
                        ay = CSng(r.Y + r.Height / 2 + Math.Sin(mid) * r.Height / 3)
                    ElseIf ChartArea.Inverted Then
                        ax = r.Right
                    End If
                    s.DataLabel.Draw(g, text, ax, ay, Font)
                Next
            Next

            For Each l In ChartLabels.LabelsCollection.Items
                If l.Visible Then l.Draw(g, l.Text, CSng(l.AttachMethodData.X), CSng(l.AttachMethodData.Y), Font)
            Next

            If Legend.Visible AndAlso Series.Count > 0 Then
                Dim lb As Rectangle = Legend.Bounds
                g.DrawRectangle(Pens.Gray, lb)
                For si As Integer = 0 To Series.Count - 1
                    Dim y As Integer = lb.Top + 4 + si * (Font.Height + 4)
                    Using b As New SolidBrush(SeriesColor(si))
                        g.FillRectangle(b, lb.Left + 5, y + 2, 14, Font.Height - 4)
                    End Using
                    g.DrawString(Series(si).Label, Font, Brushes.Black, lb.Left + 24, y)
                Next
            End If
        End Sub

        Private Sub DrawTitle(ByVal g As Graphics, ByVal t As Title, ByVal at As PointF)
            If t.Text = "" Then Return
            Dim f As Font = TitleFont(t)
            Dim r As New RectangleF(at, g.MeasureString(t.Text, f))
            If t.Style.GradientStyle = GradientStyleEnum.Horizontal AndAlso Not t.Style.BackColor2.IsEmpty AndAlso r.Width > 0 Then
                Using b As New LinearGradientBrush(r, t.Style.BackColor, t.Style.BackColor2, LinearGradientMode.Horizontal)
                    g.FillRectangle(b, r)
                End Using
            ElseIf t.Style.BackColor.A > 0 Then
                Using b As New SolidBrush(t.Style.BackColor)
                    g.FillRectangle(b, r)
                End Using
            End If
            Using b As New SolidBrush(t.Style.ForeColor)
                g.DrawString(t.Text, f, b, at)
            End Using
        End Sub

        Private Sub DrawAxes(ByVal g As Graphics)
            Dim ax As Axis = ChartArea.AxisX, ay As Axis = ChartArea.AxisY
            Dim inv As Boolean = ChartArea.Inverted
            Using grid As New Pen(Color.Gainsboro, Math.Max(1, ay.GridMinor.Thickness))
                ' Value axis (Y) ticks: five steps from its minimum to its maximum.
                For i As Integer = 0 To 5
                    Dim v As Double = _yMin + (_yMax - _yMin) * i / 5
                    Dim r As RectangleF = ToScreen(_xMin, v, _xMax, v)
                    Dim text As String = ay.Annotation(v)
                    Dim ts As SizeF = g.MeasureString(text, Font)
                    If inv Then
                        g.DrawLine(grid, r.Left, _plot.Top, r.Left, _plot.Bottom)
                        g.DrawString(text, Font, Brushes.Black, r.Left - ts.Width / 2, _plot.Bottom + 2)
                    Else
                        g.DrawLine(grid, _plot.Left, r.Top, _plot.Right, r.Top)
                        g.DrawString(text, Font, Brushes.Black, _plot.Left - ts.Width - 3, r.Top - ts.Height / 2)
                    End If
                Next
            End Using
            g.DrawLine(Pens.Black, _plot.Left, _plot.Top, _plot.Left, _plot.Bottom)
            g.DrawLine(Pens.Black, _plot.Left, _plot.Bottom, _plot.Right, _plot.Bottom)

            ' Category axis (X): one annotation at each whole value in range.
            For xv As Integer = CInt(Math.Ceiling(_xMin)) To CInt(Math.Floor(_xMax))
                Dim text As String = ax.Annotation(xv)
                If text = "" Then Continue For
                Dim r As RectangleF = ToScreen(xv, _yMin, xv, _yMin)
                Dim ts As SizeF = g.MeasureString(text, Font)
                If inv Then
                    g.DrawString(text, Font, Brushes.Black, _plot.Left - ts.Width - 3, r.Top - ts.Height / 2)
                ElseIf ax.AnnotationRotation <> 0 Then
                    Dim state As Drawing2D.GraphicsState = g.Save()
                    g.TranslateTransform(r.Left, _plot.Bottom + 3)
                    g.RotateTransform(-ax.AnnotationRotation)
                    g.DrawString(text, Font, Brushes.Black, 0, -ts.Height / 2)
                    g.Restore(state)
                Else
                    g.DrawString(text, Font, Brushes.Black, r.Left - ts.Width / 2, _plot.Bottom + 3)
                End If
            Next

            ' Axis titles: X below the plot (left of it when inverted), Y beside it (below when inverted).
            Dim xTitle As String = If(inv, ay.Text, ax.Text), yTitle As String = If(inv, ax.Text, ay.Text)
            If xTitle <> "" Then
                Dim ts As SizeF = g.MeasureString(xTitle, Font)
                g.DrawString(xTitle, Font, Brushes.Black, _plot.Left + (_plot.Width - ts.Width) / 2, ClientOrImageBottom(ts))
            End If
            If yTitle <> "" Then
                Dim ts As SizeF = g.MeasureString(yTitle, Font)
                Dim state As Drawing2D.GraphicsState = g.Save()
                g.TranslateTransform(5, _plot.Top + (_plot.Height + ts.Width) / 2)
                g.RotateTransform(-90)
                g.DrawString(yTitle, Font, Brushes.Black, 0, 0)
                g.Restore(state)
            End If
        End Sub

        Private Function ClientOrImageBottom(ByVal ts As SizeF) As Single
            Dim limit As Single = If(Footer.Visible AndAlso Footer.Text <> "", _footerAt.Y, _plot.Bottom + 1000)
            Return Math.Min(_plot.Bottom + Font.Height + 6, limit - ts.Height)
        End Function

        ''' <summary>The chart drawn at its current size.</summary>
        Public Function GetImage() As Image
            Dim bmp As New Bitmap(Math.Max(1, ClientSize.Width), Math.Max(1, ClientSize.Height))
            Using g As Graphics = Graphics.FromImage(bmp)
                Render(g, bmp.Size)
            End Using
            Return bmp
        End Function

        ''' <summary>Draws the chart at size sz and saves it to fileName in format.</summary>
        Public Sub SaveImage(ByVal fileName As String, ByVal format As ImageFormat, ByVal sz As Size)
            Using bmp As New Bitmap(Math.Max(1, sz.Width), Math.Max(1, sz.Height))
                Using g As Graphics = Graphics.FromImage(bmp)
                    Render(g, bmp.Size)
                End Using
                bmp.Save(fileName, format)
            End Using
            DoLayout(ClientSize)
        End Sub

        ''' <summary>Prints the chart into bounds on one page, scaled to fit and keeping its shape.</summary>
        Public Sub PrintChart(ByVal scale As PrintScaleEnum, ByVal bounds As Rectangle, ByVal pageSettings As PageSettings)
            Using img As Image = GetImage(), doc As New PrintDocument()
                If pageSettings IsNot Nothing Then doc.DefaultPageSettings = pageSettings
                AddHandler doc.PrintPage,
                    Sub(sender As Object, e As PrintPageEventArgs)
                        Dim f As Double = Math.Min(bounds.Width / img.Width, bounds.Height / img.Height)
                        e.Graphics.DrawImage(img, bounds.X, bounds.Y, CInt(img.Width * f), CInt(img.Height * f))
                    End Sub
                If UsePrintDialog Then
                    Using dlg As New PrintDialog With {.Document = doc}
                        If dlg.ShowDialog() <> DialogResult.OK Then Return
                    End Using
                End If
                doc.Print()
            End Using
        End Sub
    End Class
End Namespace

