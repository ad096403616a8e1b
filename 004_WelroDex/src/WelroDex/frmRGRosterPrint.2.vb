' Drives a roster print wizard and builds the weekly table the report prints from. LoadSteps sets
' up the site, period, layout, staff and department steps and wires their events, so choices made
' on the site grid are passed on to the date, staff and department selectors. ValidTabInfo checks
' each step before it is left. MakeDataTable must run before AddRow: it creates _rosterTable with
' seven day columns, and each AddRow call fills one day cell of a staff row.
Imports System.Data.SqlClient
Imports C1.C1Report

Namespace WelroDex
Partial Public Class frmRGRosterPrint
    Inherits frmRGBaseReport

    Public Overrides Sub LoadSteps()
        Dim N As Integer = -1

        ' The order of the AddStep calls sets the order of the wizard pages; the third argument is
        ' a separate value and is not in sequence, since Formatting and Departments both pass 2.
        N = AddStep("Contract", "Select Contract", 0, Nothing)

        AddCollectorToStep(N, _siteListSelection, DockStyle.Fill)

        _dateRangeSelection = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster, Nothing, False)
        _dateRangeSelection.Dock = DockStyle.Fill

        AddHandler _siteListSelection.GridSelectionChanged, AddressOf SiteGridChanged

        _dateRangeSelection.SinglePeriodSelect = True

        ' At a payroll bureau in a centralised setup only the date range can be picked; everywhere
        ' else the period picker is offered as well.
        If _comodFiles.GarviDex.CentralisedPayrollBureau = True And _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
            _dateRangeSelection.ShowPeriodSel = False
        Else
            _dateRangeSelection.ShowPeriodSel = True
        End If

        _dateRangeSelection.ShowDateSel = True

        N = AddStep("Period", "Selection", 1, Nothing)
        AddCollectorToStep(N, _dateRangeSelection, DockStyle.Fill)

        N = AddStep("Formatting", "Layout", 2, tpShowNames)

        N = AddStep("Staff", "Staff", 3, Nothing)
        AddCollectorToStep(N, _staffSelection, DockStyle.Fill)

        N = AddStep("Departments", "Dept", 2, Nothing)
        AddCollectorToStep(N, _deptSelection, DockStyle.Fill)

        AddHandler _staffSelection.ucchkSelStaff.CheckedChanged, AddressOf LoadStaffSel

        AddHandler _deptSelection.ucchkSelDept.CheckedChanged, AddressOf LoadDepts

        ' FixHeadings is called when the report is ready.
        AddHandler ReportReady, AddressOf FixHeadings
    End Sub

    Public Sub LoadDepts(ByVal Sender As Object, ByVal e As System.EventArgs)
        ' Any other sender clears the department checkbox and loads nothing.
        If Not Sender Is _deptSelection.ucchkSelDept Then
            _deptSelection.ucchkSelDept.Checked = False
            Exit Sub
        End If
        ' The site list is only copied when the box is checked, so unchecking leaves the
        ' department selector's previous site list in place.
        _deptSelection.UpdateNeeded = _deptSelection.ucchkSelDept.Checked
        If _deptSelection.UpdateNeeded = True Then

            _deptSelection.SiteList = _siteListSelection.SelectedSitesGarviDexList

        End If
    End Sub

    Public Sub LoadStaffSel(ByVal Sender As Object, ByVal e As System.EventArgs)
        ' Unlike LoadDepts, another sender leaves the staff checkbox unchanged.
        If Not Sender Is _staffSelection.ucchkSelStaff Then Exit Sub
        _staffSelection.UpdateNeeded = _staffSelection.ucchkSelStaff.Checked
        If _staffSelection.UpdateNeeded = True Then
            _staffSelection.SiteList = _siteListSelection.SelectedSitesGarviDexList
        End If

    End Sub

    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim ValidInfo As Boolean = True
        Dim S As String = ""
        Dim C As New List(Of String)

        Select Case TabIndex
            Case 0
                If _siteListSelection.GridSiteManager.RowsInList = 0 Then
                    C.Add("Please select at least one site")
                    ValidInfo = False
                End If

            Case 1
                ' A start date equal to the end date passes this check.
                ValidInfo = _dateRangeSelection.dtpStart.Value <= _dateRangeSelection.dtpEnd.Value
                If ValidInfo = False Then
                    C.Add("The end date must be after the start date")
                    ValidInfo = False
                End If

        End Select

        ' ValidInfo is taken from the message count alone, so any collected message fails the tab,
        ' whatever was assigned above.
        ValidInfo = C.Count = 0

        For Each Msg As String In C
            S = S & Msg & vbCrLf
        Next

        If S <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, S, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return ValidInfo

    End Function

    Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With more than one site the period picker is hidden and only the date range can be used,
        ' as always at a payroll bureau in a centralised setup (LoadSteps).
        If _siteListSelection.GridSiteManager.RowsInList > 1 Then
            _dateRangeSelection.ShowPeriodSel = False
            _dateRangeSelection.ShowDateSel = True
        Else
            ' Only with a single site is the site list passed to the date selector.
            _dateRangeSelection.SiteList = _siteListSelection.SelectedSitesGarviDexList
            _dateRangeSelection.ShowPeriodSel = Not (_comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
        End If

    End Sub

    Public Sub AddRow(ByVal SiteCode As String, ByVal Sitename As String, ByVal StaffName As String, ByVal StaffCode As String, ByVal Rosterstart As Date, ByVal Department As String, ByVal Role As String, ByVal DataColName As String, ByVal FromTime As Date, ByVal ToTime As Date, ByVal WholeSplit As ObsaTo.Core.Roster.Split)
        Dim Row As DataRow
        Dim RowStart As String
        Dim rows() As DataRow
        Dim thed As String
        Dim StartInt As Single

        Dim RearchP As Integer = 0
        Dim MaxR As Integer
        Dim FoundRowWith As Boolean = False

        thed = ""

        ' With "HH" the hour is in 24-hour form while "tt" still adds am or pm, so 17:00 to 18:30
        ' prints as "17:00pm - 18:30pm".
        RowStart = FromTime.ToString("HH:mmtt").ToLower & " - " & ToTime.ToString("HH:mmtt").ToLower

        If WholeSplit.EndShiftType = ObsaTo.Core.ShiftEndType.UNTIL_CLOSE Then
            RowStart = FromTime.ToString("HH:mmtt").ToLower & " - CLOSE"
        End If

        If WholeSplit.EndShiftType = ObsaTo.Core.ShiftEndType.UNTIL_REQUIRED Then
            RowStart = FromTime.ToString("HH:mmtt").ToLower & " - REQ"
        End If

        thed = "SiteCode=" & _utilities.Squote(SiteCode)
        thed = thed & " AND StaffCode=" & _utilities.Squote(StaffCode)
        thed = thed & " AND Date='" & Format(Rosterstart, "MMM dd, yyyy") & "'"

        ' The date is written as a quoted literal so the DataTable filter can compare it with the
        ' typed Date column.
        rows = _rosterTable.Select(thed)

        If rows.Length = 0 Then
            Row = _rosterTable.NewRow()
            Row("Hrs") = 0
            _rosterTable.Rows.Add(Row)

        Else
            Row = rows(0)
            FoundRowWith = False
            MaxR = rows.Count - 1

            For RearchP = 0 To MaxR
                ' The first row whose cell for this day is still empty is reused, so a second
                ' shift on the same day spills into an extra row for the same staff member.
                If IsDBNull(rows(RearchP)(DataColName & "_Time")) OrElse rows(RearchP)(DataColName & "_Time") = "" Then
                    Row = rows(RearchP)
                    FoundRowWith = True
                    Exit For
                End If
            Next

            If FoundRowWith = False Then
                Row = _rosterTable.NewRow()
                ' Hrs is seeded with zero on every new row so the running total below starts from
                ' a number rather than DBNull.
                Row("Hrs") = 0
                _rosterTable.Rows.Add(Row)
            End If
        End If

        Row("SiteCode") = SiteCode
        Row("SiteName") = Sitename
        Row("StaffName") = StaffName
        Row("StaffCode") = StaffCode
        Row("Date") = Rosterstart

        Dim tr As String = ""

        ' Hours are counted only when neither a department nor a role is passed. Example: 09:00 to
        ' 17:30 is 510 minutes, giving 8.5, which is stored in the day's _Hrs column and added to
        ' Hrs.
        If Department Is Nothing And Role Is Nothing Then
            tr = RowStart

            StartInt = CSng(DateDiff(DateInterval.Minute, FromTime, ToTime) / 60)

            Row(DataColName & "_Hrs") = StartInt

            Row("Hrs") = Row("Hrs") + StartInt
        ElseIf Department IsNot Nothing Then
            ' When both a department and a role are passed, the department text is shown.
            tr = Department
        ElseIf Role IsNot Nothing Then
            tr = Role
        End If

        ' DataColName must be one of the day labels created by MakeDataTable, or this column
        ' lookup fails.
        Row(DataColName & "_Time") = tr

    End Sub

    Public Sub MakeDataTable(Optional WeekEndson As String = "Sun")
        Dim DT As DataTable
        Dim CurrentD As Date

        Dim Column As String

        Dim DaysAdd As Integer

        ' Each call replaces the table, discarding any rows added before.
        _rosterTable = New DataTable()

        DT = _rosterTable
        DT.Columns.Add("SiteName")
        DT.Columns.Add("StaffName")
        DT.Columns.Add("Date", GetType(Date))

        _dateLabels.Clear()

        ' The seven day columns always start at the selected start date, counting forward one day
        ' at a time. Each day gets a text _Time column and a Single _Hrs column, and its label
        ' goes into _dateLabels in the same order.
        For DaysAdd = 0 To 6
            CurrentD = _dateRangeSelection.dtpStart.Value
            CurrentD = CurrentD.Date
            CurrentD = CurrentD.AddDays(DaysAdd)
            Column = CurrentD.ToString("d MMM yyyy")
            _dateLabels.Add(Column)
            DT.Columns.Add(Column & "_Time")
            DT.Columns.Add(Column & "_Hrs", GetType(System.Single))

        Next

        DT.Columns.Add("Hrs", GetType(System.Single))
        DT.Columns.Add("StaffCode")
        DT.Columns.Add("SiteCode")
        DT = Nothing
    End Sub

End Class
End Namespace
