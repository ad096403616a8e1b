' InitialiseForm fills a combined leave and unavailability form with staff, departments and
' bookable roles, then loads the leave and availability data and applies the filters. It reads the
' staff list, site settings and the pay group for SelectedDate. From these it builds several
' shared collections: DepartmentLookup (staff code to shown name), SelectedStaff,
' AllowedDepartments, _leaveCodeGroups (staff code to department names), _departmentStaff
' (department name to staff codes) and _departmentStaffLists (applicable group to role names).
' Those collections must be complete before ReadLeaveAndAvailability, MakeFilteredStaffList and
' ApplyFilters run. _deptFilterRefreshing stays True for the whole build.
Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits Form
    Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

    Private _leaveBookingEnabled As Boolean
    ''' <summary>
    ''' Keyed by department name, holding the codes of active staff in that department. Only filled
    ''' when departments are in use, and then every allowed department gets a key, even one with no
    ''' staff.
    ''' </summary>
    Private _departmentStaff As New SortedList(Of String, List(Of String))

    Public Sub InitialiseForm()
        Dim siteStaff As ObsaTo.Core.StaffList
        Dim printStaff As ObsaTo.Core.StaffList
        Dim payGroup As clGroups.clPayGroup
        Dim roleIndex As Integer
        Dim groupIndex As Integer
        Dim roleName As String
        Dim groupName As String
        Dim staffIndex As Integer
        Dim staffCode As String
        Dim staffName As String
        Dim displayName As String
        Dim deptIndex As Integer
        Dim staffDeptIndex As Integer
        Dim staffDepts As List(Of String)
        Dim deptName As String
        Dim dept As clGarviDexSettings.clDepartment

        ' This flag is cleared only on the last line, so the early close after a failed staff read
        ' leaves it set.
        _deptFilterRefreshing = True

        InitRequestGrids()
        InitAvailabilityGrid()

        siteStaff = Nothing
        printStaff = Nothing
        ' If the staff read fails, the form closes and nothing below runs. printStaff is set to
        ' Nothing first and is the value the later conversion into mStaff reads.
        If Not _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, "", mStaff, siteStaff, printStaff, False, False, False, True, True, False, True, Nothing, False) Then
            Me.Close()
            Exit Sub
        End If

        If modSportal.LoadSiteInfo(modSportal.SiteCodeForSportal(), Nothing) Then
            ' IsSiteDisabled holds whether SiteIsLive equals message text 12138. Only when it is
            ' True are the leave-booking and availability flags and the leave codes read, so
            ' otherwise they keep their earlier values.
            IsSiteDisabled = modSportal.SportalSiteRec.SiteIsLive = StringTable.StringTable.GetMessageText(12138)
            If IsSiteDisabled Then
                _leaveBookingEnabled = modSportal.SportalSiteRec.LeaveBookingEnabled = StringTable.StringTable.GetMessageText(12138)
                AvailabilityOff = modSportal.SportalSiteRec.AvailabilityEnabled = StringTable.StringTable.GetMessageText(12138)
                _leaveCodes = clsSportalLeavecodes.GetLeaveOrAccrualCodesFromSportal(_captionText, StringTable.StringTable.GetMessageText(78944))
            End If
        End If

        ' Only roles in the pay group for SelectedDate with AllowBook count. Each of their
        ' applicable group names maps to a list of role names with no duplicates, so a role
        ' listing the same group twice is stored once.
        payGroup = _comodFiles.Groups.GetPayGroupAt(SelectedDate)
        _roleNames.Clear()
        For roleIndex = 0 To payGroup.Roles.Count - 1
            If payGroup.Roles(roleIndex).AllowBook Then
                roleName = payGroup.Roles(roleIndex).Name
                _roleNames.Add(roleName)
                For groupIndex = 0 To payGroup.Roles(roleIndex).ApplicGroups.Count - 1
                    groupName = payGroup.Roles(roleIndex).ApplicGroups(groupIndex)
                    If Not _departmentStaffLists.ContainsKey(groupName) Then
                        _departmentStaffLists.Add(groupName, New List(Of String))
                    End If
                    If Not _departmentStaffLists(groupName).Contains(roleName) Then
                        _departmentStaffLists(groupName).Add(roleName)
                    End If
                Next
            End If
        Next
        ' True when at least one role allows booking. It decides further down whether the booked
        ' tab, the exclusion boxes and the calendar's date-range handler are kept.
        HasRequestedLeaves = _roleNames.Count > 0

        CType(GetLblLeaveCount(Me), Control).Visible = _leaveBookingEnabled
        CType(GetLblUnavailabilityCount(Me), Control).Visible = AvailabilityOff
        CType(GetPnlRequests(Me), Control).Visible = ShouldReload()

        ' mStaff is replaced with the converted print list and sorted before any lookup is built,
        ' so every later pass walks the sorted order.
        mStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(printStaff)
        mStaff.Sort(False, False)

        DepartmentLookup.Clear()
        _leaveCodeGroups.Clear()
        _departmentStaff.Clear()
        SelectedStaff.Clear()
        ' The empty-key entry goes in before any staff code, so it is already present when the
        ' combo is bound.
        DepartmentLookup.Add("", StringTable.StringTable.GetMessageText(515298))

        ' Without departments, every non-terminated staff member is listed once. SelectedStaff is
        ' not filled on this path.
        If Not _comodFiles.Depts.Use Then
            For staffIndex = 0 To mStaff.Count - 1
                staffCode = mStaff(staffIndex).Code
                If Not IsEntryTerminated(mStaff(staffIndex)) Then
                    If Not DepartmentLookup.ContainsKey(staffCode) Then
                        staffName = mStaff.FullNameFromCode(staffCode, False, True, False, False)
                        displayName = RosterRules2.StaffRosterHelpers.GetStaffDisplayName(_captionText, staffCode)
                        ' The display name is appended between message texts 44902 and 16844 only
                        ' when it is non-empty and differs from the full name ignoring case. For
                        ' example, "SMITH, JOHN" with display name "John Smith" gets the suffix,
                        ' while "John Smith" compared with "JOHN SMITH" does not.
                        If displayName <> "" AndAlso displayName.ToUpper() <> staffName.ToUpper() Then
                            staffName = staffName & StringTable.StringTable.GetMessageText(44902) & displayName & StringTable.StringTable.GetMessageText(16844)
                        End If
                        DepartmentLookup.Add(staffCode, staffName)
                    End If
                End If
            Next
        End If

        If _comodFiles.Depts.Use Then
            AllowedDepartments.Clear()
            cmbDeptFilter.Clear()
            For deptIndex = 0 To _comodFiles.Depts.Items.Count - 1
                ' A department is offered when restrictions are ignored or the logged-in user
                ' passes the access check for it. Each offered department is added to the filter
                ' already checked, and AllowedDepartments mirrors that list.
                If IgnoreDeptRestrictions() OrElse _comodMain.CheckUserAccessCanAccessDepartment(_comodFiles.Access, _comodFiles.Access.LoggedInUserIndex, IsAccessSystemEngineer(_comodFiles.Access), _comodFiles.Depts.Items(deptIndex).Name, App.RosterHelpers.DefaultSiteName) Then
                    cmbDeptFilter.Add(_comodFiles.Depts.Items(deptIndex).Name, True)
                    ' The index _Items.Count - 1 addresses the item added on the line above.
                    cmbDeptFilter.SetItemChecked(cmbDeptFilter._Items.Count - 1, True)
                    AllowedDepartments.Add(_comodFiles.Depts.Items(deptIndex).Name)
                End If
            Next

            For staffIndex = 0 To mStaff.Count - 1
                staffCode = mStaff(staffIndex).Code
                If Not IsEntryTerminated(mStaff(staffIndex)) Then
                    staffDepts = RosterRules2.StaffRosterHelpers.GetStaffDepartments(_captionText, mStaff(staffIndex).Code)
                    ' Staff with no departments are still listed and selected, so they are not
                    ' lost behind the department filter.
                    If staffDepts.Count = 0 Then
                        If Not DepartmentLookup.ContainsKey(staffCode) Then
                            staffName = mStaff.FullNameFromCode(staffCode, False, True, False, False)
                            displayName = RosterRules2.StaffRosterHelpers.GetStaffDisplayName(_captionText, staffCode)
                            If displayName <> "" AndAlso displayName.ToUpper() <> staffName.ToUpper() Then
                                staffName = staffName & StringTable.StringTable.GetMessageText(44902) & displayName & StringTable.StringTable.GetMessageText(16844)
                            End If
                            DepartmentLookup.Add(staffCode, staffName)
                            If Not SelectedStaff.Contains(staffCode) Then
                                SelectedStaff.Add(staffCode)
                            End If
                        End If
                    End If
                    For staffDeptIndex = 0 To staffDepts.Count - 1
                        deptName = staffDepts(staffDeptIndex)
                        ' Departments the user may not access are skipped. A staff member whose
                        ' departments are all disallowed appears in no lookup.
                        If AllowedDepartments.Contains(deptName) Then
                            If Not DepartmentLookup.ContainsKey(staffCode) Then
                                staffName = mStaff.FullNameFromCode(staffCode, False, True, False, False)
                                displayName = RosterRules2.StaffRosterHelpers.GetStaffDisplayName(_captionText, staffCode)
                                If displayName <> "" AndAlso displayName.ToUpper() <> staffName.ToUpper() Then
                                    staffName = staffName & StringTable.StringTable.GetMessageText(44902) & displayName & StringTable.StringTable.GetMessageText(16844)
                                End If
                                DepartmentLookup.Add(staffCode, staffName)
                                If Not SelectedStaff.Contains(staffCode) Then
                                    SelectedStaff.Add(staffCode)
                                End If
                            End If
                            If Not _leaveCodeGroups.ContainsKey(staffCode) Then
                                _leaveCodeGroups.Add(staffCode, New List(Of String))
                            End If
                            If Not _leaveCodeGroups(staffCode).Contains(deptName) Then
                                _leaveCodeGroups(staffCode).Add(deptName)
                            End If
                            If Not _departmentStaff.ContainsKey(deptName) Then
                                _departmentStaff.Add(deptName, New List(Of String))
                            End If
                            If Not _departmentStaff(deptName).Contains(staffCode) Then
                                _departmentStaff(deptName).Add(staffCode)
                            End If
                        End If
                    Next
                End If
            Next

            ' This pass adds empty lists so that every allowed department has a key in
            ' _departmentStaff.
            For deptIndex = 0 To _comodFiles.Depts.Items.Count - 1
                dept = _comodFiles.Depts.Items(deptIndex)
                If AllowedDepartments.Contains(dept.Name) Then
                    If Not _departmentStaff.ContainsKey(dept.Name) Then
                        _departmentStaff.Add(dept.Name, New List(Of String))
                    End If
                End If
            Next

            ' Called only on the department path. The base version does nothing.
            LoadNewLookDepts()
        Else
            CType(GetPnlDepts(Me), Control).Visible = False
        End If

        ' WinForms throws if Sorted is set on a ComboBox that still has a DataSource, so the
        ' binding is cleared first. Binding through a BindingSource over the lookup exposes its
        ' key/value pairs.
        cmbstaff.DataSource = Nothing
        With cmbstaff
            .Sorted = False
            .DataSource = New BindingSource(DepartmentLookup, Nothing)
            .DisplayMember = StringTable.StringTable.GetMessageText(32212)
            .ValueMember = StringTable.StringTable.GetMessageText(243714)
        End With

        ' These run after all lookups are built, because reading, filtering and applying filters
        ' depend on them.
        ReadLeaveAndAvailability(True)
        MakeFilteredStaffList()
        ApplyFilters()

        ' The requests-grid checkbox is shown if either leave booking or the availability flag is
        ' on.
        chkShowRequestsGrid.Visible = _leaveBookingEnabled OrElse AvailabilityOff

        ' With no bookable role, the booked tab is removed, both exclusion boxes are hidden and
        ' unchecked so they cannot filter anything, and range selection on the calendar no longer
        ' opens the leave dialog.
        If Not HasRequestedLeaves Then
            tcLeave.TabPages.Remove(CType(GetTpStaffBooked(Me), TabPage))
            CType(GetChkExcludeLeaveBooking(Me), Control).Visible = False
            CType(GetChkExcludeLeaveBooking(Me), CheckBox).Checked = False
            chkExcludeUnAvailability.Visible = False
            chkExcludeUnAvailability.Checked = False
            RemoveHandler CType(GetCalMain(Me), uctCalendar)._DateRangeSelected, AddressOf OpenLeaveDialog
        End If

        ' This caps the form at the current screen's working area.
        Me.MaximumSize = My.Computer.Screen.WorkingArea.Size
        _deptFilterRefreshing = False
    End Sub

    ''' <summary>
    ''' The empty default leaves the department-panel build to a derived form.
    ''' </summary>
    Public Overridable Sub LoadNewLookDepts()
    End Sub

End Class
End Namespace
