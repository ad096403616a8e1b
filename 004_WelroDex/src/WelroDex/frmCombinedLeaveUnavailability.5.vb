' Builds a staff filter and applies it to the calendar, the two request grids and the staff combo
' of the leave and unavailability view. MakeFilteredStaffList fills SelectedStaff from the staff
' combo or the department selection and sets _calendarDirty. ApplyFilters then reads
' _calendarDirty, _filtersApplied and _gridsReady to pick how much to refresh. OpenLeaveDialog
' sets _filtersApplied, rereads the data and calls ApplyFilters. GetRosterWeekForDate maps a date
' to week 1 or 2 of a two-week cycle.
Namespace WelroDex
    Partial Public Class frmCombinedLeaveUnavailability
        Inherits Form
        Implements Global.Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

        Public Sub MakeFilteredStaffList()
            ' With no filters, every DepartmentLookup key not already present is added, unless the
            ' list already holds one fewer entry than the lookup.
            If Not FiltersPresent() Then
                If SelectedStaff.Count <> DepartmentLookup.Keys.Count - 1 Then
                    For Each key As String In DepartmentLookup.Keys
                        If Not SelectedStaff.Contains(key) Then
                            SelectedStaff.Add(key)
                        End If
                    Next
                End If
            Else
                ' The list is rebuilt from scratch. A staff pick past the first combo entry wins
                ' over any department selection.
                SelectedStaff.Clear()
                If cmbstaff.SelectedIndex > 0 Then
                    SelectedStaff.Add(CStr(cmbstaff.SelectedValue))
                ElseIf _comodFiles.Depts.Use Then
                    For Each DeptOrUser As Object In cmbDeptFilter.SelectedItems
                        ' During capture, departments are checked against AllowedDepartments
                        ' instead of the keys of _departmentStaff.
                        If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
                            If Not _departmentStaff.ContainsKey(CStr(DeptOrUser)) Then Continue For
                        ElseIf Not AllowedDepartments.Contains(CStr(DeptOrUser)) Then
                            Continue For
                        End If
                        For Each fullName As String In _departmentStaff(DeptOrUser.ToString)
                            ' Staff listed under several selected departments are added only once.
                            If Not SelectedStaff.Contains(fullName) Then
                                SelectedStaff.Add(fullName)
                            End If
                        Next
                    Next
                End If
            End If
            ' Forces the next ApplyFilters call down its full refresh branch.
            _calendarDirty = True
        End Sub

        Public Sub ApplyFilters()
            ' Guards against nested calls while a filter pass is running.
            If _isFiltering Then Exit Sub
            _isFiltering = True
            ' The branches are checked in priority order, and each clears only its own flag. If
            ' _calendarDirty and _filtersApplied are both set, one call does the full refresh and
            ' leaves _filtersApplied for the next call.
            If _calendarDirty Then
                FilterStaffDropDown()
                FilterCalendar()
                FilterRequests()
                FilterUnavailability()
                ' Runs after FilterStaffDropDown and FilterUnavailability, so leave rows follow
                ' the rebuilt combo and styles.
                LoadStaffLeaves(True)
                _calendarDirty = False
            ElseIf _filtersApplied Then
                FilterCalendar()
                FilterRequests()
                FilterStaffOnLeave()
                _filtersApplied = False
            ElseIf _gridsReady Then
                FilterCalendar()
                FilterRequests()
                FilterUnavailability()
                _gridsReady = False
            Else
                ' Fallback pass that refreshes only the calendar and requests and resets all three
                ' flags.
                FilterCalendar()
                FilterRequests()
                _calendarDirty = False
                _filtersApplied = False
                _gridsReady = False
            End If
            _isFiltering = False
        End Sub

        Public Sub FilterStaffOnLeave()
            LoadStaffLeaves(True)
        End Sub

        Public Sub FilterUnavailability()
            ApplyAvailabilityStyles()
        End Sub

        Public Sub FilterRequests()
            Dim bil As Boolean
            Dim RowFullName As Object
            Dim rowStatus As String
            Dim grd As C1.Win.C1FlexGrid.C1FlexGrid
            ' The same row filter is applied to both the pending and the confirmed or declined
            ' request grids.
            For Each grd In {grdRequests, grdConfirmedDeclinedRequests}
                With grd
                    ' Redraw is restored only if it was on, so a caller that already suspended
                    ' drawing keeps it off.
                    Dim wasRedrawing As Boolean = .Redraw
                    .Redraw = False
                    ' Rows are filtered only when the grid has the name column. Column layout and
                    ' panel sizing still run without it.
                    If grd.Cols.IndexOf(CStr(LookupString(537026))) >= 0 Then
                        For length1 As Integer = .Rows.Fixed To .Rows.Count - 1
                            RowFullName = .Item(length1, CStr(LookupString(537026)))
                            rowStatus = CStr(.Item(length1, CStr(Global.StringTable.StringTable.GetMessageText(178570))))
                            bil = True
                            ' During capture, an empty SelectedStaff hides every row. Otherwise an
                            ' empty list shows all rows.
                            If Global.AppSettings.ControlHelpers.CaptureInProgress Then
                                bil = SelectedStaff.Contains(RowFullName.ToString)
                            Else
                                bil = If(SelectedStaff.Count <> 0, SelectedStaff.Contains(RowFullName.ToString), True)
                            End If
                            ' The checkboxes override the staff match: one hides rows whose status
                            ' equals _excludedStatus, the other hides all other rows, and both
                            ' together hide everything.
                            If chkExcludeUnAvailability.Checked AndAlso rowStatus = _excludedStatus Then
                                bil = False
                            End If
                            If chkExcludeLeaveBooking.Checked AndAlso rowStatus <> _excludedStatus Then
                                bil = False
                            End If
                            .Rows(length1).Visible = bil
                        Next
                    End If
                    ShowColsForGrid(grd)
                    FitRequestPanelToGrid(grd)
                    If wasRedrawing Then .Redraw = True
                End With
            Next grd
        End Sub

        Public Sub FilterCalendar()
            LoadCalendar()
        End Sub

        Public Sub FilterStaffDropDown()
            Dim stn As String
            Dim dd As Dictionary(Of String, String)
            Dim length1 As Integer
            ' The list is rebuilt only while the first combo entry is selected, so a chosen staff
            ' member keeps the current list.
            If cmbstaff.SelectedIndex <> 0 Then Exit Sub
            ' Detached so rebinding the data source does not fire the handler; it is reattached at
            ' the end.
            RemoveHandler cmbstaff.SelectedIndexChanged, AddressOf cmbDeptFilter_Expanded
            If DeptFilterPresent() Then
                dd = New Dictionary(Of String, String)
                For length1 = 0 To DepartmentLookup.Keys.Count - 1
                    stn = DepartmentLookup.Keys.ElementAtOrDefault(length1)
                    ' Keeps selected staff plus the entry with an empty key.
                    If SelectedStaff.Contains(stn) OrElse stn = "" Then
                        dd.Add(stn, DepartmentLookup(stn))
                    End If
                Next
                ' The old binding is dropped before a new BindingSource is assigned.
                cmbstaff.DataSource = Nothing
                With cmbstaff
                    .Sorted = False
                    .DataSource = New BindingSource(dd, Nothing)
                    .DisplayMember = CStr(Global.StringTable.StringTable.GetMessageText(32212))
                    .ValueMember = CStr(Global.StringTable.StringTable.GetMessageText(243714))
                End With
            Else
                cmbstaff.DataSource = Nothing
                With cmbstaff
                    .Sorted = False
                    .DataSource = New BindingSource(DepartmentLookup, Nothing)
                    .DisplayMember = CStr(LookupString(32212))
                    .ValueMember = CStr(LookupString(243714))
                End With
            End If
            AddHandler cmbstaff.SelectedIndexChanged, AddressOf cmbDeptFilter_Expanded
        End Sub

        Public Function DeptFilterPresent() As Boolean
            Dim bil As Boolean
            If _comodFiles.Depts.Use Then
                ' True only when the department feature is on and not every department item is
                ' selected.
                bil = Not (cmbDeptFilter.SelectedItems.Count = cmbDeptFilter._Items.Count)
            Else
                bil = False
            End If
            Return bil
        End Function

        ''' <summary>
        ''' The date, all-day flag and ids are ignored; the whole calendar is reloaded.
        ''' </summary>
        Private Sub ReloadCalendar(ByVal appointmentDate As Date, ByVal allDay As Boolean, ByRef ids As Integer())
            LoadCalendar()
        End Sub

        Private Sub OpenLeaveDialog(ByVal DateStarted As Date, ByVal DateEnded As Date)
            Dim leaveForm As Object
            ' The capture flag chooses which leave form class is built; both get the same
            ' arguments.
            If Global.AppSettings.ControlHelpers.CaptureInProgress Then
                leaveForm = New frmNewLookLeaveSpecific(DateStarted, DateEnded, Me, "", "", CStr(LookupString(12132)), False)
            Else
                leaveForm = New frmLeaveSpecific(DateStarted, DateEnded, Me, "", "", CStr(LookupString(12132)), False)
            End If
            ' Reads a nested property through late binding. When it is zero, a message is shown
            ' and the form is disposed without being displayed.
            If CallByName(CallByName(leaveForm, CStr(Global.StringTable.StringTable.GetMessageText(217208)), CallType.Get), CStr(Global.StringTable.StringTable.GetMessageText(29330)), CallType.Get) = 0 Then
                MessageBox.modMessageBox.Show(Me, CStr(LookupString(681680)), CStr(LookupString(681770)), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                CType(leaveForm, IDisposable).Dispose()
                Exit Sub
            End If
            If leaveForm.ShowDialog(Me) = DialogResult.OK Then
                ' Set before ApplyFilters so that, unless the calendar is dirty, the
                ' staff-on-leave branch runs.
                _filtersApplied = True
                ReadLeaveAndAvailability(True)
                ApplyFilters()
            End If
            ' Reached after both OK and cancel, so the dialog is always disposed here.
            CType(leaveForm, IDisposable).Dispose()
            leaveForm = Nothing
        End Sub

        Public Function GetRosterWeekForDate(ByVal AvStartDate As Date, ByVal ThisDate As Date) As Integer
            Dim StartDateOfVeryFirstWeek As Date
            ' Fortnightly rosters count from the site's first timesheet date; other rosters count
            ' from AvStartDate.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                StartDateOfVeryFirstWeek = _comodFiles.SiteSettings.StartDateOfFirstTimesheet
                ' This gives (Floor(days / 7) And 1) + 1. For example, 10 days gives week 2 and 17
                ' days week 1. Dates before the start also give 1 or 2.
                Return (CInt(Math.Floor(DateDiff(DateInterval.Day, StartDateOfVeryFirstWeek, ThisDate) / 7)) And 1) + 1
            Else
                ' For example, 7 days after AvStartDate gives Floor(1) = 1, 1 And 1 = 1, so week
                ' 2. Three days before it gives Floor(-0.43) = -1, -1 And 1 = 1, also week 2.
                Return (CInt(Math.Floor(DateDiff(DateInterval.Day, AvStartDate, ThisDate) / 7)) And 1) + 1
            End If
        End Function
    End Class
End Namespace
