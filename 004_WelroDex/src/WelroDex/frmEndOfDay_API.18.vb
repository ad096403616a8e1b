Imports WelroDex.modEnums
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form


    Private Sub RefreshDayNotes(reload As Boolean)
        ' The day is an offset from the period start, e.g. a start on the 1st with index 3 gives
        ' the 4th.
        Dim dayDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
        Dim lastSelector As Integer = SHIFT_SELECTOR_COUNT - 1
        For selector As Integer = 0 To lastSelector
            BuildRow(selector, dayDate)
        Next
        CreateHeaderLabel(StringTable.StringTable.GetMessageText(29224), ContentAlignment.MiddleLeft, 4, 106, True)
        CreateHeaderLabel(CStr(GetObjectByIndex(236348)), ContentAlignment.MiddleCenter, CType(GetPreviousDayButton(Me), Control).Right + 50, 60, True)
        CreateHeaderLabel(CStr(GetObjectByIndex(236392)), ContentAlignment.MiddleCenter, 120 + StripWidth + 15, 40, False)
        _isRefreshing = True

        If IsLeaveBookingEnabled() Then
            _comodMain.LoadLeaveDates(App.RosterHelpers.CurrentStaff, Me, _selectedDate.Year.ToString(), False, True)
            populateLeave()
        End If

        Dim departments As List(Of String) = GetUnconfirmedDepartments()
        Dim dayReady As Boolean = False
        If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso departments.Count > 0 Then
            ' Walked backwards so RemoveAt does not shift entries not yet checked. Departments
            ' that fail validation are dropped from the list passed to UpdateDay.
            For index As Integer = departments.Count - 1 To 0 Step -1
                dayReady = ValidateDayEntry(departments(index))
                If Not dayReady Then departments.RemoveAt(index)
            Next
            ' After the loop dayReady only holds the result for index 0. It is reset here so the
            ' day counts as ready when any department passed.
            If departments.Count > 0 Then dayReady = True
        Else
            dayReady = HasPendingDay()
        End If

        Call TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(mTimesheetAPIv2_0, modSession.Username, _comodFiles.StaffAPI, departments, mtTimesheetStartDate, miDayIndexBase14, _roster, _defaultClockTimes, _clockTimes,
                                                               dayReady, False, _currentDay, _comodFiles.GarviDex, _comodFiles.SiteSettings, _comodFiles.Groups(mtTimesheetStartDate), Nothing)
        ClampShiftSplits()
        RemoveOverlappingShifts(mTimesheetAPIv2_0, mtTimesheetStartDate.AddDays(miDayIndexBase14))
        BuildSalesGrid()

        ' The clocked-in warning applies only when a default pay method is set, the day is not
        ' confirmed, and the selected date is today.
        If _comodFiles.SiteSettings.TCP.DefaultPays.DefaultMethod <> 0 AndAlso Not DayIsConfirmed AndAlso DateDiff(DateInterval.Day, _selectedDate, Now) = 0 Then
            Dim lastStaff As Integer = GetStaffEntryCount(App.RosterHelpers.CurrentStaff) - 1
            For staffIndex As Integer = 0 To lastStaff
                If IsEntryTerminated(App.RosterHelpers.CurrentStaff(staffIndex)) Then Continue For
                If RosterRules2.StaffRosterHelpers.IsHiddenOnEod(modSession.Username, App.RosterHelpers.CurrentStaff(staffIndex).Code) Then Continue For
                Dim clockedIn As Boolean = False
                ' Once initialised, the edited clock times are checked rather than the defaults.
                If _isInitialized Then
                    clockedIn = IsClockedIn2(_clockTimes.Days(_currentDayIndex), _comodFiles.GarviDex, App.RosterHelpers.CurrentStaff(staffIndex).Code)
                Else
                    clockedIn = IsClockedIn2(_defaultClockTimes.Days(_currentDayIndex), _comodFiles.GarviDex, App.RosterHelpers.CurrentStaff(staffIndex).Code)
                End If
                If clockedIn Then
                    ' DefaultButton2 makes Cancel the default choice. Cancel runs the pending
                    ' update and closes the form, skipping the rest of the refresh.
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetObjectByIndex(624676)), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                        RunPendingUpdate()
                        Me.Close()
                        Exit Sub
                    End If
                    ' The warning is shown at most once, however many staff are still clocked in.
                    Exit For
                End If
            Next
        End If

        ResetLabelFonts()
        ' Detached so that loading notes in code does not call MarkChanged. It is re-attached
        ' below.
        RemoveHandler txtNotes.TextChanged, AddressOf MarkChanged
        Dim department As String = ""
        ' With no department filter, the notes come from the empty department key.
        If msDepartmentFilter.Count > 0 Then
            department = msDepartmentFilter(0)
        End If
        txtNotes.Text = mTimesheetAPIv2_0.Days(dayDate).DepartmentInfo(department).Notes.Replace(CStr(GetObjectByIndex(12150)), StringTable.StringTable.GetMessageText(4824))
        SetNotesReadOnly(Me, False)

        ' With several departments, the non-empty notes are combined, each prefixed with its
        ' department name. The box is made read-only because the text spans more than one
        ' department.
        If AreNotesByDepartment() AndAlso msDepartmentFilter.Count > 1 Then
            Dim notes As String = ""
            Dim lastIndex As Integer = msDepartmentFilter.Count - 1
            For index As Integer = 0 To lastIndex
                department = msDepartmentFilter(index)
                If mTimesheetAPIv2_0.Days(dayDate).DepartmentInfo(department).Notes <> "" Then
                    If notes <> "" Then notes = notes & CStr(GetObjectByIndex(4824))
                    notes = notes & department & CStr(GetObjectByIndex(25846)) & mTimesheetAPIv2_0.Days(dayDate).DepartmentInfo(department).Notes
                End If
            Next
            txtNotes.Text = notes
            SetNotesReadOnly(Me, True)
        End If

        ' Only a still-editable box is then locked by the confirmed state, so the combined view
        ' stays read-only.
        If Not txtNotes.ReadOnly Then
            SetNotesReadOnly(Me, DayIsConfirmed)
        End If
        AddHandler txtNotes.TextChanged, AddressOf MarkChanged

        modSportal.LoadSiteInfo(modSportal.SiteCodeForSportal(), Nothing)
        _clockCache = modSportal.GetSportalDailyNotes(modSession.Username, "", _selectedDate.Date, _selectedDate.Date, True, IsMidnightIncludedInBusinessHours(_comodFiles.GarviDex))
        ' A missing result becomes an empty list, so later lookups need no null check.
        If _clockCache Is Nothing Then
            _clockCache = New SortedList(Of Date, SortedList(Of String, String))()
        End If
        CType(GetHidePanelTimer(Me), System.Windows.Forms.Timer).Enabled = True
    End Sub

    Protected Sub btnLockDay_Click(sender As System.Object, e As System.EventArgs)
        If btnLockDay.Text = CStr(GetObjectByIndex(619590)) Then
            btnLockDay.Text = CStr(GetObjectByIndex(621360))
        Else
            btnLockDay.Text = CStr(GetObjectByIndex(619590))
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

        ' Cancelled is cleared only when the day is confirmed.
        If ConfirmDay(False, IsValidText(modSession.Username), Nothing, Nothing) Then
            Cancelled = False
            Me.Close()
        End If
    End Sub

    Public Sub populateLeave()
        Dim startDate As Date = _roster.StartDate
        Dim endDate As Date = _roster.EndDate
        Dim leaveDates As clsLeaveDates = CType(GetLeaveDatesInRange(_comodMain.gLeaveDates, startDate, endDate), clsLeaveDates)
        Call New clsLeaveHandler(_roster, leaveDates).PopulateLeave(Me, modEnums.enumRosterType.NORMAL_ROSTER, False)
    End Sub

    ''' <summary>
    ''' Options are re-read first so that writing them back changes only this flag.
    ''' </summary>
    Private Sub SyncLocalOptions(sender As Object, e As EventArgs) Handles chkHideRoleDept.CheckedChanged
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Time.HideRoleDept = chkHideRoleDept.Checked
        _comodSerialise.WriteLocOpts(Me)
        Me.Refresh()
    End Sub

    Public Sub LoadSalesbyDepartment()
        Dim dSalesbyDepartment As clUnSortedList(Of String, Double())
        Dim sDepartment As String
        Dim dSales As Double
        Dim dNewSales As Double
        dSalesbyDepartment = App.RosterHelpers.CurrentSales.LoadSalesForDepartment(_comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType, BaseDate.AddDays(_currentDayIndex), 0, msDepartmentFilter)
        ' With no POS data the grid and mbChanged are left untouched.
        If dSalesbyDepartment Is Nothing Then Exit Sub
        ' Each column header is a department name, and row 0 holds its takings.
        For iColumnIndex As Integer = 0 To grdSales.Columns.GetColumnCount(DataGridViewElementStates.None) - 1
            sDepartment = grdSales.Columns(iColumnIndex).HeaderText
            If dSalesbyDepartment.ContainsKey(sDepartment) = False Then Continue For
            ' An empty filter means every department is updated.
            If msDepartmentFilter.Count <> 0 AndAlso Not msDepartmentFilter.Contains(sDepartment) Then Continue For
            dSales = 0
            Try
                ' An empty or non-numeric cell counts as zero, so any new figure is written.
                dSales = CDbl(grdSales.Rows(0).Cells(iColumnIndex).Value)
            Catch
            End Try
            dNewSales = dSalesbyDepartment(sDepartment)(0)
            ' Compared at 4 decimals, so 12.34561 and 12.34559 (both 12.3456) do not mark the day
            ' changed.
            If Math.Round(dNewSales, 4) = Math.Round(dSales, 4) Then Continue For
            grdSales.Rows(0).Cells(iColumnIndex).Value = Math.Round(dNewSales, 4)
            mbChanged = True
        Next
        grdSales.Refresh()
    End Sub
End Class
End Namespace
