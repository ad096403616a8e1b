' Draws a multi-series line chart on a ComponentOne C1Chart from per-site point lists. The
' constructor only stores the chart, the captions, the data, the site names and the colours.
' RenderChart then builds the chart in one pass. It rebuilds the series in chart group 0 with one
' series per data key, fills each series' points, and gathers the distinct X texts. It then uses
' those texts as the X-axis labels.
Namespace WelroDex
Public Class clsC1ChartHelper
    ''' <summary>
    ''' One chart point: YValue is plotted, and XValue is used only to make the X-axis label text.
    ''' </summary>
    Public Class ClXY
        Public XValue As Object
        Public YValue As Object
    End Class
    '-----------------------------------------------------------------------------------
    Dim ChtX As C1.Win.C1Chart.C1Chart
    Dim ChartTitle As String
    Dim ChartXlable As String
    Dim ChartYlable As String
    ''' <summary>
    ''' Keyed by site key. Every key here must also exist in SiteNames, or the lookup in RenderChart
    ''' throws.
    ''' </summary>
    Dim DataForChart As SortedList(Of String, List(Of ClXY))
    Dim SiteNames As SortedList(Of String, String)
    ''' <summary>
    ''' HTML colour strings keyed by site key. A site without an entry keeps the chart's default
    ''' series colour.
    ''' </summary>
    Dim ColorList As SortedList(Of String, String)

    Sub New(ByVal Chart As C1.Win.C1Chart.C1Chart, ByVal title As String, ByVal XLabel As String, ByVal YLabel As String,
            ByVal SiteNamesList As SortedList(Of String, String), ByVal Data As SortedList(Of String, List(Of ClXY)),
            ByVal ListOfColors As SortedList(Of String, String))
        ChtX = Chart
        ChartTitle = title
        ChartXlable = XLabel
        ChartYlable = YLabel
        DataForChart = Data
        SiteNames = SiteNamesList
        ColorList = ListOfColors
    End Sub

    Public Sub RenderChart()
        Dim Fnt As Font
        Dim ChartAx As C1.Win.C1Chart.Axis
        Dim LDS As SortedList(Of String, C1.Win.C1Chart.ChartDataSeries)
        Dim PerdList As List(Of String)
        Dim i, j, k, GraphGroupsCount, ChartPointsCount As Integer
        Dim SiteKey As String
        Dim dtKey As String
        Dim ClrName As String
        Dim PerdName As String

        ChtX.Header.Text = ChartTitle
        Fnt = New Font(ChtX.Header.Style.Font.FontFamily, 13, FontStyle.Bold Or FontStyle.Italic)
        ChtX.Header.Style.Font = Fnt
        ' Series are cleared from every group so that repeated renders do not add to the old ones.
        ' Only group 0 is refilled.
        GraphGroupsCount = ChtX.ChartGroups.Count - 1
        For i = 0 To GraphGroupsCount
            ChtX.ChartGroups(i).ChartData.SeriesList.Clear()
        Next
        LDS = New SortedList(Of String, C1.Win.C1Chart.ChartDataSeries)
        ChartPointsCount = DataForChart.Count - 1
        For j = 0 To ChartPointsCount
            LDS.Add(DataForChart.Keys(j), ChtX.ChartGroups(0).ChartData.SeriesList.AddNewSeries)
            ClrName = DataForChart.Keys(j)
            If ColorList.ContainsKey(ClrName) Then
                LDS(DataForChart.Keys(j)).LineStyle.Color = ColorTranslator.FromHtml(ColorList(ClrName))
            End If
        Next
        ' Points sit at X = 0, 1, 2…, so a minimum of -0.5 leaves half a slot before the first
        ' point.
        ChtX.ChartArea.AxisX.Min = -0.5
        ChtX.ChartArea.AxisX.Text = ChartXlable
        ChtX.ChartArea.AxisX.AutoMax = True
        ChtX.ChartArea.AxisY.GridMinor.Thickness = 1
        ChtX.ChartArea.AxisY.Text = ChartYlable
        PerdList = New List(Of String)
        For j = 0 To LDS.Count - 1                                            ' for each site insert data array
            SiteKey = LDS.Keys(j)
            With LDS(SiteKey)
                .Label = SiteNames(SiteKey)
                For k = 0 To DataForChart(SiteKey).Count - 1
                    .Y.Add(DataForChart(SiteKey)(k).YValue)
                    ' X is the point's index, not its XValue. Label j on the axis matches point j
                    ' only when every site lists the same periods in the same order.
                    .X.Add(k)
                    dtKey = ""
                    ' Dates are reduced to month and year, so two dates in the same month share
                    ' one label. Any other type uses ToString.
                    If TypeOf (DataForChart(SiteKey)(k).XValue) Is Date Then
                        dtKey = Format(DataForChart(SiteKey)(k).XValue, "MMM-yyyy")
                    ElseIf TypeOf (DataForChart(SiteKey)(k).XValue) Is String Then
                        dtKey = DataForChart(SiteKey)(k).XValue.ToString
                    Else
                        dtKey = DataForChart(SiteKey)(k).XValue.ToString
                    End If
                    ' Duplicates are skipped, so labels keep the order in which each was first
                    ' seen across sites.
                    If Not PerdList.Contains(dtKey) Then
                        PerdList.Add(dtKey)
                    End If
                Next
                ' Point value labels are set up but left hidden.
                With .DataLabel
                    .Compass = C1.Win.C1Chart.LabelCompassEnum.SouthEast
                    .Offset = 10
                    .Text = "#VAL"
                    .Style.BackColor = Color.Transparent
                    .Style.Font = New Font("Tahoma", 10, FontStyle.Bold)
                    .Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.None
                    .Visible = False
                End With
            End With
        Next
        ChartAx = ChtX.ChartArea.AxisX
        ChartAx.ValueLabels.Clear()
        ChartAx.AnnotationRotation = -90
        For j = 0 To PerdList.Count - 1
            PerdName = PerdList(j)
            ChartAx.ValueLabels.Add(j, PerdName)
        Next
        ' With ValueLabels, the X axis shows the collected texts at positions 0…n-1 instead of
        ' numbers.
        ChartAx.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels
        With ChtX.Legend
            .Visible = True
        End With
        With ChtX.Header
            .Visible = True
        End With
    End Sub
End Class
'-----------------------------------------------------------------------------------
End Namespace
