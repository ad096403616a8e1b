' Builds the sales-and-wages report wizard on top of the base report form. LoadSteps registers a
' site-selection step, a period step and a date-list step, and wires the handlers that link them.
' ValidTabInfo checks the inputs for a given tab index, and FixWagePercentage reworks the result
' grid after it loads. The site list and the date selector share state through SiteGridChanged,
' which turns period selection off whenever more than one site is chosen. Wage percentages are
' computed for each grouped row from that row's wage and sales totals, so LoadSteps must run first
' to attach the GridLoaded handler.
Imports WelroDex.clSageImportSettings
Imports WelroDex.frmRGBaseReport.clReportData
Imports WelroDex.RosterWordDefinitions
Imports WelroDex.clRGMovement
Imports C1.Win.C1FlexGrid


Namespace WelroDex
Partial Public Class frmRGSalesAndWages
    Inherits frmRGBaseReport
    '==============================================================================
    Public Overrides Sub LoadSteps()
        Dim StepNum As Integer = -1
        ' Each AddStep returns the new step's number, and AddCollectorToStep uses that number to
        ' dock a selector into the step; the third argument runs 0, 1, 2 in step order.
        StepNum = AddStep("Staff", "Select Staff", 0, Nothing)
        AddCollectorToStep(StepNum, _siteListSelection, DockStyle.Fill)
        StepNum = AddStep("Period", "Select Period to Analyse", 1, ReportTab)
        ' Periods come from the roster. The selector is created here but only docked into the Date
        ' List step further down.
        _dateRangeSelection = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster, Nothing, False)
        _dateRangeSelection.Dock = DockStyle.Fill
        ' Sites can be selected in this grid but not edited.
        _siteListSelection.grdSiteList.AllowEditing = False
        AddHandler _siteListSelection.GridSelectionChanged, AddressOf SiteGridChanged
        _dateRangeSelection.ShowDateSel = True
        ' At a payroll bureau in a centralised setup, only a date range can be picked. Elsewhere
        ' both periods and dates are shown, and SiteGridChanged may narrow this later.
        If _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            _dateRangeSelection.ShowPeriodSel = False
            _dateRangeSelection.ShowDateSel = True
        Else
            _dateRangeSelection.ShowPeriodSel = True
            _dateRangeSelection.ShowDateSel = True
        End If
        StepNum = AddStep("Date List", StringTable.StringTable.GetMessageText(580226), 2, Nothing)
        AddCollectorToStep(StepNum, _dateRangeSelection, DockStyle.Fill)
        ' Dates are chosen at day granularity.
        _dateRangeSelection.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Day
        AddHandler _siteListSelection.GridSelectionChanged, AddressOf SiteGridChanged
        ' FixWagePercentage runs after each grid load, so Wage % is recomputed from fresh totals.
        AddHandler GridLoaded, AddressOf FixWagePercentage
    End Sub
    '==============================================================================
    Public Sub FixWagePercentage()

        Dim GridToUse As C1FlexGrid
        Dim ICOL As Integer : Dim NumberCols As Integer
        Dim Col As Integer
        Dim IRow As Integer
        Dim TotalSales As Single : Dim TotalWages As Single
        Dim Answer As Single
        GridToUse = ReportGrid
        NumberCols = GridToUse.Cols.Count - 1
        For ICOL = 0 To NumberCols
            ' Caption text is swapped only in columns whose caption contains Wage. Every header
            ' cell, whatever its column, gets the centred-top style, which is created once and
            ' then reused.
            If GridToUse.Cols(ICOL).Caption.Contains("Wage") Then
                GridToUse.Cols(ICOL).Caption = Replace(GridToUse.Cols(ICOL).Caption, StringTable.StringTable.GetMessageText(4832), StringTable.StringTable.GetMessageText(12150))
            End If
            If Not GridToUse.Styles.Contains(StringTable.StringTable.GetMessageText(580320)) Then
                GridToUse.Styles.Add(StringTable.StringTable.GetMessageText(580320)).TextAlign = TextAlignEnum.CenterTop
            End If
            GridToUse.SetCellStyle(0, ICOL, GridToUse.Styles(StringTable.StringTable.GetMessageText(580320)))
        Next
        ' Row 0 is resized after restyling so the restyled headers fit.
        GridToUse.AutoSizeRow(0)
        For Col = 0 To GridToUse.Cols.Count - 1
            If GridToUse.Cols(Col).Caption.Contains("Wage") Then
                GridToUse.Cols(Col).Caption = Replace(GridToUse.Cols(Col).Caption, StringTable.StringTable.GetMessageText(4832), StringTable.StringTable.GetMessageText(12150))
                GridToUse.AutoSizeCol(Col)
            End If
        Next
        ' Only node (group) rows get a percentage; detail rows are left as loaded.
        For IRow = GridToUse.Rows.Fixed To GridToUse.Rows.Count - 1
            If GridToUse.Rows(IRow).IsNode Then
                TotalSales = 0F
                TotalWages = 0F
                Answer = 0F
                ' A zero total leaves its variable at 0.
                If GridToUse(IRow, StringTable.StringTable.GetMessageText(580344)) <> 0 Then
                    TotalWages = CSng(GridToUse(IRow, StringTable.StringTable.GetMessageText(580344)))
                End If
                If GridToUse(IRow, "Total Sales " & SalesProfitWord()) <> 0 Then
                    TotalSales = CSng(GridToUse(IRow, "Total Sales " & SalesProfitWord()))
                End If
                ' Zero sales skips the division, so that row's Wage % keeps whatever value it
                ' already held. Sales also passes through a format-and-parse round trip before
                ' dividing. Example: wages 250 and sales 1000 give 250 * 100 / 1000 = 25.
                If TotalSales <> 0F Then
                    Answer = TotalWages * 100 / CDbl(TotalSales.ToString(StringTable.StringTable.GetMessageText(17134)))
                    GridToUse(IRow, "Wage %") = Answer
                End If
            End If
        Next
        GridToUse = Nothing
    End Sub
    '==============================================================================
    Public Overrides Function ValidTabInfo(TabIndex As Integer) As Boolean
        Dim ErrList As List(Of String)
        Dim ErrMessage As String = ""
        ValidTabInfo = True
        ErrList = New List(Of String)
        ' Tab 0 needs at least one selected site. Tab 1 needs a start date no later than the end
        ' date. Any other index passes.
        Select Case TabIndex
            Case 0
                If _siteListSelection(False) = 0 Then
                    ErrList.Add(StringTable.StringTable.GetMessageText(580402))
                    ValidTabInfo = False
                End If
            Case 1
                ValidTabInfo = _dateRangeSelection.dtpStart.Value <= _dateRangeSelection.dtpEnd.Value
                If Not ValidTabInfo Then
                    ErrList.Add(StringTable.StringTable.GetMessageText(580472))
                    ValidTabInfo = False
                End If
        End Select
        ' The result is recomputed from the error list, so it is True exactly when no message was
        ' added.
        ValidTabInfo = ErrList.Count = 0
        ErrMessage = ""
        For Each itm As String In ErrList
            ' Each message is followed by a separator text, the last one included.
            ErrMessage = ErrMessage & itm & StringTable.StringTable.GetMessageText(30732)
        Next
        If ErrMessage <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrMessage, MsgBoxStyle.Exclamation, Nothing)
        End If
    End Function
    '==============================================================================
    Public Sub DateDisplayChange(ByVal Sender As Object, ByVal e As System.EventArgs)
    End Sub
    '==============================================================================
    Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With more than one site, pay periods cannot be chosen and only a date range is offered.
        ' With one site or none, the site list is handed over so periods can be listed for it,
        ' except at a payroll bureau in a centralised setup, which picks dates only (LoadSteps).
        If _siteListSelection(False) > 1 Then
            _dateRangeSelection.ShowPeriodSel = False
            _dateRangeSelection.ShowDateSel = True
        Else
            _dateRangeSelection.SiteList = _siteListSelection.SelectedSitesGarviDexList
            _dateRangeSelection.ShowPeriodSel = Not (_comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
        End If
    End Sub
    '==============================================================================
End Class
End Namespace
