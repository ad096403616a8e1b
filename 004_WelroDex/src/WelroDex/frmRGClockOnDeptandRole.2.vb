' Builds a staff leave report. LoadSteps sets up a wizard with site, period, filter and
' staff-exclusion steps and wires their events. MakeDatatable creates ReportDataTable, and
' AddLeaveRow then adds one leave record at a time, turning clock times of 24:00 or later into
' next-day date-times. LoadStaff and LoadPeriods pass the chosen sites to the staff and period
' selectors. FormatNotes runs on ReportReady to set cell merging on ReportGrid.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGClockOnDeptandRole
    Inherits frmRGBaseReport

    Public Sub MakeDatatable()

        ' Replaces any earlier table, so earlier rows are dropped; AddLeaveRow relies on the
        ' column names created here.
        ReportDataTable = New DataTable
        With ReportDataTable

            .Columns.Add("SiteName")
            .Columns.Add("FullName")
            .Columns.Add("Department")
            .Columns.Add("LeaveType")
            ' The Date and Double columns convert the text and numbers AddLeaveRow assigns; the
            ' untyped columns hold text.
            .Columns.Add("LeaveDate", GetType(Date))
            .Columns.Add("StartTime", GetType(Date))
            .Columns.Add("EndTime", GetType(Date))
            .Columns.Add("Hours", GetType(Double))
            .Columns.Add("LeaveImage")
            .Columns.Add("SiteCode")
            .Columns.Add("StaffCode")

        End With

    End Sub

    Public Sub AddLeaveRow(ByVal SiteCode As String, ByVal StaffCode As String, ByVal StaffName As String, ByVal SiteName As String, ByVal Department As String, _
                           ByVal LeaveDate As Date, ByVal StartTime As String, ByVal EndTime As String, ByVal LeaveType As String, ByVal TotalMins As Single)
        Dim startdate, enddate As Date
        Dim tt As Double

        Dim drow As DataRow = ReportDataTable.NewRow

        drow("SiteCode") = SiteCode
        drow("StaffCode") = StaffCode
        drow("SiteName") = SiteName
        drow("FullName") = StaffName
        drow("Department") = Department
        drow("LeaveDate") = LeaveDate

        startdate = LeaveDate
        enddate = LeaveDate

        ' A start time of 24 hours or more falls on the following day
        If Val(StartTime.Split(":")(0)) >= 24 Then
            ' Example: StartTime "26:15" moves startdate to the day after LeaveDate and becomes
            ' "02:15"; the text after the colon is kept unchanged.
            startdate = startdate.AddDays(1)
            tt = Val(StartTime.Split(":")(0)) - 24
            StartTime = tt.ToString("00") & ":" & StartTime.Split(":")(1)
        End If
        ' Prefixing the date gives the Date column a full date-time rather than a bare clock time.
        StartTime = startdate.ToString("dd/MM/yyyy") & " " & StartTime

        ' The cell stays empty only when TotalMins is zero and the time text was exactly "0:00".
        If TotalMins <> 0 OrElse StartTime <> startdate.ToString("dd/MM/yyyy") & " 0:00" Then
            drow("StartTime") = StartTime
        End If

        ' An end time of 24 hours or more falls on the following day
        If Val(EndTime.Split(":")(0)) >= 24 Then
            ' The end time rolls over on its own, so an end past midnight lands a day after a
            ' start before midnight.
            enddate = enddate.AddDays(1)
            tt = Val(EndTime.Split(":")(0)) - 24
            EndTime = tt.ToString("00") & ":" & EndTime.Split(":")(1)
        End If
        EndTime = enddate.ToString("dd/MM/yyyy") & " " & EndTime

        If TotalMins <> 0 OrElse EndTime <> enddate.ToString("dd/MM/yyyy") & " 0:00" Then
            drow("EndTime") = EndTime
        End If

        drow("LeaveType") = LeaveType
        ' Minutes become hours, e.g. 90 gives 1.5.
        drow("Hours") = TotalMins / 60

        ReportDataTable.Rows.Add(drow)
    End Sub


    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As EventArgs)
        ' Loading stays True while the report settings and skin are applied.
        Loading = True
        ReportID = _reportIdValue
        ReportTitle = _reportTitleText

        ManualMode = True
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Loading = False
    End Sub

    Public Overrides Sub LoadSteps()

        Dim StepNumber As Integer = -1

        SRStaffSel.Dock = DockStyle.Fill

        StepNumber = AddStep("Sites to include", "Tick sites to include in analysis.", 0, Nothing)
        AddCollectorToStep(StepNumber, SRSites, DockStyle.Fill)

        ' A site selection change raises both handlers below, and RefreshSiteList from the staff
        ' selector runs LoadStaff.
        AddHandler SRSites.GridSelectionChanged, AddressOf HandleLoadStaff
        AddHandler SRStaffSel.RefreshSiteList, AddressOf LoadStaff
        AddHandler SRSites.GridSelectionChanged, AddressOf HandleLoadPeriods

        StepNumber = AddStep("Select what Period you wish tou use as criteria ", "Use the controls below to select a criteria", 1, Nothing)
        AddCollectorToStep(StepNumber, SrPeriodSel, DockStyle.Fill)

        StepNumber = AddStep("Filters", "Sort resulting data using one or more fields.", 2, tpFilters)

        StepNumber = AddStep("Staff to be excluded", "Use the controls below to select a criteria", 3, Nothing)
        AddCollectorToStep(StepNumber, SRStaffSel, DockStyle.Fill)

        rdFirstSurname.Checked = True

        ' Default to the current month
        SrPeriodSel.dtpStart.Value = New DateTime(Now.Year, Now.Month, 1)
        ' One month after the 1st, less a day, is the month's last day, e.g. the 30th in a 30-day
        ' month.
        SrPeriodSel.dtpEnd.Value = SrPeriodSel.dtpStart.Value.AddMonths(1).AddDays(-1)

        ' Period selection starts disabled until LoadPeriods enables it.
        Call EnablePeriodSelection(SrPeriodSel, False)

        AddHandler ReportReady, AddressOf FormatNotes

    End Sub


    Public Sub FormatNotes()

        With ReportGrid

            .AllowMerging = AllowMergingEnum.Free
            ' Only this second setting takes effect.
            .AllowMerging = AllowMergingEnum.Spill
            .Cols("LeaveImage").AllowMerging = True

            ' Every row after the fixed rows allows merging unless it is a node row.
            For rws As Integer = .Rows.Fixed To .Rows.Count - 1
                If Not .Rows(rws).IsNode Then
                    .Rows(rws).AllowMerging = True
                End If
            Next

        End With

    End Sub

    Public Sub LoadStaff()

        ' Sites are passed only when ucchkSelStaff(False) returns True.
        If SRStaffSel.ucchkSelStaff(False) Then


            SRStaffSel.SiteList = SRSites.SelectedSitesGarviDexList

        End If

    End Sub

    Public Sub LoadPeriods()
        With SrPeriodSel
            ' Any value other than 1 disables period selection and leaves its site list unchanged.
            If SRSites(False) = 1 Then

            Else
                Call EnablePeriodSelection(SrPeriodSel, False)
                Exit Sub

            End If

            Call EnablePeriodSelection(SrPeriodSel, True)
            ' Tell controls which sites are in use
            SrPeriodSel.SiteList = SRSites.SelectedSitesGarviDexList

        End With
    End Sub

End Class
End Namespace
