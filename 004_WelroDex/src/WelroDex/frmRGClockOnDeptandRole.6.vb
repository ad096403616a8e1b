' Builds per-site lists of leave role names, then turns one site's timesheets into report rows for
' the non-leave splits worked in the chosen period. LoadLeaveRolesForSites1 fills
' ListOfRosterLeaveRolesBysite, and GetDataFromTimeSheets reads it by site code, so the first must
' have run for any site later passed to the second. Both methods swap shared _comodFiles settings
' while they work and restore them from clones taken at the start. GetDataFromTimeSheets first
' groups splits by staff, date, department and role, then emits one AddLeaveRow call per split.
Imports ObsaTo.Core

Namespace WelroDex
    Partial Public Class frmRGClockOnDeptandRole
        Inherits frmRGBaseReport

        ''' <summary>
        ''' Walks the selected sites, loads each site's account and pay groups, and records the role
        ''' and column names flagged as leave in the pay group current today.
        ''' </summary>
        Public Sub LoadLeaveRolesForSites1()
            Dim SiteCode As String
            Dim username As String
            Dim backupGroups As clGroups
            Dim backupGarvidex As clGarviDexSettings
            Dim SiteAccess As clAccess
            Dim LastSiteIndex As Integer
            Dim SiteIndex As Integer
            Dim ThisInfo As clsSiteFiles
            Dim ThisSiteGroups As clGroups
            Dim ThisPaygroup As clGroups.clPayGroup
            Dim RoleCodes As List(Of String)

            ' Both lists are cleared so a re-run holds only the sites selected now.
            ListOfPayGroupsBysite.Clear()
            ListOfRosterLeaveRolesBysite.Clear()
            SiteCode = ""
            username = Cloud.Session.modSession.Username
            ' Groups and GarviDex are copied before the loop and put back after it. Later code then
            ' sees the values held before the sites were loaded.
            backupGroups = _comodMain.Clone(Of clGroups)(_comodFiles.Groups)
            backupGarvidex = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
            ' The cloned access is handed to GetSiteFiles for every site.
            SiteAccess = CType(CloneAccess(_comodFiles.Access), clAccess)
            ' The value of SRSites(False) is taken as the site count; for 3 the loop reads keys 0
            ' to 2 of SelectedSitesList(True), and for 0 the loop does not run.
            LastSiteIndex = SRSites(False) - 1
            For SiteIndex = 0 To LastSiteIndex
                SiteCode = SRSites.SelectedSitesList(True).Keys(SiteIndex)
                ThisInfo = CompilerShims.RosterHelpers.GetSiteFiles(Me, SiteCode, backupGarvidex, SiteAccess)
                ' A site whose account fails to load gets no entry in either list, so
                ' GetDataFromTimeSheets would find no leave roles for it.
                If TryLoadAccount(SiteCode) Then
                    ThisSiteGroups = ThisInfo.Site_Groups_V1(Me)
                    If ListOfPayGroupsBysite.ContainsKey(SiteCode) = False Then
                        ListOfPayGroupsBysite.Add(SiteCode, ThisSiteGroups)
                    End If

                    If ListOfRosterLeaveRolesBysite.ContainsKey(SiteCode) = False Then
                        ' The pay group is the one in force at the current date, not at the report
                        ' period.
                        ThisPaygroup = CType(GetGroupAtDate(ThisSiteGroups, Now), clGroups.clPayGroup)
                        RoleCodes = New List(Of String)
                        ' Leave role names are added as found; leave column names are added only
                        ' if not already present.
                        For Each thisrole As clGroups.clRole In ThisPaygroup.Roles
                            If thisrole.IsLeave = True Then RoleCodes.Add(thisrole.Name)
                        Next

                        For Each fld As clGroups.clColumn In ThisPaygroup.Columns
                            If fld.IsLeave = True Then
                                If RoleCodes.Contains(fld.Name) = False Then
                                    RoleCodes.Add(fld.Name)
                                End If
                            End If
                        Next

                        ListOfRosterLeaveRolesBysite.Add(SiteCode, RoleCodes)
                    End If
                End If

                ' Runs on every pass, whether or not the account loaded.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, username, True, False)
            Next

            ' Restores the settings saved before the loop.
            _comodFiles.Groups = backupGroups
            _comodFiles.GarviDex = backupGarvidex
        End Sub

        ''' <summary>
        ''' Collects this site's timesheet splits in the picker period for selected staff, drops
        ''' splits with a leave role, and adds one row per remaining split.
        ''' </summary>
        Public Sub GetDataFromTimeSheets(ByVal SiteCode As String, ByVal ThisInfo As clsSiteFiles)
            Dim ShiftCounter As Integer
            Dim SelectedDate As Date
            Dim CrntDate As Date
            Dim WeekStart As Date
            Dim backupGroups As clGroups
            Dim ListUsedOnThisProg As SortedList(Of String, List(Of Timesheet.Split))
            Dim ListOfScheduledHours As SortedList(Of String, Integer)
            Dim ListOfStaffMemberCodes As SortedList(Of String, List(Of String))
            Dim RoleCodes As List(Of String)
            Dim ts1 As List(Of Timesheet)
            Dim InSched As Boolean
            Dim CrntIndex As Integer
            Dim LastTsIndex As Integer
            Dim TsIndex As Integer
            Dim ts As Timesheet
            Dim LastDayIndex As Integer
            Dim DayIndex As Integer
            Dim sdate As Date
            Dim ThisDay As Timesheet.Day
            Dim LastShiftIndex As Integer
            Dim ShiftIndex As Integer
            Dim CrntShift As Timesheet.Shift
            Dim CrntStaffCode As String
            Dim RecDate As Date
            Dim LastSplitIndex As Integer
            Dim SplitIndex As Integer
            Dim Dept As String
            Dim Role As String
            Dim txt As String
            Dim StaffCode As String
            Dim ShiftDate As String
            Dim KeyDept As String
            Dim KeyRole As String
            Dim StaffIndex As Integer
            Dim ThisStaffItem As StaffListItem
            Dim stname As String
            Dim SiteName As String
            Dim hours As Integer
            Dim StartTime1 As String
            Dim EndTime1 As String

            ShiftCounter = 0
            ' Both period ends are passed through text in the resource format and parsed back, so
            ' only what that format keeps is used in the date comparisons below.
            SelectedDate = CDate(Format(GetPickerValue(GetStartPicker(SrPeriodSel)), CStr(GetResourceString(17108))))
            CrntDate = CDate(Format(CType(GetEndPicker(SrPeriodSel), System.Windows.Forms.DateTimePicker).Value, CStr(GetResourceString(17108))))
            WeekStart = Now
            backupGroups = _comodMain.Clone(Of clGroups)(_comodFiles.Groups)

            ' The site's groups replace the shared groups for the calls below; they are put back
            ' at the end.
            _comodFiles.Groups = ThisInfo.Site_Groups_V1(Me)
            TryLoadAccount(SiteCode)

            ' Both lists share the same text key; SortedList orders keys with the default string
            ' comparer, so rows come out by staff code, then by the date text, where the day comes
            ' first.
            ListUsedOnThisProg = New SortedList(Of String, List(Of Timesheet.Split))
            ListOfScheduledHours = New SortedList(Of String, Integer)
            RoleCodes = New List(Of String)
            ListOfStaffMemberCodes = SRStaffSel.SelectedStaff

            ' -----------------------------------
            ts1 = ThisInfo.Site_ListOfTimeSheets(Me, SelectedDate, CrntDate, False, False, False)

            ' Sub-site adjustment is done when the sub-sites box is ticked and the setting allows
            ' it, or whenever this location is the payroll bureau of a centralised bureau.
            InSched = IsCheckBoxChecked(GetReportAsSubsitesBox(SRSites)) AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    InSched = True
                End If
            End If

            If InSched Then
                For CrntIndex = 0 To ts1.Count - 1
                    ' Each adjusted timesheet replaces the original in the list.
                    ts1(CrntIndex) = CType(CallAdjustForDummySites(ThisInfo, ts1(CrntIndex)), Timesheet)
                Next
            End If

            LastTsIndex = ts1.Count - 1
            For TsIndex = 0 To LastTsIndex
                WeekStart = GetTimesheetStartDate(ts1(TsIndex))
                ts = ts1(TsIndex)
                ShiftCounter = 0

                LastDayIndex = ts.Days.Count - 1
                For DayIndex = 0 To LastDayIndex
                    ' Day dates are counted from the timesheet start date, and the day record is
                    ' fetched by date.
                    sdate = WeekStart.AddDays(DayIndex)
                    ThisDay = CType(GetTimesheetDayByDate(ts.Days, sdate), Timesheet.Day)

                    '---------------------------------------------

                    LastShiftIndex = ThisDay.Shifts.Count - 1
                    For ShiftIndex = 0 To LastShiftIndex
                        CrntShift = ThisDay.Shifts(ShiftIndex)
                        CrntStaffCode = ThisDay.Shifts(ShiftIndex).StaffCode
                        GetSiteName(ThisInfo)

                        ' An empty staff selection admits everyone; otherwise the site code must
                        ' be selected and must list this staff code.
                        If ListOfStaffMemberCodes.Count = 0 OrElse (ListOfStaffMemberCodes.ContainsKey(SiteCode) AndAlso ListOfStaffMemberCodes(SiteCode).Contains(CrntStaffCode)) Then
                            ' Days outside the period are skipped.
                            If sdate >= SelectedDate And sdate <= CrntDate Then
                                RecDate = sdate
                                If CrntShift.Splits.Count > 0 Then
                                    LastSplitIndex = CrntShift.Splits.Count - 1
                                    For SplitIndex = 0 To LastSplitIndex
                                        Dept = CrntShift.Splits(SplitIndex).Department
                                        Role = CrntShift.Splits(SplitIndex).Role

                                        ' Needs an entry for SiteCode in the leave role list, or
                                        ' this lookup throws; splits whose role is a leave name
                                        ' are left out.
                                        If ListOfRosterLeaveRolesBysite(SiteCode).Contains(Role) = False Then

                                            ' Key layout is staff~day~department~role, with the
                                            ' day as dd/MM/yyyy; staff A12 in Kitchen as Cook on
                                            ' one day gives A12~<day>~Kitchen~Cook.
                                            txt = CrntStaffCode & "~" & RecDate.ToString("dd/MM/yyyy") & "~" & Dept & "~" & Role

                                            If ListUsedOnThisProg.ContainsKey(txt) = False Then
                                                ListUsedOnThisProg.Add(txt, New List(Of Timesheet.Split))
                                                ListOfScheduledHours.Add(txt, 0)
                                            End If

                                            ListUsedOnThisProg(txt).Add(CrntShift.Splits(SplitIndex))

                                            ' Minutes between start and end are summed across
                                            ' splits sharing the key; 09:00 to 17:30 adds 510, and
                                            ' an end earlier than the start would add a negative
                                            ' value.
                                            ListOfScheduledHours(txt) += CInt(DateDiff(DateInterval.Minute, CrntShift.Splits(SplitIndex).StartTime, CrntShift.Splits(SplitIndex).EndTime))
                                        End If
                                    Next
                                End If
                            End If
                        End If

                        ShiftCounter += 1
                    Next
                Next
            Next
            ' ------------------------

            For Each ThisItem As String In ListUsedOnThisProg.Keys
                ' The key is split back into its four parts on the tilde.
                StaffCode = ThisItem.Split("~".ToArray)(0)
                ShiftDate = ThisItem.Split("~".ToArray)(1)
                KeyDept = ThisItem.Split("~".ToArray)(2)
                KeyRole = ThisItem.Split("~".ToArray)(3)

                ' Staff codes not found in the site's staff list produce no rows.
                StaffIndex = FindStaffIndex(GetSiteStaffList(ThisInfo), StaffCode, True)
                If StaffIndex >= 0 Then
                    ThisStaffItem = CType(GetSiteStaffList(ThisInfo), StaffList).Items(StaffIndex)
                    ' Rows are kept when departments aren't restricted, all departments are open,
                    ' or the employee is in an allowed department.
                    If ShouldRestrictDepartments(ThisInfo) = False OrElse ThisInfo.AllDepartmentsAccessible() OrElse IsEmployeeInAllowedDepts(ThisInfo, ThisStaffItem) Then
                        stname = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteCode, ThisStaffItem, rdSurnameFirstName.Checked, False, False, False, False, False, False, False)
                        SiteName = CStr(GetSiteName(ThisInfo))
                        hours = ListOfScheduledHours(ThisItem)

                        For Each ThisSplit As Timesheet.Split In ListUsedOnThisProg(ThisItem)
                            ' Hour and minute are each formatted with the same resource format and
                            ' joined by a separator text.
                            StartTime1 = ThisSplit.StartTime.Hour.ToString(CStr(GetResourceString(80660)))
                            StartTime1 = StartTime1 & StringTable.StringTable.GetMessageText(24932) & ThisSplit.StartTime.Minute.ToString(CStr(GetResourceString(80660)))

                            EndTime1 = ThisSplit.EndTime.Hour.ToString(StringTable.StringTable.GetMessageText(80660))
                            EndTime1 = EndTime1 & CStr(GetResourceString(24932)) & ThisSplit.EndTime.Minute.ToString(CStr(GetResourceString(80660)))

                            ' Each row carries that split's own minutes; 13:00 to 15:15 gives 135.
                            hours = CInt(DateDiff(DateInterval.Minute, ThisSplit.StartTime, ThisSplit.EndTime))

                            ' The date is parsed back from the key text with the same dd/MM/yyyy
                            ' pattern used to build it.
                            AddLeaveRow(SiteCode, StaffCode, stname, SiteName, KeyDept, Date.ParseExact(ShiftDate, "dd/MM/yyyy", System.Globalization.CultureInfo.CurrentCulture), StartTime1, EndTime1, KeyRole, hours)
                        Next
                    End If
                End If
            Next
            ' -------------------------
            _comodFiles.Groups = backupGroups
        End Sub

    End Class
End Namespace
