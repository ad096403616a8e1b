' Builds the leave report form's data and wizard steps. MakeDatatable creates the _leaveTable
' schema, and AddLeaveRow fills it one booking at a time, so MakeDatatable must run first.
' LoadSteps lays out the staff and site, date range, report and options steps, and wires site-grid
' selection changes to the staff and period handlers. LoadStaff and LoadPeriods copy the chosen
' sites into the staff and date-range collectors.
Imports C1.C1Report
Imports System.ServiceModel
Imports C1.Win.C1Command
Namespace WelroDex
Partial Public Class frmRGLeaveReport
    Inherits frmRGBaseReport

    Public Sub MakeDatatable()
        ' Replaces any previous table, so rows added before a later call are dropped.
        _leaveTable = New DataTable
        With _leaveTable
            .Columns.Add("SiteName")
            .Columns.Add("StaffDetails")
            .Columns.Add("Department")
            .Columns.Add("LeaveName")
            ' The date, time and hours columns are typed, while the rest default to String.
            .Columns.Add("BookedDate", GetType(DateTime))
            .Columns.Add("StartTime", GetType(DateTime))
            .Columns.Add("EndTime", GetType(DateTime))
            .Columns.Add("BookedHoursTotal", GetType(Double))
            .Columns.Add("LeaveCode")
            .Columns.Add("Notes")
            .Columns.Add("SiteCode")
            .Columns.Add("StaffCode")
            .Columns.Add("RequestId")
        End With
    End Sub
    ''' <summary>
    ''' Times are expected as "HH:MM" text, and a start or end hour of 24 or more is wrapped back
    ''' into the day.
    ''' </summary>
    Public Sub AddLeaveRow(ByVal SiteCode As String, ByVal StaffCode As String, ByVal StaffName As String, ByVal SiteName As String, ByVal Department As String, ByVal LeaveDate As DateTime, ByVal StartTime As String, ByVal EndTime As String, ByVal LeaveType As String, ByVal TotalMins As Single, ByVal RequestId As String)
        Dim dRow As DataRow
        dRow = _leaveTable.NewRow
        dRow("SiteCode") = SiteCode
        dRow("StaffCode") = StaffCode
        dRow("SiteName") = SiteName
        dRow("StaffDetails") = StaffName
        dRow("Department") = Department
        dRow("LeaveName") = LeaveType
        Dim diffVal As Double
        ' Subtracts 24 only once, so "25:30" becomes "01:30" but "49:00" would become "25:00". An
        ' hour of 24 or more with no colon fails on the minutes part.
        If Val(StartTime.Split(CChar(":"))(0)) >= 24 Then
            diffVal = Val(StartTime.Split(CChar(":"))(0)) - 24
            StartTime = diffVal.ToString("00") & ":" & StartTime.Split(CChar(":"))(1)
        End If
        If Val(EndTime.Split(CChar(":"))(0)) >= 24 Then
            diffVal = Val(EndTime.Split(CChar(":"))(0)) - 24
            EndTime = diffVal.ToString("00") & ":" & EndTime.Split(CChar(":"))(1)
        End If
        dRow("BookedDate") = LeaveDate
        ' A time string is stored in a DateTime column, so the row converts it on assignment.
        dRow("StartTime") = StartTime
        dRow("EndTime") = EndTime
        ' Converts minutes to hours, so 90 minutes becomes 1.5.
        dRow("BookedHoursTotal") = TotalMins / 60
        ' Every row gets the same leave code.
        dRow("LeaveCode") = "1"
        dRow("RequestId") = RequestId
        _leaveTable.Rows.Add(dRow)
    End Sub

    ''' <summary>
    ''' Loading brackets the setup, so handlers that check it can ignore changes made here.
    ''' </summary>
    Private Sub InitializeReport(ByVal sender As Object, ByVal e As System.EventArgs)
        Loading = True
        ReportID = _reportId
        ReportTitle = _reportLabel
        ManualMode = True
        Dim frm As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
        Loading = False
    End Sub

    Public Overrides Sub LoadSteps()
        Dim step1Index As Integer = -1
        Dim step2Index As Integer = -1
        Dim step3Index As Integer = -1
        Dim step4Index As Integer = -1

        _staffSelection.Dock = DockStyle.Fill

        step1Index = AddStep("1. Select Staff", "Select the Team Members and Locations you would like to report on.", 0, Nothing)
        Me.AddCollectorToStep(step1Index, _siteListSelection, DockStyle.Fill)
        ' HandleStaffLoad and HandlePeriodsLoad both run on each site selection change.
        AddHandler _siteListSelection.GridSelectionChanged, AddressOf HandleStaffLoad
        AddHandler _staffSelection.RefreshSiteList, AddressOf LoadStaff
        AddHandler _siteListSelection.GridSelectionChanged, AddressOf HandlePeriodsLoad

        step2Index = AddStep("2. Select Date Range", "Select the date range to report on.", 1, Nothing)
        Me.AddCollectorToStep(step2Index, _dateRangeSelection, DockStyle.Fill)

        step4Index = AddStep("3. Show Booked Leave", "Click this link to view only the shift bookings within the specified criteria.", 2, ReportTab)

        step3Index = AddStep("3. Options", "Additional options that are available for this report (all options are optional).", 3, Nothing)
        Me.AddCollectorToStep(step3Index, _staffSelection, DockStyle.Fill)

        rdBookedLeave.Checked = True
        ' Builds the first day of the current month from its year and month, in any culture.
        _dateRangeSelection.dtpStart.Value = New DateTime(Now.Year, Now.Month, 1)
        ' Moves forward one month and back one day to reach the month end, so 1 February becomes
        ' 28 or 29 February.
        _dateRangeSelection.dtpEnd.Value = _dateRangeSelection.dtpStart.Value.AddMonths(1).AddDays(-1)
        ' Passes the site list first, then the next line hides period selection so the form opens
        ' with it hidden.
        LoadPeriods()
        _dateRangeSelection.ShowPeriodSel = False
        DoNotDatabind = False
    End Sub

    Public Sub LoadStaff()
        ' Copies the selected sites only when ucchkSelStaff(False) returns True.
        If _staffSelection.ucchkSelStaff(False) Then _staffSelection.SiteList = _siteListSelection.SelectedSitesGarviDexList
    End Sub

    Public Sub LoadPeriods()
        ' Period selection is shown only when _siteListSelection(False) equals 1.
        If _siteListSelection(False) = 1 Then
            _dateRangeSelection.SiteList = _siteListSelection.SelectedSitesGarviDexList
            _dateRangeSelection.ShowPeriodSel = True
        Else
            _dateRangeSelection.ShowPeriodSel = False
        End If
    End Sub
End Class
End Namespace
