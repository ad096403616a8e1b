' Builds the three-step wizard for the sales and wages graph report and adjusts its result grid.
' LoadSteps registers the site selection, display options and date range or pay period steps. It
' also hooks SiteGridChanged so the period choices follow how many sites are picked and whether
' this location is a payroll bureau in a centralised setup. ValidTabInfo checks the site and date
' steps. After the base report raises GridLoaded, FixWagePercentage reflows percentage headers and
' sets each node row's Total to wages as a percentage of sales.
Namespace WelroDex
Partial Public Class frmRGSalesAndWagesGraphs
    Inherits frmRGBaseReport

#Region "Public Area (Load Steps also available here)"
    Public Overrides Sub LoadSteps()
        ' Holds the index that AddStep returns, so the following AddCollectorToStep call puts its
        ' control on that step.
        Dim AbstractStep As Integer = -1

        AbstractStep = AddStep(frmRGSiteListSelection.ReportTitle, frmRGSiteListSelection.ReportInstructions, 0, Nothing)
        AddCollectorToStep(AbstractStep, _siteSelection, DockStyle.Fill)

        AbstractStep = AddStep("Display", "Review the report display options.", 1, tpDisplay)
        _dateRangeSelection = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster, Nothing, False)
        _dateRangeSelection.Dock = DockStyle.Fill
        _siteSelection.chkReportAsSubsites.Visible = False
        AddHandler _siteSelection.GridSelectionChanged, AddressOf SiteGridChanged
        _dateRangeSelection.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Week

        ' A payroll bureau location in a centralised setup is offered dates only. Any other
        ' location starts with both pay periods and dates, which SiteGridChanged may later narrow.
        If _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            _dateRangeSelection.ShowPeriodSel = False
            _dateRangeSelection.ShowDateSel = True
        Else
            _dateRangeSelection.ShowPeriodSel = True
            _dateRangeSelection.ShowDateSel = True
        End If

        AbstractStep = AddStep(frmRGDateRangeOrPeriodSelection.ReportTitle, frmRGDateRangeOrPeriodSelection.ReportInstructions, 2, Nothing)
        AddCollectorToStep(AbstractStep, _dateRangeSelection, DockStyle.Fill)
        _dateRangeSelection.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Day
        AddHandler _siteSelection.GridSelectionChanged, AddressOf SiteGridChanged

        ' FixWagePercentage reads and rewrites cells, so it has to run after the base report has
        ' filled ReportGrid.
        AddHandler GridLoaded, AddressOf FixWagePercentage

        Me.Cursor = Cursors.Default
    End Sub
    Public Sub FixWagePercentage()
        Dim tWage As Single
        Dim GridCol As Integer

        Dim counter As Integer

        Dim rTot As Single

        With ReportGrid

            Dim c As Integer
            For c = 0 To .Cols.Count - 1
                ' A header containing "% " is split to one word per line, e.g. "% of Sales"
                ' becomes three lines. AutoSizeRow below then makes the header row tall enough for
                ' it.
                If .Cols(c).Caption.ToLower.Contains("% ") Then
                    .Cols(c).Caption = .Cols(c).Caption.Replace(" ", vbCrLf)
                End If

                ' The style is created on the first pass and reused after that. It is applied to
                ' every header cell in row 0, not only the percentage ones.
                If Not .Styles.Contains("PercentHeader") Then
                    .Styles.Add("PercentHeader").TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
                End If

                .SetCellStyle(0, c, .Styles("PercentHeader"))
            Next

            .AutoSizeRow(0)

            For GridCol = 0 To .Cols.Count - 1
                If .Cols(GridCol).Caption.ToLower.Contains("% ") Then
                    .Cols(GridCol).Caption = .Cols(GridCol).Caption.Replace(" ", vbCrLf)
                    .AutoSizeCol(GridCol)
                End If
            Next

            ' Only node rows are recalculated. The three values are reset for each row, so nothing
            ' carries over from the previous node.
            For counter = .Rows.Fixed To .Rows.Count - 1
                If .Rows(counter).IsNode Then
                    Dim curPercent As Single

                    rTot = 0
                    tWage = 0
                    curPercent = 0

                    If .Item(counter, "Header 2") <> 0 Then
                        tWage = CSng(.Item(counter, "Header 2"))
                    End If

                    'get sales total
                    If .Item(counter, "Wage Department " & SalesProfitWord()) <> 0 Then
                        rTot = CSng(.Item(counter, "Wage Department " & SalesProfitWord()))
                    End If

                    ' Sales are rounded to two decimals before dividing, e.g. wages 250 over sales
                    ' 999.996 gives 250 * 100 / 1000 = 25. When sales are zero, the division is
                    ' skipped and the row keeps its existing Total.
                    If rTot <> 0 Then
                        curPercent = CSng(tWage * 100 / CDbl(rTot.ToString("f2")))
                        .SetData(counter, "Total", curPercent)
                    End If
                End If
            Next
        End With

    End Sub
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim ValidTab As Boolean
        Dim errorMessage As String
        Dim errorList As List(Of String)

        ValidTab = True

        errorList = New List(Of String)

        ' Tab 0 is site selection and tab 2 is the date step, matching the indexes passed to
        ' AddStep. The display tab and any other index always pass.
        Select Case TabIndex
            Case 0

                If _siteSelection.SelectedSitesList(False).Count = 0 Then

                    errorList.Add("Please select at least one site.")
                    ValidTab = False
                End If
            Case 2

                ValidTab = _dateRangeSelection.dtpStart.Value <= _dateRangeSelection.dtpEnd.Value
                If Not ValidTab Then
                    errorList.Add("The start date must not be after the end date.")
                    ValidTab = False
                End If
            Case Else

        End Select

        ' The result comes from the error list, so each case only has to add a message. All
        ' messages are shown together in one dialog, one per line.
        ValidTab = errorList.Count = 0

        errorMessage = ""

        For Each errorItem As String In errorList
            errorMessage = errorMessage & errorItem & vbCrLf
        Next

        If errorMessage <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, errorMessage, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return ValidTab
    End Function
    Public Sub DateDisplayChange(ByVal Sender As Object, e As EventArgs)
    End Sub
#End Region
#Region "Private Functions"
    Public Sub SiteGridChanged(ByVal sender As Object, e As EventArgs)
        ' More than one site turns pay periods off and leaves date selection only. A single site
        ' keeps pay periods, unless this is a payroll bureau in a centralised setup (dates only,
        ' as in LoadSteps), and passes that site's list so its periods can be offered.
        If _siteSelection(False) > 1 Then
            _dateRangeSelection.ShowPeriodSel = False
            _dateRangeSelection.ShowDateSel = True
        Else
            _dateRangeSelection.SiteList = _siteSelection.SelectedSitesGarviDexList
            ' ShowDateSel is left unchanged here, so dates stay selectable as set in LoadSteps or
            ' by an earlier multi-site selection.
            _dateRangeSelection.ShowPeriodSel = Not (_comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
        End If
    End Sub

#End Region
End Class
End Namespace
