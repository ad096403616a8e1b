' Decides which staff pass the department filter, fills the daily notes box for the selected
' roster day, and builds a costing timesheet from the current roster so the award interpreter can
' cost it. FillCostSubmitted copies rostered splits into a fresh Timesheet held in mtshCost, adds
' empty shifts for fixed-hours staff, and then hands that timesheet to the Interpreter. It relies
' on shared state that must already be loaded: mRoster, msNewDepartmentFilter, mSubmitted, Groups
' and the roster date and type in RosterHelpers. RefreshDailyNotes raises mbIgnoreTextChange while
' it writes the notes box and lowers it at the end.
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports App
Imports RosterRules2
Imports Rostering.Calculations
Imports AllowanceHelpers

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl

#Region "State and variables"

#End Region

#Region "Staff filtering and costing"
    ' Returns True if staff with the specified code can work in the specified department
    Private Function StaffMemberCanWorkInDepartmentSpecifiedInDepartmentFilter(ByVal StaffCode As String) As Boolean

        ' If a user can work in (or currently working) one of the departments
        ' allowed by the filter then return True.
        Dim DeptFilterIndex As Integer
        ' Loop indexes and upper bounds for comparing each filter department with each of the
        ' staff member's departments.
        Dim UserDeptSelectedIndex As Integer
        Dim MaxUserDeptSelectedIndex As Integer
        Dim DeptFilterCount As Integer
        Dim LatestSelectedDeptForUser As List(Of String)
        ' Get the LATEST selected Dept for the currently selected user
        LatestSelectedDeptForUser = StaffRosterHelpers.GetStaffDepartments(modSession.Username, StaffCode)
        ' The bound is Count - 1, so an empty filter skips both loops and the function returns
        ' False.
        DeptFilterCount = msNewDepartmentFilter.Count - 1
        ' If the staff member is working in ANY one of the departments selected
        ' in the filter then show them in the list of staff
        DeptFilterIndex = 0
        ' The outer loop runs over the filter and the inner loop over the staff departments; the
        ' first exact string match jumps to the label. For example, the filter ("A","B") and the
        ' staff departments ("B") match when the filter index is 1.
        Do Until DeptFilterIndex > DeptFilterCount
            ' Loop through all departments of the staff member for each department in the filter
            MaxUserDeptSelectedIndex = LatestSelectedDeptForUser.Count - 1
            ' Reset for each filter department so that every staff department is checked again.
            UserDeptSelectedIndex = 0
            Do Until UserDeptSelectedIndex > MaxUserDeptSelectedIndex
                If LatestSelectedDeptForUser(UserDeptSelectedIndex) = msNewDepartmentFilter(DeptFilterIndex) Then
                    ' Department found, so staff member can work in 
                    ' this department, so show them in the list of staff.
                    GoTo AllowStaffMemberToBeDisplayed
                End If
                UserDeptSelectedIndex = UserDeptSelectedIndex + 1
            Loop
            DeptFilterIndex = DeptFilterIndex + 1
        Loop
        ' If we get here staff member cannot work in any of the selected departments
        Return False

' Reached only by the GoTo on a match.
AllowStaffMemberToBeDisplayed:

        ' Staff member can work in selected department, so show them in the
        ' list of staff.
        Return True

    End Function

    ''' <summary>
    ''' Costs the current roster into mtshCost. Unless IgnoreChkBoxes is True, it does nothing when
    ''' both the cost-per-shift check box and Colours.ShowCost are off.
    ''' </summary>
    Public Sub FillCostSubmitted(Optional ByVal IgnoreChkBoxes As Boolean = False)
        Dim bUseOptAllow As Boolean
        Dim paygrpUse As clGroups.clPayGroup
        Dim staffSelect As StaffList    'Which staff to allocate costs for
        Dim stfOrdered As clStaff   'Ordered staff list
        Dim sRosteredStaff As List(Of String)  ' Codes of staff that have rostered shifts
        Dim sFixedHoursGroups As List(Of String)  ' Pay groups that use fixed hours
        Dim interp As AwardUtilsv2_0.modAPIAwardv2_0.Interpreter
        Dim bManualColumns As Boolean
        Dim CustAward As CustomisedAward
        Dim iDay As Integer
        Dim dteDay As Date
        Dim iStaff As Integer
        Dim j As Integer
        Dim dteDay2 As Date
        Dim k As Integer
        Dim sStaffCode As String
        Dim l As Integer
        Dim stfEntry As clStaff.Entry
        Dim iDayNo As Integer
        Dim shftEntry As Timesheet.Shift
        Dim dteShift As Date
        Dim iShiftIndex As Integer
        Dim n As Integer
        Dim rosSplit As Roster.Split
        Dim tsSplit As Timesheet.Split
        Dim r As Integer
        Dim stfEntry2 As clStaff.Entry
        Dim tsShift As Timesheet.Shift
        Dim colIndex As Integer
        Dim iPos As Integer

        If Not IgnoreChkBoxes Then
            If Not GetCostPerShiftCheckBox(Me).Checked Then
                If Not Colours.ShowCost Then
                    Exit Sub
                End If
            End If
        End If

        ' The timesheet spans 14 days for a fortnightly roster and 7 days otherwise, starting at
        ' RosterDate.
        mtshCost = New Timesheet(RosterHelpers.RosterDate, RosterHelpers.RosterDate.AddDays(If(GarviDex.FortnightlyRoster, 13, 6)))
        bUseOptAllow = False
        ' Optional allowances are cloned into the timesheet only when the site uses them and the
        ' user has at least one. bUseOptAllow later decides whether each split keeps its Opt.
        If GarviDex.Custom.UsesOptAllow Then
            If UserSettings.OptAllow IsNot Nothing Then
                If UserSettings.OptAllow.Count > 0 Then
                    mtshCost.OptAllow = AllowanceUtils.CloneToDictionary(UserSettings.OptAllow)
                    bUseOptAllow = True
                End If
            End If
        End If

        ' The submitted pay groups are used when they exist. Otherwise the group in effect at the
        ' roster start date is used.
        If mSubmitted.PayGroups.Groups.Count = 0 Then
            paygrpUse = GetGroupAtPeriodStart(Groups, RosterHelpers.RosterDate)
        Else
            paygrpUse = mSubmitted.PayGroups
        End If
        ' Only a NORMAL_ROSTER uses the group chosen above; any other roster type uses
        ' Groups.Current.
        mtshCost.PayGroups = If(RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, ConvertOldPayGroup(paygrpUse), ConvertOldPayGroup(Groups.Current))

        ' Gives every day a new empty shift list before any shifts are added. Public holiday parts
        ' are worked out only for a normal roster.
        For iDay = 0 To 13
            dteDay = RosterHelpers.RosterDate.AddDays(iDay)
            mtshCost.Days(dteDay).Shifts = New APIIDList(Of Timesheet.Shift)
            If RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                mtshCost.Days(dteDay).PHParts = GetPHPartsForDay(dteDay, PubHols, LocHols, True, Nothing)
            End If
        Next

        ' A clone of StaffAPI is used by default. A submitted timesheet with staff replaces it
        ' with that timesheet's staff.
        staffSelect = BridatoAPIClone(StaffAPI)
        If mTimesheetAPIv2_0 IsNot Nothing Then
            If mTimesheetAPIv2_0.IsSubmitted Then
                If mTimesheetAPIv2_0.Staff.Count > 0 Then
                    staffSelect = New StaffList
                    For iStaff = 0 To mTimesheetAPIv2_0.Staff.Count - 1
                        staffSelect.Items.Add(mTimesheetAPIv2_0.Staff(iStaff))
                    Next
                End If
            End If
        End If

        stfOrdered = ConvertToclStaffForPrinting(staffSelect)

        'Staff that have shifts in the roster
        sRosteredStaff = New List(Of String)
        ' Collects distinct, non-empty staff codes that have at least one shift on any day of the
        ' roster.
        For j = 0 To If(GarviDex.FortnightlyRoster, 13, 6)
            dteDay2 = RosterHelpers.RosterDate.AddDays(j)
            For k = 0 To mRoster.Days(dteDay2).Shifts.Count - 1
                sStaffCode = mRoster.Days(dteDay2).Shifts(k).StaffCode
                If sStaffCode <> "" Then
                    If Not sRosteredStaff.Contains(sStaffCode) Then
                        sRosteredStaff.Add(sStaffCode)
                    End If
                End If
            Next
        Next

        'Copy the rostered splits into the costing timesheet
        For l = 0 To sRosteredStaff.Count - 1
            ' If the code is not in the ordered list, a blank Entry stands in, so the code written
            ' to each shift comes from that blank entry.
            iPos = stfOrdered.IndexOf(sRosteredStaff(l), True)
            stfEntry = New clStaff.Entry
            If iPos <> -1 Then
                stfEntry = stfOrdered(iPos)
            End If
            ' Shifts are copied only for staff for whom CanViewStaffEntry returns False with these
            ' flags.
            If Not StaffRosterHelpers.CanViewStaffEntry(modSession.Username, stfEntry, False, True) Then
                ' A shift is added on every roster day for these staff. On days with no rostered
                ' shift it has no splits.
                For iDayNo = 0 To CInt(IIf(GarviDex.FortnightlyRoster, 13, 6))
                    shftEntry = New Timesheet.Shift
                    shftEntry.StaffCode = stfEntry.Code
                    dteShift = RosterHelpers.RosterDate.AddDays(iDayNo)
                    iShiftIndex = RosterCalculations2.IndexOfShiftByStaff(mRoster.Days(dteShift), sRosteredStaff(l))
                    If iShiftIndex <> -1 Then
                        For n = 0 To mRoster.Days(dteShift).Shifts(iShiftIndex).Splits.Count - 1
                            rosSplit = mRoster.Days(dteShift).Shifts(iShiftIndex).Splits(n)
                            tsSplit = New Timesheet.Split
                            tsSplit.StartTime = rosSplit.StartTime
                            tsSplit.EndTime = rosSplit.EndTime
                            tsSplit.Department = rosSplit.Department
                            ' A role found in the site allowance list is stored as the split's Job
                            ' instead of its Role.
                            If SiteSettings.Allowances.IndexOf(rosSplit.Role) = -1 Then
                                tsSplit.Role = rosSplit.Role
                            Else
                                tsSplit.Job = rosSplit.Role
                            End If
                            tsSplit.Opt = Nothing
                            ' Opt stays Nothing unless optional allowances are in use and the
                            ' rostered split has one.
                            If bUseOptAllow Then
                                If rosSplit.Opt IsNot Nothing Then
                                    tsSplit.Opt = BridatoAPIClone(rosSplit.Opt)
                                End If
                            End If
                            shftEntry.Splits.Add(tsSplit)
                            rosSplit = Nothing
                        Next
                    End If
                    mtshCost.Days(dteShift).Shifts.Add(shftEntry)
                Next
            End If
        Next

        'Staff on fixed hours are costed even without rostered shifts
        sFixedHoursGroups = GroupsThatUseFixedHours(mpayUse)
        ' When salary costing is not disabled, staff in fixed-hours pay groups who pass the
        ' department filter are costed even with no rostered shift.
        If Not GlobalSettings.Roster.NoSalaryCost Then
            For r = 0 To stfOrdered.Count - 1
                stfEntry2 = stfOrdered(r)
                If sFixedHoursGroups.Contains(stfEntry2.PayGroup) Then
                    If InDepartment(stfEntry2.Code, msNewDepartmentFilter) Then
                        ' The check is made only on the first roster day. Rostered staff copied
                        ' above already have a shift there, so they are not added twice.
                        If GetShiftIndex(mtshCost.Days(RosterHelpers.RosterDate), stfEntry2.Code) = -1 Then
                            If Not StaffRosterHelpers.CanViewStaffEntry(modSession.Username, stfEntry2, False, False) Then
                                tsShift = New Timesheet.Shift
                                tsShift.StaffCode = stfEntry2.Code
                                ' One empty shift on the first day lets the interpreter cost the
                                ' fixed hours for the period.
                                mtshCost.Days(RosterHelpers.RosterDate).Shifts.Add(tsShift)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        interp = New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(mtshCost)
        bManualColumns = False
        ' Stops at the first manual column. Timesheet allowances are filled only if at least one
        ' column is manual.
        For colIndex = 0 To mtshCost.PayGroups.Columns.Count - 1
            If mtshCost.PayGroups.Columns(colIndex).IsManual Then
                bManualColumns = True
                Exit For
            End If
        Next
        If bManualColumns Then
            RosterHelpers.FillTimesheetAllowances(mtshCost, staffSelect)
        End If

        ' The award comes from the timesheet or the server. The batch keyed by an empty string
        ' supplies the fallback.
        CustAward = UseCustomisedAwardFromTimesheetOrServer(mtshCost, CustomisedAwardBatches.Items("").CustomisedAward)
        interp.AllocateAllPaidShiftsToPayMinutes(Me.ParentForm, modSession.Username, staffSelect, RosterHelpers.RosterDate, True, Nothing, mRoster, mEightOrFourWeekBaseTS, True, Not GarviDex.FortnightlyTimesheet, CustAward, False, True, True)
    End Sub
#End Region

#Region "Daily notes"
    ''' <summary>
    ''' Shows or hides the daily notes label and box, and loads the notes for the current roster
    ''' day.
    ''' </summary>
    Private Sub RefreshDailyNotes()
        mbIgnoreTextChange = True
        If mbRosterByEmployee Then
            lblDailyNotes.Visible = False
            txtDailyNotes.Visible = False
        ElseIf GetCurrentDayIndex() >= IIf(GarviDex.FortnightlyRoster, 14, 7) Then
            lblDailyNotes.Visible = False
            txtDailyNotes.Visible = False
        ElseIf GlobalSettings.Roster.SepNotesByDept AndAlso GarviDex.Departments.Count > 0 Then
            If msNewDepartmentFilter.Count = 1 Then
                ' If daily notes aren't allowed then don't display the daily note text boxes at all
                lblDailyNotes.Visible = GlobalSettings.Roster.AllowDailyNote
                txtDailyNotes.Visible = GlobalSettings.Roster.AllowDailyNote
                txtDailyNotes.Text = mRoster.Days(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).DepartmentInfo(msNewDepartmentFilter(0)).Notes
            Else
                lblDailyNotes.Visible = False
                txtDailyNotes.Visible = False
            End If
        Else
            ' If daily notes aren't allowed then don't display the daily note text boxes at all
            lblDailyNotes.Visible = GlobalSettings.Roster.AllowDailyNote
            txtDailyNotes.Visible = GlobalSettings.Roster.AllowDailyNote
            ' Notes that are not split by department are read under the empty department key.
            txtDailyNotes.Text = mRoster.Days(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).DepartmentInfo("").Notes
        End If
        ' Lowered only after every Text assignment above.
        mbIgnoreTextChange = False

    End Sub

#End Region

End Class
End Namespace
