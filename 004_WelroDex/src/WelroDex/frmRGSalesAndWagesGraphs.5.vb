' Builds one of six line charts (sales, wages or wage percentage, each as a current or history
' view) from rows of the report table. LoadManportInfo picks the chart from mochtX and sets a
' column suffix, a divisor, a history flag and a title. For the sales history view it first adds a
' suffixed copy of each series key to _seriesValues and moContentsByAreaAndSalary. It then
' collects date/value points per series key and passes the series, points and contents lookup to
' clsC1ChartHelper to render.
Namespace WelroDex
Partial Public Class frmRGSalesAndWagesGraphs
    Inherits WelroDex.frmRGBaseReport

    ''' <summary>
    ''' Maps each series key to its content text; it must hold every key in _seriesValues, because
    ''' the history branch reads it by key and the chart helper receives it.
    ''' </summary>
    Dim moContentsByAreaAndSalary As SortedList(Of String, String)

    ''' <summary>
    ''' Indexed by report kind, 0 through 5, so it must hold at least six charts before
    ''' LoadManportInfo runs.
    ''' </summary>
    Private mochtX() As C1.Win.C1Chart.C1Chart

    Public Sub LoadManportInfo(ByVal WhichOne As eWhichReport)
        Dim sFieldSuffix As String
        Dim ASCChart As C1.Win.C1Chart.C1Chart
        Dim iDivideBy As Integer
        Dim bHistory As Boolean
        Dim slXYPointsForChartCategory As SortedList(Of String, List(Of clsC1ChartHelper.ClXY))
        Dim WhichOneReport As eWhichReport
        Dim ix As Integer
        Dim sKey As String
        Dim sValue As String
        Dim sContent As String
        Dim iy As Integer
        Dim sCategory As String
        Dim sAreaAndMajorDuty As String
        Dim dr As DataRow()
        Dim ixdr As Integer
        Dim clXY As clsC1ChartHelper.ClXY
        Dim sTitle As String

        sFieldSuffix = ""
        ASCChart = Nothing
        iDivideBy = 1
        sTitle = SalesProfitWord()
        bHistory = False

        WhichOneReport = WhichOne
        ' WhichOne must be one of the six handled values; otherwise ASCChart stays Nothing and the
        ' SeriesList call below throws.
        Select Case WhichOneReport
            Case eWhichReport.SalesCurrent
                ASCChart = mochtX(0)
                sFieldSuffix = SalesProfitWord()
                SalesProfitWord()
                sTitle = sTitle & GetResourceString(126568) & _dateRangeSelection.dtpStart.Value.Date.ToString(CStr(GetResourceString(217818)))
                sTitle = sTitle & GetResourceString(63582) & _dateRangeSelection.dtpEnd.Value.Date.ToString(CStr(GetResourceString(217818)))
            Case eWhichReport.SalesHistory
                ASCChart = mochtX(1)
                bHistory = True
                sFieldSuffix = SalesProfitWord()
                sTitle = GetResourceString(581312) & sTitle
                sTitle = sTitle & GetResourceString(126568) & _dateRangeSelection.dtpStart.Value.Date.ToString(CStr(GetResourceString(217818)))
                sTitle = sTitle & GetResourceString(63582) & _dateRangeSelection.dtpEnd.Value.Date.ToString(CStr(GetResourceString(217818)))
                sTitle = sTitle & GetResourceString(581332)

                'add a history series for every current series
                For ix = 0 To _seriesValues.Count - 1
                    sKey = _seriesValues.Keys(ix)
                    If sKey.EndsWith(GetResourceString(581370)) = False Then
                        sValue = _seriesValues(sKey)
                        sContent = moContentsByAreaAndSalary(sKey)
                        sKey &= GetResourceString(581370)
                        sValue = sValue & GetResourceString(581370)
                        _seriesValues.Add(sKey, sValue)
                        moContentsByAreaAndSalary.Add(sKey, sContent)
                    End If
                Next
            Case eWhichReport.WagesCurrent
                ASCChart = mochtX(2)
                sFieldSuffix = GetResourceString(581298)
                sTitle = GetResourceString(581298)
                sTitle = sTitle & GetResourceString(126568) & _dateRangeSelection.dtpStart.Value.Date.ToString(CStr(GetResourceString(217818)))
                sTitle = sTitle & GetResourceString(63582) & _dateRangeSelection.dtpEnd.Value.Date.ToString(CStr(GetResourceString(217818)))
            Case eWhichReport.WagesHistory
                bHistory = True
                ASCChart = mochtX(3)
                sFieldSuffix = GetResourceString(581298)
                sTitle = GetResourceString(581298)
                sTitle = sTitle & GetResourceString(126568) & _dateRangeSelection.dtpStart.Value.Date.ToString(CStr(GetResourceString(217818)))
                sTitle = sTitle & GetResourceString(63582) & _dateRangeSelection.dtpEnd.Value.Date.ToString(CStr(GetResourceString(217818)))
                sTitle &= GetResourceString(581332)
            Case eWhichReport.WagePercCurrent
                ASCChart = mochtX(4)
                sFieldSuffix = GetResourceString(580386)
                iDivideBy = 100
                sTitle = GetResourceString(580386)
                sTitle = sTitle & GetResourceString(126568) & _dateRangeSelection.dtpStart.Value.Date.ToString(CStr(GetResourceString(217818)))
                sTitle = sTitle & GetResourceString(63582) & _dateRangeSelection.dtpEnd.Value.Date.ToString(CStr(GetResourceString(217818)))
            Case eWhichReport.WagePercHistory
                bHistory = True
                ASCChart = mochtX(5)
                sFieldSuffix = GetResourceString(580386)
                iDivideBy = 100
                sTitle = GetResourceString(580386)
                sTitle = sTitle & GetResourceString(126568) & _dateRangeSelection.dtpStart.Value.Date.ToString(CStr(GetResourceString(217818)))
                sTitle = sTitle & GetResourceString(63582) & _dateRangeSelection.dtpEnd.Value.Date.ToString(CStr(GetResourceString(217818)))
                sTitle = sTitle & GetResourceString(581332)
        End Select

        ' Existing series are cleared first so that reloading the same chart does not stack old
        ' series under the new ones.
        ASCChart.ChartGroups(0).ChartData.SeriesList.Clear()
        ASCChart.Legend.Visible = False

        ' A new point list per call, keyed by series key; a key whose filter matches no rows gets
        ' no entry.
        slXYPointsForChartCategory = New SortedList(Of String, List(Of clsC1ChartHelper.ClXY))

        For iy = 0 To _seriesValues.Count - 1
            sCategory = _seriesValues.Keys(iy)
            ' For a suffixed key, Left keeps as many characters as the 1-based InStr position of
            ' the suffix's first occurrence, then Trim removes outer spaces. For example, if the
            ' suffix starts at position 8, the first 8 characters are kept.
            If sCategory.EndsWith(GetResourceString(581370)) Then
                sAreaAndMajorDuty = Trim(Strings.Left(sCategory, InStr(sCategory, GetResourceString(581370))))
            Else
                sAreaAndMajorDuty = sCategory
            End If

            ' Current views ignore suffixed keys, so only history views plot both kinds of series.
            If bHistory = False Then
                If sCategory.EndsWith(GetResourceString(581370)) Then Continue For
            End If

            ' Rows are found with a filter built from a resource prefix and the quoted base key,
            ' so a current series and its suffixed twin draw from the same rows.
            dr = _reportTable.Select(GetResourceString(578444) & _imageUtils.SQuote(sAreaAndMajorDuty))
            If dr.Length > 0 Then
                ' Series keys in a SortedList are unique, so this check only creates the list
                ' before the first point is added.
                If slXYPointsForChartCategory.ContainsKey(sCategory) = False Then
                    slXYPointsForChartCategory.Add(sCategory, New List(Of clsC1ChartHelper.ClXY))
                End If

                For ixdr = 0 To dr.Length - 1
                    clXY = New clsC1ChartHelper.ClXY
                    ' Suffixed series read a column built from one prefix and the suffix, and
                    ' other series read a column built from a different prefix. A DBNull value
                    ' becomes 0, and any other value is divided by iDivideBy.
                    If sCategory.EndsWith(GetResourceString(581370)) Then
                        clXY.XValue = dr(ixdr)("datecol")
                        clXY.YValue = If(IsDBNull(dr(ixdr)(GetResourceString(581404) & sFieldSuffix)), 0, dr(ixdr)(GetResourceString(581404) & sFieldSuffix) / iDivideBy)
                    Else
                        clXY.XValue = dr(ixdr)("datecol")
                        clXY.YValue = If(IsDBNull(dr(ixdr)(GetResourceString(581414) & sFieldSuffix)), 0, dr(ixdr)(GetResourceString(581414) & sFieldSuffix) / iDivideBy)
                    End If

                    ' For percentage reports this undoes the earlier division by 100, so 25
                    ' becomes 0.25 and then 25 again, while a DBNull value stays 0.
                    If WhichOne = eWhichReport.WagePercCurrent Or WhichOne = eWhichReport.WagePercHistory Then
                        clXY.YValue = clXY.YValue * 100
                    End If
                    slXYPointsForChartCategory(sCategory).Add(clXY)
                Next
            End If
        Next

        ' The helper receives the chart, title, field suffix, series values, collected points and
        ' contents lookup, and RenderChart is called on it at once.
        Call New clsC1ChartHelper(ASCChart, sTitle, "", sFieldSuffix, _seriesValues, slXYPointsForChartCategory, moContentsByAreaAndSalary).RenderChart()

    End Sub
End Class
End Namespace
