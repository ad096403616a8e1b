' Builds the end-of-day form's per-staff rows, then loads the selected day's timesheet, leave,
' sales and notes into it. RefreshDayNotes drives the order: it creates every row through
' BuildRow, decides which departments are ready, has the timesheet API update the day, and then
' fills the grid and notes. State such as mTimesheetAPIv2_0, mtTimesheetStartDate,
' miDayIndexBase14, msDepartmentFilter and mbChanged is shared across these methods. The lock
' button, the hide-role option and the sales loader each act on the state that RefreshDayNotes has
' already built. The row-building methods connect strip events to handlers on the form.
Imports WelroDex.modEnums
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the day view in a fixed order. Rows and headers come first, then leave, the
    ''' readiness check, the API update, shift cleanup, the sales grid, an optional clocked-in
    ''' prompt, the notes, and the daily-notes cache.
    ''' </summary>
    Private Sub RefreshDayNotes(reload As Boolean)
        ' The day is the timesheet start plus the day index, so a start on the 1st with index 2
        ' gives the 3rd.
        Dim dayDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
        Dim lastSelector As Integer = SHIFT_SELECTOR_COUNT - 1
        ' BuildRow writes one slot per selector in each row array, so those arrays must hold
        ' SHIFT_SELECTOR_COUNT slots.
        For selector As Integer = 0 To lastSelector
            BuildRow(selector, dayDate)
        Next
        CreateHeaderLabel(StringTable.StringTable.GetMessageText(29224), ContentAlignment.MiddleLeft, 4, 106, True)
        CreateHeaderLabel(CStr(GetObjectByIndex(236348)), ContentAlignment.MiddleCenter, CType(GetPreviousDayButton(Me), Control).Right + 50, 60, True)
        CreateHeaderLabel(CStr(GetObjectByIndex(236392)), ContentAlignment.MiddleCenter, 120 + StripWidth + 15, 40, False)
        _isRefreshing = True

        ' Leave is loaded for the whole year of the selected date only when leave booking is on,
        ' and populateLeave then narrows it to the roster's range.
        If _comodMain.gLeaveBookingEnabled() Then
            _comodMain.LoadLeaveDates(App.RosterHelpers.CurrentStaff, Me, _selectedDate.Year.ToString(), False, True)
            populateLeave()
        End If

        Dim departments As List(Of String) = GetUnconfirmedDepartments()
        Dim dayReady As Boolean = False
        If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso departments.Count > 0 Then
            ' The loop walks backwards so that RemoveAt never shifts an index still to be visited.
            ' For example, with three departments where only the middle one fails, two remain and
            ' dayReady ends True.
            For index As Integer = departments.Count - 1 To 0 Step -1
                dayReady = ValidateDayEntry(departments(index))
                If Not dayReady Then departments.RemoveAt(index)
            Next
            ' When every department is removed, dayReady keeps the last failed result, which is
            ' False.
            If departments.Count > 0 Then dayReady = True
        Else
            ' Without per-department end of day, readiness comes from HasPendingDay and the
            ' department list goes on unpruned.
            dayReady = HasPendingDay()
        End If

        ' UpdateDay receives both the live and the default clock times along with the pruned
        ' department list. The shift splits are then clamped, and overlaps are removed for the
        ' same date.
        Call TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(mTimesheetAPIv2_0, modSession.Username, _comodFiles.StaffAPI, departments, mtTimesheetStartDate, miDayIndexBase14, _roster, _defaultClockTimes, _clockTimes,
                                                               dayReady, False, _currentDay, _comodFiles.GarviDex, _comodFiles.SiteSettings, _comodFiles.Groups(mtTimesheetStartDate), Nothing)
        ClampShiftSplits()
        RemoveOverlappingShifts(mTimesheetAPIv2_0, mtTimesheetStartDate.AddDays(miDayIndexBase14))
        BuildSalesGrid()

        ' The prompt is considered only when a default pay method is set, the day is unconfirmed,
        ' and the selected date is today, meaning DateDiff counts zero day boundaries.
        If _comodFiles.SiteSettings.TCP.DefaultPays.DefaultMethod <> 0 AndAlso Not DayIsConfirmed AndAlso DateDiff(DateInterval.Day, _selectedDate, Now) = 0 Then
            Dim lastStaff As Integer = GetStaffEntryCount(App.RosterHelpers.CurrentStaff) - 1
            ' Terminated staff and staff hidden on end of day are skipped. Only the first
            ' clocked-in person triggers the prompt, so it appears at most once.
            For staffIndex As Integer = 0 To lastStaff
                If IsEntryTerminated(App.RosterHelpers.CurrentStaff(staffIndex)) Then Continue For
                If RosterRules2.StaffRosterHelpers.IsHiddenOnEod(modSession.Username, App.RosterHelpers.CurrentStaff(staffIndex).Code) Then Continue For
                Dim clockedIn As Boolean = False
                ' After initialisation the live clock times are checked, and before it the default
                ' clock times are checked.
                If _isInitialized Then
                    clockedIn = _clockTimes.Days(_currentDayIndex).IsClockedIn(_comodFiles.GarviDex, App.RosterHelpers.CurrentStaff(staffIndex).Code)
                Else
                    clockedIn = _defaultClockTimes.Days(_currentDayIndex).IsClockedIn(_comodFiles.GarviDex, App.RosterHelpers.CurrentStaff(staffIndex).Code)
                End If
                If clockedIn Then
                    ' Choosing Cancel runs the pending update and closes the form, which ends the
                    ' refresh before the notes load. Choosing OK lets the refresh continue.
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetObjectByIndex(624676)), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                        RunPendingUpdate()
                        Me.Close()
                        Exit Sub
                    End If
                    Exit For
                End If
            Next
        End If

        ResetLabelFonts()
        ' The handler is detached so that filling the box does not call MarkChanged, and it is
        ' reattached after the read-only state is settled.
        RemoveHandler txtNotes.TextChanged, AddressOf MarkChanged
        Dim department As String = ""
        ' The notes come from the first filtered department, or from the "" department when no
        ' filter is set.
        If msDepartmentFilter.Count > 0 Then
            department = msDepartmentFilter(0)
        End If
        ' A marker in the stored notes is replaced with message text before display.
        txtNotes.Text = mTimesheetAPIv2_0.Days(dayDate).DepartmentInfo(department).Notes.Replace(CStr(GetObjectByIndex(12150)), StringTable.StringTable.GetMessageText(4824))
        SetNotesReadonly(False)

        ' With notes kept per department and more than one department filtered, the box shows
        ' read-only combined text. Departments with empty notes are skipped. For example, A empty,
        ' B "x" and C "y" become B's name, a separator and "x", then a joiner, then C's name, a
        ' separator and "y".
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
            SetNotesReadonly(True)
        End If

        ' Only the single-department box can still be edited here, and it turns read-only once the
        ' day is confirmed.
        If Not txtNotes.ReadOnly Then
            SetNotesReadonly(DayIsConfirmed)
        End If
        AddHandler txtNotes.TextChanged, AddressOf MarkChanged

        modSportal.LoadSiteInfo(modSportal.SiteCodeForSportal(), Nothing)
        ' The cache covers the selected date alone. A Nothing result is replaced with an empty
        ' list, so later reads always find a list.
        _clockCache = modSportal.GetSportalDailyNotes(modSession.Username, "", _selectedDate.Date, _selectedDate.Date, True, _comodMain.BusinessHoursIncludeMidnight(_comodFiles.GarviDex))
        If _clockCache Is Nothing Then
            _clockCache = New SortedList(Of Date, SortedList(Of String, String))()
        End If
        CType(GetHidePanelTimer(Me), System.Windows.Forms.Timer).Enabled = True
    End Sub

    Protected Sub btnLockDay_Click(sender As System.Object, e As System.EventArgs)
        ' The caption flips between two texts before any other check, so it changes even when
        ' capture is in progress or ConfirmDay fails.
        If btnLockDay.Text = CStr(GetObjectByIndex(619590)) Then
            btnLockDay.Text = CStr(GetObjectByIndex(621360))
        Else
            btnLockDay.Text = CStr(GetObjectByIndex(619590))
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

        ' The form closes with Cancelled set to False only when ConfirmDay returns True.
        If ConfirmDay(False, RosterSerialisation.RosterBridge.IsSupported(modSession.Username), Nothing, Nothing) Then
            Cancelled = False
            Me.Close()
        End If
    End Sub

    Public Sub populateLeave()
        Dim startDate As Date = _roster.StartDate
        Dim endDate As Date = _roster.EndDate
        ' Only leave dates inside the roster's start-to-end range are passed to the handler, which
        ' fills the form as a normal roster.
        Dim leaveDates As clsLeaveDates = _comodMain.gLeaveDates.MakeFilteredListByDateRange(startDate, endDate)
        Call New clsLeaveHandler(_roster, leaveDates).PopulateLeave(Me, modEnums.enumRosterType.NORMAL_ROSTER, False)
    End Sub

    Private Sub SyncLocalOptions(sender As Object, e As EventArgs) Handles chkHideRoleDept.CheckedChanged
        ' The saved options are read first, so the write keeps the other stored values and changes
        ' only HideRoleDept.
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Time.HideRoleDept = chkHideRoleDept.Checked
        _comodSerialise.WriteLocOpts(Me)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Copies each department's first sales figure into row 0 of the grid. A column is skipped when
    ''' its header has no sales, or when a filter is set and the header is outside it.
    ''' </summary>
    Public Sub LoadSalesbyDepartment()
        Dim dSalesbyDepartment As clUnSortedList(Of String, Double())
        Dim sDepartment As String
        Dim dSales As Double
        Dim dNewSales As Double
        ' Sales are loaded for BaseDate plus the current day index. If nothing comes back, the
        ' grid is left as it was.
        dSalesbyDepartment = App.RosterHelpers.CurrentSales.LoadSalesForDepartment(_comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType, BaseDate.AddDays(_currentDayIndex), 0, msDepartmentFilter)
        If dSalesbyDepartment Is Nothing Then Exit Sub
        For iColumnIndex As Integer = 0 To grdSales.Columns.GetColumnCount(DataGridViewElementStates.None) - 1
            sDepartment = grdSales.Columns(iColumnIndex).HeaderText
            If dSalesbyDepartment.ContainsKey(sDepartment) = False Then Continue For
            If msDepartmentFilter.Count <> 0 AndAlso Not msDepartmentFilter.Contains(sDepartment) Then Continue For
            dSales = 0
            Try
                ' A cell that cannot be read as a number counts as 0.
                dSales = CDbl(grdSales.Rows(0).Cells(iColumnIndex).Value)
            Catch
            End Try
            dNewSales = dSalesbyDepartment(sDepartment)(0)
            ' Values are compared at four decimals, so 120.00004 and 120.00001 both round to
            ' 120.0000 and nothing is written. Only a real change sets mbChanged.
            If Math.Round(dNewSales, 4) = Math.Round(dSales, 4) Then Continue For
            grdSales.Rows(0).Cells(iColumnIndex).Value = Math.Round(dNewSales, 4)
            mbChanged = True
        Next
        grdSales.Refresh()
    End Sub

    ''' <summary>
    ''' Builds every control of row i: the shift strip, the clock strip above it, the name label,
    ''' the hours label and the cost label. The five row arrays must already hold more than i
    ''' slots. The layout is the faster end-of-day form's: during capture rows are 22 +
    ''' HeaderHeight + RowHeight pixels apart, otherwise 36 + RowHeight, and the clock strip takes
    ''' the RowHeight pixels above the shift strip. Strip names end in "_i", which the strip
    ''' handlers split to find the row.
    ''' </summary>
    Private Sub BuildRow(ByVal i As Integer, ByVal dayDate As Date)

        ' Odd rows get the alternate shading.
        Dim isAltRow As Boolean = (i Mod 2 = 1)
        Dim businessHours As clGarviDexSettings.clBusHours = _comodFiles.GarviDex.BusinessHours
        Dim rowTop As Integer
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' TopMargin already holds the first clock strip, so rows start right at it.
            rowTop = TopMargin + i * (22 + HeaderHeight + RowHeight)
        Else
            ' Outside capture, the extra RowHeight minus 1 leaves room for row 0's clock strip.
            ' With TopMargin 10, RowHeight 20 and i 2, the top is 10 + 112 + 19 = 141, and the
            ' clock strip then spans 122 to 142.
            rowTop = TopMargin + i * (36 + RowHeight) + RowHeight - 1
        End If

        ' The shift strip takes the role lists for this pay group and day, plus the department
        ' lists and the last-insert-minute callbacks.
        _rosterStrips(i) = New RosterStripAPIv2_0(isAltRow, GetType(ObsaTo.Core.Timesheet.Shift), dayDate, businessHours.Span, 6, businessHours.BlockLength, _comodFiles.LocOpts.MinShiftMinutes, 0,
                                                  AllRoleNamesAPIv2_0(False, _payGroup, True, _currentDayIndex, False), AllRoleTextColoursAPIv2_0(False, _payGroup, True, _currentDayIndex, False), AllRoleFillColoursAPIv2_0(False, _payGroup, True, _currentDayIndex, False),
                                                  modRolesDepts.AllDeptNames(), modRolesDepts.AllDeptTextColours(), modRolesDepts.AllDeptFillColours(), String.Empty, 60,
                                                  Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftTextColour), Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftFillColour),
                                                  Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftTextColour), Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftFillColour),
                                                  False, False, False, False, AddressOf GetLastInsertShiftMinutes, AddressOf SetLastInsertShiftMinutes, False, "", _comodFiles.GarviDex.EndOfDayByDepartment, False, True)
        ' The clock strip gets no department lists and no shift-ref callbacks.
        ClockStrips(i) = New RosterStripAPIv2_0(isAltRow, GetType(ObsaTo.Core.ClockTimes.ClockTime), dayDate, businessHours.Span, 6, businessHours.BlockLength, _comodFiles.LocOpts.MinShiftMinutes, 0,
                                                AllRoleNamesAPIv2_0(False, _payGroup, True, _currentDayIndex, False), AllRoleTextColoursAPIv2_0(False, _payGroup, True, _currentDayIndex, False), AllRoleFillColoursAPIv2_0(False, _payGroup, True, _currentDayIndex, False),
                                                Nothing, Nothing, Nothing, String.Empty, 60, ActiveBackColour, ActiveForeColour, ActiveBackColour, ActiveForeColour,
                                                False, False, False, False, Nothing, Nothing, False, "", False, False, True)
        businessHours = Nothing

        ' During capture the clock strip is read-only and hides mobile clock details.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ClockStrips(i).SetReadOnlySplit(True, "")
            ClockStrips(i).ShowMobileClockInfo = False
        Else
            ' Outside capture the clock strip stays on the form but is disabled.
            ClockStrips(i).Enabled = False
        End If
        ClockStrips(i).ForceSmallFont = True

        _rosterStrips(i).Name = "shift_" & CStr(i)
        ' The form's read-only flag and note apply to every shift strip.
        _rosterStrips(i).SetReadOnlySplit(IsReadOnly, ReadOnlyNote)
        _rosterStrips(i).Parent = GetShiftControlParent()
        _rosterStrips(i).SetBounds(120, rowTop, StripWidth, 22)
        _rosterStrips(i).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        ClockStrips(i).Name = "clock_" & CStr(i)
        ClockStrips(i).Parent = GetShiftControlParent()
        ' The clock strip fills the gap above the shift strip and overlaps its top by one pixel.
        ClockStrips(i).SetBounds(120, rowTop - RowHeight + 1, StripWidth, Math.Max(RowHeight, 0) + 1)
        ClockStrips(i).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ' When RowHeight is zero or less the clock strip is hidden. Math.Max still gives it a
        ' height of at least 1.
        ClockStrips(i).Visible = RowHeight > 0

        ' Selection, action, new-shift-ref and manual-entry events from each shift strip go to
        ' form handlers.
        AddHandler _rosterStrips(i).SelectionChanged, AddressOf RefreshRosterStrip
        AddHandler _rosterStrips(i).ActionClicked, AddressOf ApplyPaidShiftTimes
        AddHandler _rosterStrips(i).GetNewShiftRef, AddressOf LoadNewShiftRef
        AddHandler _rosterStrips(i).ManualEntry, AddressOf EditStripShift

        ' During capture the shift strip and clock strip drop their shared borders and the clock
        ' strip shows no text. The clock strip's mouse events are routed to the form's strip mouse
        ' handlers.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            _rosterStrips(i).NoTopBorder = True
            ClockStrips(i).NoBottomBorder = True
            ClockStrips(i).NoText = True
            AddHandler ClockStrips(i).Refer_MouseDown, AddressOf StripMouseDown
            AddHandler ClockStrips(i).Refer_MouseMove, AddressOf StripMouseUp
            AddHandler ClockStrips(i).Refer_MouseUp, AddressOf StripMouseRelease
        End If

        HeaderLabels(i) = New Label
        HeaderLabels(i).Name = "lblStaff_" & CStr(i)
        HeaderLabels(i).Parent = GetShiftControlParent()
        HeaderLabels(i).TextAlign = ContentAlignment.MiddleLeft
        HeaderLabels(i).AutoEllipsis = True
        HeaderLabels(i).SetBounds(4, rowTop, 106, 22)

        ' The hours label moves up when the cost label is shown beneath it.
        StatusLabels(i) = New Label
        StatusLabels(i).Name = "lblHours_" & CStr(i)
        StatusLabels(i).Parent = GetShiftControlParent()
        StatusLabels(i).TextAlign = ContentAlignment.MiddleRight
        StatusLabels(i).SetBounds(120 + StripWidth + 10, If(IsCompact, rowTop - 1, rowTop + 5), 50, 13)
        StatusLabels(i).Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ' Compact rows also shrink the hours label to 7 points.
        If IsCompact Then
            StatusLabels(i).Font = New Font(StatusLabels(i).Font.Name, 7.0F, FontStyle.Regular)
        End If
        tipMain.SetToolTip(StatusLabels(i), "")

        DetailLabels(i) = New Label
        DetailLabels(i).Name = "lblCost_" & CStr(i)
        DetailLabels(i).AutoSize = False
        DetailLabels(i).Font = New Font(DetailLabels(i).Font.Name, 7.0F, FontStyle.Regular)
        DetailLabels(i).SetBounds(120 + StripWidth + 10, rowTop + 9, 50, 13)
        DetailLabels(i).TextAlign = ContentAlignment.MiddleRight
        ' The cost label is shown only in compact rows, directly under the hours label.
        DetailLabels(i).Visible = IsCompact
        DetailLabels(i).Parent = GetShiftControlParent()
        DetailLabels(i).Anchor = AnchorStyles.Top Or AnchorStyles.Right

        ' Rebrand colours are applied with the rest of the rows by the rebrand pass.

    End Sub

    ''' <summary>
    ''' The strip's GetNewShiftRef hands its shift over as Object; the new shift is made by
    ''' LoadShiftFromStrip and handed back.
    ''' </summary>
    Private Sub LoadNewShiftRef(ByVal sender As Object, ByRef shiftRef As Object)
        Dim newShift As Timesheet.Shift = Nothing
        LoadShiftFromStrip(sender, newShift)
        ' The caller receives whatever newShift holds after LoadShiftFromStrip returns.
        shiftRef = newShift
    End Sub
End Class
End Namespace
