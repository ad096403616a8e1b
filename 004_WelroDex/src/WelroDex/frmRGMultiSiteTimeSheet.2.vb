' Builds the wizard for a multi-site timesheet report and keeps its steps in sync. LoadSteps adds
' five steps: sites, date range or period, filters, display and staff. It also sets up the
' date/period collector from the view mode and payroll bureau flags, then attaches event handlers.
' LoadSteps reads mViewMode, so Viewmode must be set before LoadSteps runs. Once attached, the
' handlers pass the selected sites to the staff step, copy the central timesheet end date into the
' date range, and reload the grid when groups change.
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command

Namespace WelroDex
Partial Public Class frmRGMultiSiteTimeSheet
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Read by LoadSteps to choose the period source. Friend access lets code in the same assembly
    ''' set it without going through Viewmode.
    ''' </summary>
    Friend mViewMode As eViewMode

    Public Property Viewmode As eViewMode
        Get
            Return mViewMode
        End Get
        Set(ByVal value As eViewMode)
            mViewMode = value
        End Set
    End Property

    Private Sub ApplyReportSettings(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Loading stays True while the report ID, title and skin are applied, and is cleared only
        ' after they are done.
        Loading = True
        ReportID = DisplayText
        ReportTitle = SecondaryText
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        With Me
            .Loading = False
            .DoNotDatabind = True
        End With
    End Sub

    Public Overrides Sub LoadSteps()
        ' Reused to hold the index of each newly added step, so a collector can be attached to
        ' that step.
        Dim Step1 As Integer = -1
        Dim Selector As eViewMode

        Step1 = AddStep(CStr(GetIndexedValue(548636)), CompilerShims.RosterHelpers.GetListItemText(CType(0, CompilerShims.RosterHelpers.ListIndex)), 0, Nothing)
        AddCollectorToStep(Step1, SiteListSelection, DockStyle.Fill)

        Step1 = AddStep(CStr(GetIndexedValue(548742)), CompilerShims.RosterHelpers.GetListItemText(CType(1, CompilerShims.RosterHelpers.ListIndex)), 1, Nothing)
        Selector = mViewMode
        ' Detailed and Summary both list timesheet periods, while BudgetSummary lists roster
        ' periods.
        Select Case Selector
            Case eViewMode.Detailed
                DateRangeOrPeriodSelection = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet, Nothing, False)
            Case eViewMode.Summary
                DateRangeOrPeriodSelection = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet, Nothing, False)
            Case eViewMode.BudgetSummary
                DateRangeOrPeriodSelection = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster, Nothing, False)
        End Select
        DateRangeOrPeriodSelection.Dock = DockStyle.Fill
        SetSinglePeriodSelect(DateRangeOrPeriodSelection, True)

        ' When the box is checked, the source becomes Submitted. When it is unchecked, non-budget
        ' modes go back to Timesheet, and BudgetSummary keeps Roster.
        If GetCheckBoxChecked(chkIncludeIncompleteTS) Then
            DateRangeOrPeriodSelection(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Submitted
        ElseIf Not GetCheckBoxChecked(GetIncludeIncompleteTSCheck(Me)) AndAlso mViewMode <> eViewMode.BudgetSummary Then
            DateRangeOrPeriodSelection(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
        End If

        ' Both flags are always evaluated, because And does not short-circuit. Only a central
        ' bureau location hides period selection.
        If _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            SetShowPeriodSel(DateRangeOrPeriodSelection, False)
            DateRangeOrPeriodSelection.ShowDateSel = True
        Else
            SetShowPeriodSel(DateRangeOrPeriodSelection, True)
            SetShowDateSel(DateRangeOrPeriodSelection, True)
        End If
        AddCollectorToStep(Step1, DateRangeOrPeriodSelection, DockStyle.Fill)

        ' The filter and display steps show existing tab pages instead of collectors.
        Step1 = AddStep(CStr(GetIndexedValue(571186)), CompilerShims.RosterHelpers.GetListItemText(CType(3, CompilerShims.RosterHelpers.ListIndex)), 2, tpFilters)

        Step1 = AddStep(CStr(GetIndexedValue(570262)), CompilerShims.RosterHelpers.GetListItemText(CType(3, CompilerShims.RosterHelpers.ListIndex)), 3, tpTSDisplay)

        Step1 = AddStep(CStr(GetIndexedValue(552512)), CompilerShims.RosterHelpers.GetListItemText(CType(2, CompilerShims.RosterHelpers.ListIndex)), 4, Nothing)
        AddCollectorToStep(Step1, StaffSelection, DockStyle.Fill)
        SetControlVisible(GetMatchByTextCheckBox(StaffSelection), True)

        ' Called last, because the handlers refer to the collectors added above.
        EnableHandlers(True)
    End Sub

    Public Sub EnableHandlers(ByVal HandlersOn As Boolean)
        ' Removing first means repeated calls never attach a handler twice. Passing False leaves
        ' everything detached.
        RemoveHandler ReportGroup.GroupsChanged, AddressOf GroupsChanged
        RemoveHandler SiteListSelection.GridSelectionChanged, AddressOf SiteGridChanged
        RemoveHandler StaffSelection.ucchkSelStaff.CheckedChanged, AddressOf LoadStaffSel

        If HandlersOn Then
            AddHandler ReportGroup.GroupsChanged, AddressOf GroupsChanged
            AddHandler SiteListSelection.GridSelectionChanged, AddressOf SiteGridChanged
            AddHandler StaffSelection.ucchkSelStaff.CheckedChanged, AddressOf LoadStaffSel
        End If

        If _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            RemoveHandler SiteListSelection.dtTsEndDate.ValueChanged, AddressOf CentralTSDateChange
            If HandlersOn Then
                AddHandler SiteListSelection.dtTsEndDate.ValueChanged, AddressOf CentralTSDateChange
            End If
        End If
    End Sub

    Public Sub CentralTSDateChange(ByVal Sender As Object, ByVal e As System.EventArgs)
        If CType(GetSiteListControl(SiteListSelection), uctGroupCheck)(False) Then
            DateRangeOrPeriodSelection.dtpEnd.Value = SiteListSelection.dtTsEndDate.Value
            ' An end date on the 28th gives a start on the 15th, which is a 14-day inclusive
            ' range.
            DateRangeOrPeriodSelection.dtpStart.Value = DateRangeOrPeriodSelection.dtpEnd.Value.AddDays(-13)
        End If
    End Sub

    Public Sub LoadStaffSel(ByVal Sender As Object, ByVal e As System.EventArgs)
        ' Events from any other control are ignored.
        If Sender IsNot StaffSelection.ucchkSelStaff Then
            Return
        End If
        ' UpdateNeeded follows the checkbox. When it is set, the staff step gets the current site
        ' selection.
        StaffSelection.UpdateNeeded = StaffSelection.ucchkSelStaff(False)
        If StaffSelection.UpdateNeeded Then
            StaffSelection.SiteList = SiteListSelection.SelectedSitesGarviDexList
        End If
    End Sub

    Public Sub GroupsChanged(ByVal Sender As Object, ByVal NewGroupsAsCSV As String)
        C1ReportGridLoaded(Sender, Nothing)
    End Sub

End Class
End Namespace
