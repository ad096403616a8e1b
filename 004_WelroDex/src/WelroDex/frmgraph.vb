' Draws one of several count reports from a late-bound data object into a C1 chart, choosing the
' report from WhichReport. Callers set DataList, WhichReport and the form caption before the form
' loads. On load the header is styled and the chart type applied, then one loader clears every
' series and rebuilds the chart from DataList, reading its members by names taken from the string
' table. The Paint handler then centres header and footer and, for pies, moves the key labels. The
' mblnRepaint flag makes that layout run once per arming, and Repaint or DisablePaint re-arms it.
Imports C1.Win.C1Chart
Imports WelroDex.StringResources2

Namespace WelroDex
Public Class frmgraph
  ''' <summary>
  ''' Late-bound source for every loader. Members are read with CallByName, using names from the
  ''' string table, and entries are read through its default indexer by key string, so its shape
  ''' must match the chosen report.
  ''' </summary>
  Public DataList As Object

  ''' <summary>
  ''' Values start at 1, so a WhichReport left at its default of 0, or any value not listed, reaches
  ''' the Case Else in Load and throws.
  ''' </summary>
  Public Enum eReportList
    GenderReport = 1
    EmploymentBasisReport = 2
    LocationReport = 3
    TenureReport = 4
    AgeBands = 5
    EntryAndExit = 6            'This is entry and exit counts
  End Enum
  ''' <summary>
  ''' Must be set before the form loads, because Load reads it once to pick the loader.
  ''' </summary>
  Public WhichReport As eReportList
  ''' <summary>
  ''' Load sets this back to empty before SetHeader reads it. The footer branches in SetHeader and
  ''' Paint act only when it is non-empty at the time they run.
  ''' </summary>
  Public Footertext As String = ""

  ''' <summary>
  ''' Arms one pass of the Paint layout. It starts True so the first paint lays out the chart, and
  ''' the handler clears it so later paints return at once.
  ''' </summary>
  Private mblnRepaint As Boolean = True
  ''' <summary>
  ''' Defaults to Pie and is applied to chart group 0 by SetHeader. The tenure, age and entry/exit
  ''' branches of Load switch it to Bar after loading.
  ''' </summary>
  Public ChartStyle As C1.Win.C1Chart.Chart2DTypeEnum = Chart2DTypeEnum.Pie
  Private mUtils As New Utils()

  ''' <summary>
  ''' Inverse view of mblnRepaint. Setting it False re-arms one layout pass on the next paint, and
  ''' setting it True suppresses that pass.
  ''' </summary>
  Public Property DisablePaint() As Boolean
    Get
      Return Not mblnRepaint
    End Get
    Set(ByVal Value As Boolean)
      mblnRepaint = Not Value
    End Set
  End Property

  ''' <summary>
  ''' Order matters: styling runs first and applies the default ChartStyle, then the loader builds
  ''' the series. The bar reports reassign the chart type afterwards, because SetHeader has already
  ''' applied the pie default.
  ''' </summary>
  Private Sub frmgraph_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Footertext = ""
    SetHeader()
    Select Case WhichReport
      Case Is = eReportList.GenderReport
        LoadChartGender()
      Case Is = eReportList.EmploymentBasisReport
        LoadEmpBasis()
      Case Is = eReportList.LocationReport
        LoadLocationCounts()
      Case Is = eReportList.TenureReport
        LoadTenureCounts()
        ChartStyle = C1.Win.C1Chart.Chart2DTypeEnum.Bar
        c1Chart1.ChartGroups(0).ChartType = ChartStyle
      Case Is = eReportList.AgeBands
        LoadAgeCounts()
        ChartStyle = C1.Win.C1Chart.Chart2DTypeEnum.Bar
        c1Chart1.ChartGroups(0).ChartType = ChartStyle
      Case Is = eReportList.EntryAndExit
        LoadEntryAndExitCounts()
        ChartStyle = C1.Win.C1Chart.Chart2DTypeEnum.Bar
        c1Chart1.ChartGroups(0).ChartType = ChartStyle
      Case Else
        ' Reached for any WhichReport value not handled above, so the form cannot load without a
        ' known report.
        Throw New Exception("Need to add in a graph type before you can view the data")
    End Select
  End Sub

  ''' <summary>
  ''' Sets fonts, colours and the header gradient from the current skin theme, creating a new theme
  ''' object for each lookup. The header location set here is provisional, because the Paint handler
  ''' recentres it.
  ''' </summary>
  Private Sub SetHeader()
    c1Chart1.Font = New Font("Verdana", 10)
    c1Chart1.BackColor = SystemColors.ControlLightLight

    ' chart header
    c1Chart1.Header.Location = New Point(500, 20)
    c1Chart1.Header.Text = Me.Text
    ' The gradient runs horizontally from the theme's form title back colour to its form body back
    ' colour.
    c1Chart1.Header.Style.BackColor = CType(Helpers2.SkinModule.CreateTheme(), clsSkin2.clTheme).FormTitle.BackColor.Value
    c1Chart1.Header.Style.BackColor2 = CType(Helpers2.SkinModule.CreateTheme(), clsSkin2.clTheme).FormBody.BackColor.Value
    c1Chart1.Header.Style.GradientStyle = C1.Win.C1Chart.GradientStyleEnum.Horizontal

    ' chart footer
    If Footertext <> "" Then
      c1Chart1.Footer.Text = Footertext
      c1Chart1.Footer.Style.Font = New Font("Verdana", 10, FontStyle.Italic)
    End If

    c1Chart1.Header.Style.Font = New Font("Verdana", 16, FontStyle.Italic)
    c1Chart1.Header.Style.ForeColor = Color.Blue
    ' This overwrites the blue set just before, so the header text takes the theme's body fore
    ' colour.
    c1Chart1.Header.Style.ForeColor = CType(Helpers2.SkinModule.CreateTheme(), clsSkin2.clTheme).FormBody.ForeColor.Value

    c1Chart1.ChartGroups(0).ChartType = ChartStyle
    ' The pie setting only matters when group 0 is drawn as a pie, but it is set for every report.
    c1Chart1.ChartGroups(0).Pie.OtherOffset = 20
  End Sub

  ''' <summary>
  ''' Appends one free chart label for each entry of a collection read from DataList, with the
  ''' entry's text. Nothing is cleared first, so each call adds more labels. The labels are
  ''' coordinate-attached with no position of their own; PositionPieLabels later moves them by their
  ''' index in the labels collection.
  ''' </summary>
  Private Sub AddKeyLabels()
    Dim intIndex2 As Integer

    For intIndex2 = 0 To CallByName(CallByName(DataList, StringTable.GetMessageText(517308), CallType.Get), StringTable.GetMessageText(29330), CallType.Get) - 1
      Dim c1Label As C1.Win.C1Chart.Label = Nothing
      c1Label = CType(c1Chart1.ChartLabels.LabelsCollection.AddNewLabel, C1.Win.C1Chart.Label)

      c1Label.AttachMethod = AttachMethodEnum.Coordinate
      c1Label.Compass = C1.Win.C1Chart.LabelCompassEnum.South
      c1Label.Style.BackColor = Color.Transparent
      c1Label.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Empty
      c1Label.Text = "" + CallByName(DataList, StringTable.GetMessageText(517308), CallType.Get, intIndex2)
      c1Label.Offset = 0
      c1Label.Visible = True
    Next
  End Sub

  ''' <summary>
  ''' Re-arms the layout flag and runs the Paint handler at once. The handler ignores its sender and
  ''' event arguments, so passing Nothing is enough.
  ''' </summary>
  Public Sub Repaint()
    mblnRepaint = True
    c1Chart1_Paint(Nothing, Nothing)
  End Sub

  ''' <summary>
  ''' Centres the header, and the footer when there is footer text, in the width left of the legend,
  ''' with x = (legend X - text width) \ 2 and y = 20. For example, a legend at X 600 and a header
  ''' 200 wide put the header at x 200. Both use integer division, so an odd remainder is dropped.
  ''' </summary>
  Private Sub c1Chart1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles c1Chart1.Paint
    If Not mblnRepaint Then
      Return
    End If
    ' The flag is cleared before the header and footer are moved, so any paint raised by that work
    ' returns early until Repaint or DisablePaint re-arms it.
    mblnRepaint = False

    Dim sz As Size = mUtils.Textwidth(c1Chart1, c1Chart1.Header.Text)
    c1Chart1.Header.Location = New Point((c1Chart1.Legend.Location.X - sz.Width) \ 2, 20)

    If Footertext <> "" Then
      sz = mUtils.Textwidth(c1Chart1, c1Chart1.Footer.Text)
      c1Chart1.Footer.Location = New Point((c1Chart1.Legend.Location.X - sz.Width) \ 2, 20)
    End If

    ' Label positions are only computed for pie charts; the bar reports rely on each series' own
    ' data labels.
    If c1Chart1.ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Pie Then
      PositionPieLabels()
    End If
  End Sub

  ''' <summary>
  ''' Works out where the key label for data point index should go. It takes that point's rectangle
  ''' in series 0, and if that rectangle sits at the origin, it tries each series in turn. It then
  ''' steps down from the rectangle's corner in 10-pixel steps until CoordToDataIndex reports a
  ''' non-zero distance, moves back up by that distance and then 5 pixels down. For example,
  ''' starting at y 40 with distance 0 at 40 and 50 and 7 at 60 gives y 60 - 7 + 5 = 58. Any
  ''' exception yields Point(0, 0).
  ''' </summary>
  Private Function GetLabelPoint(ByVal index As Integer) As Point
    Dim r As Rectangle
    Dim rNext As Rectangle
    Dim i As Integer
    Dim Pt As Point
    Dim intSeries As Integer
    Dim intPoint As Integer
    Dim intDistance As Integer

    Try
      r = c1Chart1.ChartGroups(0).DataIndexToRect(0, index)
      ' A rectangle at the origin is taken to mean the point has no drawn position in series 0.
      If r.X = 0 And r.Y = 0 Then
        Try
          For i = 0 To c1Chart1.ChartGroups(0).ChartData.SeriesList.Count - 1    ' should get the maximum number of series
            rNext = c1Chart1.ChartGroups(0).DataIndexToRect(i, index)
            If rNext.X <> 0 Or rNext.Y <> 0 Then Exit For
          Next
          ' If no series gives a non-origin rectangle, the last one tried is used. With no series
          ' at all, rNext stays an empty rectangle at the origin.
          r = rNext
        Catch ex As Exception
        End Try
      End If

      Pt = r.Location
      Do
        intSeries = 0
        intPoint = 0
        intDistance = 0
        ' The X-coordinate focus makes the search match on horizontal position. Any exception
        ' raised here is caught by the outer handler, which returns the origin point.
        c1Chart1.ChartGroups(0).CoordToDataIndex(Pt.X, Pt.Y, CoordinateFocusEnum.XCoord, intSeries, intPoint, intDistance)
        If intDistance <> 0 Then Exit Do
        Pt.Offset(0, 10)
      Loop
      Pt.Offset(0, -intDistance)
      Pt.Offset(0, 5)
    Catch ex As Exception
      Pt = New Point()
    End Try

    Return Pt
  End Function

  ''' <summary>
  ''' Moves each key label to the point GetLabelPoint finds for the data index of the same number.
  ''' The loop bound is Count + 1 - 1, so the loop runs from 0 to Count inclusive. Failures for a
  ''' single label, such as an index with no label, are swallowed, so that label keeps its old
  ''' position.
  ''' </summary>
  Private Sub PositionPieLabels()
    Dim intIndex As Integer
    Dim Pnt As Point

    ' Paint clears mblnRepaint before calling this, so on that path the body always runs.
    If Not mblnRepaint Then
      For intIndex = 0 To CallByName(DataList, StringTable.GetMessageText(29330), CallType.Get) + 1 - 1
        Pnt = GetLabelPoint(intIndex)
        Try
          If Not IsNothing(Pnt) Then
            Dim c1Label As C1.Win.C1Chart.Label = c1Chart1.ChartLabels.LabelsCollection.Item(intIndex)
            c1Label.AttachMethodData.X = Pnt.X
            c1Label.AttachMethodData.Y = Pnt.Y
          End If
        Catch ex As Exception
        End Try
      Next
    End If
  End Sub

  ''' <summary>
  ''' Builds three series, in slot order female, male and unknown, from the gender count object at
  ''' each index. Each point's X is its position, and Y is the matching count. Each series' label
  ''' and colour are reassigned on every pass, so the last item's text and colour are the ones kept.
  ''' The three data labels use different compass directions and offsets so the values do not
  ''' overlap.
  ''' </summary>
  Public Sub LoadAgeCounts()
    Dim FSer As ChartDataSeries
    Dim MSer As ChartDataSeries
    Dim USer As ChartDataSeries
    Dim ser As ChartDataSeries
    Dim xAxisData As C1.Win.C1Chart.Axis
    Dim intIndex As Integer
    Dim objIndex As Object
    Dim objIndex2 As Object
    Dim strAges As String

    c1Chart1.Header.Text = Me.Text

    ' Every chart group is emptied, so series from a previous load never mix with these.
    For intIndex = 0 To c1Chart1.ChartGroups.Count - 1
      c1Chart1.ChartGroups(intIndex).ChartData.SeriesList.Clear()
    Next

    c1Chart1.ChartArea.Inverted = False

    'default series
    FSer = c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
    MSer = c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
    USer = CType(c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries(), C1.Win.C1Chart.ChartDataSeries)

    ' With AxisX.Min at -0.5, a point at X 0 sits half a unit in from the left edge instead of on
    ' the axis.
    c1Chart1.ChartArea.AxisX.Min = -0.5
    c1Chart1.ChartArea.AxisX.Text = StringTable.GetMessageText(517320)
    c1Chart1.ChartArea.AxisX.AutoMax = True
    c1Chart1.ChartArea.AxisY.GridMinor.Thickness = 1
    c1Chart1.ChartArea.AxisY.Text = StringTable.GetMessageText(517356)

    For objIndex = 0 To CallByName(CallByName(DataList, StringTable.GetMessageText(517382), CallType.Get), StringTable.GetMessageText(26208), CallType.Get) - 1
      ser = FSer
      ser.Label = CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).FemaleText
      ser.Y.Add(CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).Females)
      ser.LineStyle.Color = CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).FemaleColor
      ser.X.Add(objIndex)
      With ser.DataLabel
        .Compass = LabelCompassEnum.West
        .Offset = 10
        .Text = StringTable.GetMessageText(517410)
        .Style.BackColor = Color.Transparent
        .Style.Font = New Font(StringTable.GetMessageText(517428), 10, FontStyle.Bold)
        .Style.Border.BorderStyle = BorderStyleEnum.Empty
        .Visible = True
      End With
      ' Setting ser to Nothing only drops the local alias; the series stays in the chart, still
      ' referenced by FSer.
      ser = Nothing

      ser = MSer
      ser.Label = CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).MaleText
      ser.Y.Add(CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).Males)
      ser.LineStyle.Color = CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).MaleColor
      ser.X.Add(objIndex)
      With ser.DataLabel
        .Compass = LabelCompassEnum.North
        .Offset = 10
        .Text = StringTable.GetMessageText(517410)
        .Style.BackColor = Color.Transparent
        .Style.Border.BorderStyle = BorderStyleEnum.Empty
        .Style.Font = New Font(StringTable.GetMessageText(517428), 10, FontStyle.Bold)
        .Visible = True
      End With
      ser = Nothing

      ser = USer
      ser.Label = CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).UnknownText
      ser.Y.Add(CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).Unknown)
      ser.LineStyle.Color = CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).UnknownColor
      ser.X.Add(objIndex)
      With ser.DataLabel
        .Compass = LabelCompassEnum.West
        .Offset = -10
        .Text = StringTable.GetMessageText(517410)
        .Style.BackColor = Color.Transparent
        .Style.Font = New Font(StringTable.GetMessageText(517428), 10, FontStyle.Bold)
        .Style.Border.BorderStyle = BorderStyleEnum.Empty
        .Visible = True
      End With
      ser = Nothing
    Next

    ' this is for the x-axis
    xAxisData = c1Chart1.ChartArea.AxisX
    xAxisData.ValueLabels.Clear()
    ' Maps positions 0..n-1 to the key strings so the X axis shows category names. The AnnoMethod
    ' line below makes the axis use these value labels instead of numbers.
    For objIndex2 = 0 To CallByName(CallByName(DataList, StringTable.GetMessageText(517382), CallType.Get), StringTable.GetMessageText(29330), CallType.Get) - 1
      strAges = CStr(CallByName(DataList, StringTable.GetMessageText(517382), CallType.Get, objIndex2))
      xAxisData.ValueLabels.Add(objIndex2, strAges)
    Next
    xAxisData.AnnoMethod = AnnotationMethodEnum.ValueLabels

    c1Chart1.Legend.Visible = True
  End Sub

  ''' <summary>
  ''' Reuses the gender count items with two series. The first series charts the Females counts and
  ''' the second the Males counts, both under fixed labels from the string table. X is each item's
  ''' position and the axis shows the key strings. The second series' data label sets no font, so it
  ''' keeps the chart default.
  ''' </summary>
  Public Sub LoadEntryAndExitCounts()
    Dim FSer As ChartDataSeries
    Dim MSer As ChartDataSeries
    Dim ser As ChartDataSeries
    Dim xAxisData As C1.Win.C1Chart.Axis
    Dim intIndex As Integer
    Dim objIndex As Object
    Dim objIndex2 As Object
    Dim strKey As String

    c1Chart1.Header.Text = Me.Text

    For intIndex = 0 To c1Chart1.ChartGroups.Count - 1
      c1Chart1.ChartGroups(intIndex).ChartData.SeriesList.Clear()
    Next

    c1Chart1.ChartArea.Inverted = False

    FSer = c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
    MSer = CType(c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries(), C1.Win.C1Chart.ChartDataSeries)

    c1Chart1.ChartArea.AxisX.Min = -0.5
    c1Chart1.ChartArea.AxisX.Text = StringTable.GetMessageText(517448)
    c1Chart1.ChartArea.AxisX.AutoMax = True
    c1Chart1.ChartArea.AxisY.GridMinor.Thickness = 1
    c1Chart1.ChartArea.AxisY.Text = StringTable.GetMessageText(517356)

    For objIndex = 0 To CallByName(CallByName(DataList, StringTable.GetMessageText(517382), CallType.Get), StringTable.GetMessageText(26208), CallType.Get) - 1
      ser = FSer
      ser.Label = StringTable.GetMessageText(517482)
      ser.Y.Add(CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).Females)
      ser.LineStyle.Color = CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).FemaleColor
      ser.X.Add(objIndex)
      With ser.DataLabel
        .Compass = LabelCompassEnum.West
        .Offset = 10
        .Text = StringTable.GetMessageText(517410)
        .Style.BackColor = Color.Transparent
        .Style.Font = New Font(StringTable.GetMessageText(517428), 10, FontStyle.Bold)
        .Style.Border.BorderStyle = BorderStyleEnum.Empty
        .Visible = True
      End With
      ser = Nothing

      ser = MSer
      ser.Label = StringTable.GetMessageText(29676)
      ser.Y.Add(CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).Males)
      ser.LineStyle.Color = CType(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex), hrModule.clGenderCount).MaleColor
      ser.X.Add(objIndex)
      With ser.DataLabel
        .Compass = LabelCompassEnum.West
        .Offset = -10
        .Text = StringTable.GetMessageText(517410)
        .Style.BackColor = Color.Transparent
        .Style.Border.BorderStyle = BorderStyleEnum.Empty
        .Visible = True
      End With
      ser = Nothing
    Next

    ' this is for the x-axis
    xAxisData = c1Chart1.ChartArea.AxisX
    xAxisData.ValueLabels.Clear()
    For objIndex2 = 0 To CallByName(CallByName(DataList, StringTable.GetMessageText(517382), CallType.Get), StringTable.GetMessageText(29330), CallType.Get) - 1
      strKey = CStr(CallByName(DataList, StringTable.GetMessageText(517382), CallType.Get, objIndex2))
      xAxisData.ValueLabels.Add(objIndex2, strKey)
    Next
    xAxisData.AnnoMethod = AnnotationMethodEnum.ValueLabels

    c1Chart1.Legend.Visible = True
  End Sub

  ''' <summary>
  ''' Builds one series whose X values are taken straight from the key collection and whose Y values
  ''' come from the indexed values. It sets no value labels of its own. Inverted = True swaps the
  ''' axes' roles for this report, and the other loaders set it back to False.
  ''' </summary>
  Public Sub LoadTenureCounts()
    Dim ser As ChartDataSeries
    Dim CurrentSeries As ChartDataSeries
    Dim intIndex As Integer
    Dim objIndex As Object

    c1Chart1.Header.Text = Me.Text

    For intIndex = 0 To c1Chart1.ChartGroups.Count - 1
      c1Chart1.ChartGroups(intIndex).ChartData.SeriesList.Clear()
    Next

    c1Chart1.ChartArea.Inverted = True

    'default series
    ser = c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
    ser.Label = StringTable.GetMessageText(517496)

    c1Chart1.ChartArea.AxisX.Min = -0.5
    c1Chart1.ChartArea.AxisX.Text = StringTable.GetMessageText(517530)
    c1Chart1.ChartArea.AxisX.AutoMax = True
    c1Chart1.ChartArea.AxisY.GridMinor.Thickness = 1
    c1Chart1.ChartArea.AxisY.Text = StringTable.GetMessageText(517356)

    For objIndex = 0 To CallByName(CallByName(DataList, StringTable.GetMessageText(517382), CallType.Get), StringTable.GetMessageText(26208), CallType.Get) - 1
      CurrentSeries = ser
      CurrentSeries.LineStyle.Color = Color.LightBlue
      ' Y is added without conversion, so each indexed value must be something the chart series
      ' can accept.
      CurrentSeries.Y.Add(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, objIndex))
      CurrentSeries.X.Add(CallByName(DataList, StringTable.GetMessageText(517382), CallType.Get, objIndex))
      With ser.DataLabel
        .Compass = LabelCompassEnum.West
        .Offset = -20
        .Text = StringTable.GetMessageText(517410)
        .Style.BackColor = Color.Transparent
        .Style.Border.BorderStyle = BorderStyleEnum.Empty
        .Style.Font = New Font(StringTable.GetMessageText(517428), 10, FontStyle.Bold)
        .Visible = True
      End With
      CurrentSeries = Nothing
    Next

    c1Chart1.Legend.Visible = True
  End Sub

  ''' <summary>
  ''' Makes two passes over a two-level data set. The first pass walks the top-level keys in the
  ''' order DataList lists them, reads each key's SortedList of sub-key counts, and creates a series
  ''' the first time each sub-key appears. The second pass walks the sub-keys in sorted order and
  ''' adds one point per top-level key, with X as that key's position. For example, with keys A =
  ''' {p:3, q:1} and B = {q:4}, series p gets (0,3) and (1,0), and series q gets (0,1) and (1,4).
  ''' </summary>
  Public Sub LoadLocationCounts()
    Dim lstKeys As List(Of String)
    Dim seriesList As SortedList
    Dim lstColours As List(Of String)
    Dim intIndex As Integer
    Dim objIndex As Object
    Dim strKey As String
    Dim subList As SortedList
    Dim intIndex2 As Integer
    Dim strSubKey As String
    Dim ser As ChartDataSeries
    Dim intPoint As Integer
    Dim intValue As Integer
    Dim strLabel As String

    c1Chart1.Header.Text = Me.Text

    For intIndex = 0 To c1Chart1.ChartGroups.Count - 1
      c1Chart1.ChartGroups(intIndex).ChartData.SeriesList.Clear()
    Next

    lstKeys = New List(Of String)()
    seriesList = New SortedList()
    ' The palette size comes from a member of DataList's first indexed item. lstColours is then
    ' indexed by a sub-key's position within its own sub-list, so it needs at least as many
    ' entries as the longest sub-list.
    lstColours = hrModule.ListOfColors(CInt(CallByName(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, 0), StringTable.GetMessageText(26208), CallType.Get)))

    For objIndex = 0 To CallByName(CallByName(DataList, StringTable.GetMessageText(517308), CallType.Get), StringTable.GetMessageText(29330), CallType.Get) - 1
      strKey = CStr(CallByName(DataList, StringTable.GetMessageText(517308), CallType.Get, objIndex))
      lstKeys.Add(strKey)

      subList = CType(DataList(strKey), SortedList)
      For intIndex2 = 0 To subList.Keys.Count - 1
        strSubKey = CStr(subList.Keys(intIndex2))

        If Not seriesList.Contains(strSubKey) Then
          ser = CType(c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries, C1.Win.C1Chart.ChartDataSeries)
          seriesList.Add(strSubKey, ser)
          ser.Label = strSubKey
          ' The colour is fixed when the series is created, so it follows the sub-key's position
          ' in the first sub-list that contains it.
          ser.LineStyle.Color = ColorTranslator.FromHtml(lstColours(intIndex2))
        End If
      Next
    Next

    For Each objKey As Object In seriesList.Keys
      ser = CType(seriesList(objKey), ChartDataSeries)
      intPoint = 0
      For Each strItem As String In lstKeys
        ser.Label = CStr(objKey)
        ' A SortedList returns Nothing for a missing key, and CInt(Nothing) is 0, so a top-level
        ' key without this sub-key still gets a point, with value 0.
        intValue = CInt(DataList(strItem)(objKey))
        ser.X.Add(intPoint)
        ser.Y.Add(intValue)
        With ser.DataLabel
          .Compass = LabelCompassEnum.Orthogonal
          .Offset = -2
          strLabel = Strings.Left(CStr(objKey), If(InStr(CStr(objKey), StringTable.GetMessageText(4832), CompareMethod.Binary) <= 0, Len(objKey), InStr(CStr(objKey), StringTable.GetMessageText(4832), CompareMethod.Binary)))
          If Len(strLabel) < 5 Then
            strLabel = CStr(objKey)
          End If
          strLabel = CStr(objKey)
          ' The data label text is a string-table prefix followed by strLabel.
          .Text = StringTable.GetMessageText(517562) & strLabel
          .Style.BackColor = Color.Transparent
          .Style.Font = New Font(StringTable.GetMessageText(517428), 10, FontStyle.Bold)
          .Style.Border.BorderStyle = BorderStyleEnum.Empty
          .Visible = True
        End With
        intPoint += 1
      Next
    Next

    ' Adds one free label per top-level key, which Paint later moves under the matching pie point.
    AddKeyLabels()
    c1Chart1.Legend.Visible = True
  End Sub

  ''' <summary>
  ''' Uses the same two-pass build as LoadLocationCounts, but values are Doubles and colours are
  ''' fixed. Sub-keys matching two string-table entries get pink and light blue, and any other
  ''' sub-key gets green-yellow. Unlike the other loaders, it does not set the header text.
  ''' </summary>
  Public Sub LoadSeries()
    Dim lstKeys As List(Of String)
    Dim seriesList As SortedList
    Dim intIndex As Integer
    Dim objIndex As Object
    Dim strKey As String
    Dim subList As SortedList
    Dim intIndex2 As Integer
    Dim strSubKey As String
    Dim ser As ChartDataSeries
    Dim intPoint As Integer
    Dim dblValue As Double

    For intIndex = 0 To c1Chart1.ChartGroups.Count - 1
      c1Chart1.ChartGroups(intIndex).ChartData.SeriesList.Clear()
    Next

    lstKeys = New List(Of String)()
    seriesList = New SortedList()

    For objIndex = 0 To CallByName(CallByName(DataList, StringTable.GetMessageText(517308), CallType.Get), StringTable.GetMessageText(29330), CallType.Get) - 1
      strKey = CStr(CallByName(DataList, StringTable.GetMessageText(517308), CallType.Get, objIndex))
      lstKeys.Add(strKey)

      subList = CType(DataList(strKey), SortedList)
      For intIndex2 = 0 To subList.Keys.Count - 1
        strSubKey = CStr(subList.Keys(intIndex2))

        If Not seriesList.Contains(strSubKey) Then
          ser = CType(c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries, C1.Win.C1Chart.ChartDataSeries)
          seriesList.Add(strSubKey, ser)

          Select Case strSubKey
            Case Is = StringTable.GetMessageText(275606)
              ser.LineStyle.Color = Color.Pink
            Case Is = StringTable.GetMessageText(275622)
              ser.LineStyle.Color = Color.LightBlue
            Case Else
              ser.LineStyle.Color = Color.GreenYellow
          End Select
        End If
      Next
    Next

    For Each objKey As Object In seriesList.Keys
      ser = CType(seriesList(objKey), ChartDataSeries)
      intPoint = 0
      dblValue = 0
      For Each strItem As String In lstKeys
        ser.Label = CStr(objKey)
        ' A missing sub-key gives Nothing, which CDbl turns into 0, so every series has one point
        ' per top-level key.
        dblValue = CDbl(DataList(strItem)(objKey))
        ser.X.Add(intPoint)
        ser.Y.Add(dblValue)
        With ser.DataLabel
          .Compass = LabelCompassEnum.Auto
          .Text = StringTable.GetMessageText(517582)
          .Style.BackColor = Color.Transparent
          .Style.Border.BorderStyle = BorderStyleEnum.Empty
          .Visible = True
        End With
        intPoint += 1
      Next
    Next

    AddKeyLabels()
    c1Chart1.Legend.Visible = True
  End Sub

  ''' <summary>
  ''' Builds the same two-pass series as LoadLocationCounts, with the same palette rule and zero for
  ''' missing sub-keys. It differs only in the data label, which can drop the text after the key's
  ''' last separator.
  ''' </summary>
  Public Sub LoadEmpBasis()
    Dim lstKeys As List(Of String)
    Dim seriesList As SortedList
    Dim lstColours As List(Of String)
    Dim intIndex As Integer
    Dim objIndex As Object
    Dim strKey As String
    Dim subList As SortedList
    Dim intIndex2 As Integer
    Dim strSubKey As String
    Dim ser As ChartDataSeries
    Dim intPoint As Integer
    Dim intValue As Integer
    Dim intLength As Integer

    c1Chart1.Header.Text = Me.Text

    For intIndex = 0 To c1Chart1.ChartGroups.Count - 1
      c1Chart1.ChartGroups(intIndex).ChartData.SeriesList.Clear()
    Next

    lstKeys = New List(Of String)()
    seriesList = New SortedList()
    lstColours = hrModule.ListOfColors(CInt(CallByName(CallByName(DataList, StringTable.GetMessageText(517394), CallType.Get, 0), StringTable.GetMessageText(26208), CallType.Get)))

    For objIndex = 0 To CallByName(CallByName(DataList, StringTable.GetMessageText(517308), CallType.Get), StringTable.GetMessageText(29330), CallType.Get) - 1
      strKey = CStr(CallByName(DataList, StringTable.GetMessageText(517308), CallType.Get, objIndex))
      lstKeys.Add(strKey)

      subList = CType(DataList(strKey), SortedList)
      For intIndex2 = 0 To subList.Keys.Count - 1
        strSubKey = CStr(subList.Keys(intIndex2))

        If Not seriesList.Contains(strSubKey) Then
          ser = CType(c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries, C1.Win.C1Chart.ChartDataSeries)
          seriesList.Add(strSubKey, ser)
          ser.Label = strSubKey
          ser.LineStyle.Color = ColorTranslator.FromHtml(lstColours(intIndex2))
        End If
      Next
    Next

    For Each objKey As Object In seriesList.Keys
      ser = CType(seriesList(objKey), ChartDataSeries)
      intPoint = 0
      For Each strItem As String In lstKeys
        ser.Label = CStr(objKey)
        intValue = CInt(DataList(strItem)(objKey))
        ser.X.Add(intPoint)
        ser.Y.Add(intValue)
        With ser.DataLabel
          .Compass = LabelCompassEnum.Orthogonal
          .Offset = -2
          ' InStrRev is 1-based, so this gives the number of characters before the last separator.
          ' For a 10-character key with separators at positions 4 and 8, it gives 7, and the label
          ' keeps the first 7 characters.
          intLength = InStrRev(CStr(objKey), StringTable.GetMessageText(4832), -1, CompareMethod.Binary) - 1
          ' The full key is kept when there is no separator (the result is -1), when the separator
          ' starts the key (0), or when there is exactly one separator (a split into two parts).
          ' Truncation therefore happens only for keys with two or more separators.
          If intLength <= 0 Then
            intLength = Len(objKey)
          ElseIf Split(CStr(objKey), StringTable.GetMessageText(4832), -1, CompareMethod.Binary).Length = 2 Then
            intLength = Len(objKey)
          End If
          .Text = StringTable.GetMessageText(517562) & objKey.ToString().Substring(0, intLength)
          .Style.BackColor = Color.Transparent
          .Style.Font = New Font(StringTable.GetMessageText(517428), 10, FontStyle.Bold)
          .Style.Border.BorderStyle = BorderStyleEnum.Empty
          .Visible = True
        End With
        intPoint += 1
      Next
    Next

    AddKeyLabels()
    c1Chart1.Legend.Visible = True
  End Sub

  ''' <summary>
  ''' Each top-level key maps to a gender count object that exposes its own Keys and a default
  ''' indexer by sub-key. One series is created per distinct sub-key, and each top-level key adds
  ''' one point to every series, with X as that key's position and Y as the object's count for that
  ''' sub-key.
  ''' </summary>
  Public Sub LoadChartGender()
    Dim lstKeys As List(Of String)
    Dim seriesList As SortedList
    Dim intIndex As Integer
    Dim objIndex As Object
    Dim strKey As String
    Dim GCount As hrModule.clGenderCount
    Dim GCountItem As hrModule.clGenderCount
    Dim intIndex2 As Integer
    Dim strSubKey As String
    Dim ser As ChartDataSeries
    Dim intPoint As Integer

    c1Chart1.Header.Text = Me.Text

    For intIndex = 0 To c1Chart1.ChartGroups.Count - 1
      c1Chart1.ChartGroups(intIndex).ChartData.SeriesList.Clear()
    Next

    lstKeys = New List(Of String)()
    seriesList = New SortedList()

    For objIndex = 0 To CallByName(CallByName(DataList, StringTable.GetMessageText(517308), CallType.Get), StringTable.GetMessageText(29330), CallType.Get) - 1
      strKey = CStr(CallByName(DataList, StringTable.GetMessageText(517308), CallType.Get, objIndex))
      lstKeys.Add(strKey)

      GCount = CType(DataList(strKey), hrModule.clGenderCount)
      For intIndex2 = 0 To GCount.Keys.Count - 1
        strSubKey = GCount.Keys(intIndex2)

        If Not seriesList.Contains(strSubKey) Then
          ser = CType(c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries, C1.Win.C1Chart.ChartDataSeries)
          seriesList.Add(strSubKey, ser)
          ser.Label = strSubKey

          ' A sub-key equal to one of two string-table entries takes the female or male colour,
          ' and any other takes the unknown colour. All three colours come from the count object
          ' where the sub-key first appeared.
          Select Case strSubKey
            Case Is = StringTable.GetMessageText(275606)
              ser.LineStyle.Color = GCount.FemaleColor
            Case Is = StringTable.GetMessageText(275622)
              ser.LineStyle.Color = GCount.MaleColor
            Case Else
              ser.LineStyle.Color = GCount.UnknownColor
          End Select
        End If
      Next
    Next

    For Each objKey As Object In seriesList.Keys
      ser = CType(seriesList(objKey), ChartDataSeries)
      intPoint = 0
      For Each strItem As String In lstKeys
        ser.Label = CStr(objKey)
        GCountItem = CType(DataList(strItem), hrModule.clGenderCount)
        ser.X.Add(intPoint)
        ' The value is read through the count object's default indexer, so it is whatever that
        ' indexer returns for a sub-key the object lacks.
        ser.Y.Add(GCountItem(CStr(objKey)))
        With ser.DataLabel
          .Compass = LabelCompassEnum.Orthogonal
          .Offset = -2
          .Text = StringTable.GetMessageText(517582)
          .Style.BackColor = Color.Transparent
          .Style.Font = New Font(StringTable.GetMessageText(517428), 10, FontStyle.Bold)
          .Style.Border.BorderStyle = BorderStyleEnum.Empty
          .Visible = True
        End With
        intPoint += 1
      Next
    Next

    ' Adds one free label per top-level key for the pie, which Paint positions on the next armed
    ' layout pass.
    AddKeyLabels()
    c1Chart1.Legend.Visible = True
  End Sub
End Class
End Namespace
