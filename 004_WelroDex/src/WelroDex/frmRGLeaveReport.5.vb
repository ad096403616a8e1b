' Builds a staff leave report from site rosters. LoadLeaveRolesForSites walks the chosen sites and
' caches each site's leave role names and groups in LeaveNamesBySite and GroupsBySite. It restores
' the shared settings and access objects afterwards. GetDataFromRosters reads one site's rosters
' over the picked date range and keeps splits whose role is a leave role. It merges them per
' staff, date, department and role, totals their minutes and emits one row per kept split through
' AddLeaveRow.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmRGLeaveReport
    Inherits frmRGBaseReport

#Region "Load the sites"
    Public Sub LoadLeaveRolesForSites()
        ' Both caches are emptied first, so each call rebuilds them from the current site and
        ' staff selection only.
        GroupsBySite.Clear()
        LeaveNamesBySite.Clear()

        Dim u As String = Cloud.Session.modSession.Username
        ' Copies of the settings and access objects are taken before the loop and written back
        ' after it. The fields therefore end up holding these copies, whatever the per-site calls
        ' did to them.
        Dim Orig As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        Dim ACCESS As clAccess = DirectCast(CloneAccess(_comodFiles.Access), clAccess)
        Dim SL As SortedList(Of String, List(Of String)) = _staffSelection.SelectedStaff

        ' ML is the site count used both as the loop bound and as the progress total, so the third
        ' of five sites shows 3 of 5.
        Dim ML As Integer = _siteListSelection(False)
        Dim MX As Integer = ML - 1
        For J As Integer = 0 To MX
            Dim CS As String = _siteListSelection.SelectedSitesList(True).Keys(J)
            ShowProgress(J + 1, ML, StringResources2.StringTable.GetMessageText(554470))

            ' An empty staff selection means every site is loaded; otherwise only sites that have
            ' a selection entry are loaded.
            If SL.Count = 0 OrElse SL.ContainsKey(CS) Then
                Dim lf As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, CS, Orig, ACCESS)
                If ValidateStringInput(CS) Then
                    Dim LR As List(Of String) = lf.Site_LeaveRoles(Me)
                    Dim RC As clGroups = DirectCast(GetSiteGroups(lf, Me), clGroups)
                    GetSitePayGroups(lf, Me)
                    ' Only the first entry for a site code is kept; a repeated code is ignored.
                    If Not LeaveNamesBySite.ContainsKey(CS) Then
                        LeaveNamesBySite.Add(CS, LR)
                    End If
                    If Not GroupsBySite.ContainsKey(CS) Then
                        GroupsBySite.Add(CS, RC)
                    End If
                End If
                ' Unlock runs for every site that got files, even when the code fails validation.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, u, True, False)
            End If
        Next
        _comodFiles.Access = ACCESS
        _comodFiles.GarviDex = Orig
    End Sub

#End Region
#Region "Load the rosters"

    Public Sub GetDataFromRosters(SiteCode As String, ThisInfo As clsSiteFiles)
        Dim dt1 As Date
        Dim dt2 As Date
        Dim rslLeaveShifts As SortedList(Of String, List(Of Roster.Split))
        Dim rslLeaveHours As SortedList(Of String, Integer)
        Dim SelectedStaff As SortedList(Of String, List(Of String))
        Dim us As UserSettings
        Dim nRoster As Roster
        Dim ThisDay As Roster.Day
        Dim Osts As List(Of Roster)
        Dim rc As StaffListItem

        dt1 = CDate(Format(DirectCast(GetStartDatePicker(_dateRangeSelection), DateTimePicker).Value, StringResources2.StringTable.GetMessageText(17108)))
        _comodMain.Clone(Of clGroups)(_comodFiles.Groups)
        dt2 = CDate(Format(GetPickerValue(GetEndDatePicker(_dateRangeSelection)), StringResources2.StringTable.GetMessageText(17108)))
        rslLeaveShifts = New SortedList(Of String, List(Of Roster.Split))
        rslLeaveHours = New SortedList(Of String, Integer)
        SelectedStaff = _staffSelection.SelectedStaff
        us = DirectCast(GetSiteUserSettings(ThisInfo), UserSettings)
        ' The end date is moved one day on, so the strict less-than test below still takes in the
        ' whole last picked day; a 1st to 7th range reads days 1 through 7.
        dt2 = DateAdd(DateInterval.Day, 1, dt2)
        CompilerShims.RosterHelpers.TryLoadAccount(SiteCode)
        Osts = ThisInfo.Site_ListOfRosters(Me, dt1, dt2)

        ' Rosters are remapped through AdjustForCentralisedDummySites when subsites print
        ' separately, or always when this location is the central payroll bureau.
        Dim CBLACLL As Boolean = DirectCast(GetReportAsSubsitesCheckBox(_siteListSelection), CheckBox).Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                CBLACLL = True
            End If
        End If

        If CBLACLL Then
            Dim MSc As Integer = Osts.Count - 1
            Dim SSc As Integer = 0
            While SSc <= MSc
                Osts(SSc) = DirectCast(AdjustForCentralisedDummySites(ThisInfo, Osts(SSc)), Roster)
                SSc += 1
            End While
        End If

        ThisInfo.Site_LeaveRoles(Me)

        For Each nRoster In Osts
            For DayIdx As Integer = 0 To GetDayListCount(nRoster.Days) - 1
                ' Only days from the start date up to, but not including, the extended end date are read.
                If GetRosterStartDate(nRoster).AddDays(DayIdx) >= dt1 And GetRosterStartDate(nRoster).AddDays(DayIdx) < dt2 Then
                    ThisDay = nRoster.Days.Items(GetRosterStartDate(nRoster).AddDays(DayIdx))
                    ' Shifts are walked last to first, which decides which split becomes the
                    ' stored first entry and whose end time is overwritten when splits are merged.
                    For ShiftIdx As Integer = GetShiftListCount(ThisDay.Shifts) - 1 To 0 Step -1
                        For SplitIdx As Integer = 0 To GetSplitListCount(ThisDay.Shifts(ShiftIdx).Splits) - 1
                            Dim Role As String = ThisDay.Shifts(ShiftIdx).Splits(SplitIdx).Role
                            Dim Department As String = ThisDay.Shifts(ShiftIdx).Splits(SplitIdx).Department
                            If ThisInfo.Site_LeaveRoles(Me).Contains(Role) Then
                                Dim LeaveKey As String = ""
                                Dim StaffCode As String = ThisDay.Shifts(ShiftIdx).StaffCode
                                Dim LeaveDate As Date = GetRosterStartDate(nRoster).AddDays(DayIdx)
                                LeaveKey = StaffCode & StringResources2.StringTable.GetMessageText(33444) & LeaveDate.ToString(StringResources2.StringTable.GetMessageText(12760))
                                LeaveKey = LeaveKey & StringResources2.StringTable.GetMessageText(33444) & Department & StringResources2.StringTable.GetMessageText(33444) & Role

                                ' Staff filtering mirrors the site filter: an empty selection
                                ' keeps everyone, otherwise the staff code must be listed under
                                ' this site.
                                If SelectedStaff.Count = 0 OrElse (SelectedStaff.ContainsKey(SiteCode) AndAlso SelectedStaff(SiteCode).Contains(StaffCode)) Then
                                    If Not rslLeaveShifts.ContainsKey(LeaveKey) Then
                                        rslLeaveShifts.Add(LeaveKey, New List(Of Roster.Split))
                                        rslLeaveHours.Add(LeaveKey, 0)
                                    End If
                                    ' With show-shifts on, every split is kept as its own entry.
                                    ' Otherwise only the first split is stored and its end time is
                                    ' stretched to each later split's end.
                                    If IsCheckBoxChecked(GetShowShiftsCheck(Me)) OrElse rslLeaveShifts(LeaveKey).Count = 0 Then
                                        rslLeaveShifts(LeaveKey).Add(ThisDay.Shifts(ShiftIdx).Splits(SplitIdx))
                                    Else
                                        rslLeaveShifts(LeaveKey)(0).EndTime = ThisDay.Shifts(ShiftIdx).Splits(SplitIdx).EndTime
                                    End If
                                    ' Minutes are summed for every matching split in both modes.
                                    ' Splits of 09:00 to 12:00 and 13:00 to 17:00 give 180 + 240 =
                                    ' 420.
                                    rslLeaveHours(LeaveKey) += DateDiff(DateInterval.Minute, ThisDay.Shifts(ShiftIdx).Splits(SplitIdx).StartTime, ThisDay.Shifts(ShiftIdx).Splits(SplitIdx).EndTime)
                                End If
                            End If
                        Next
                    Next
                    ThisDay = Nothing
                End If
            Next
        Next

        For Each SR As String In rslLeaveShifts.Keys
            ' The key is split back into staff, date, department and role in the order it was
            ' built, so those parts must not contain the separator.
            Dim KeyStaff As String = SR.Split("~"c)(0)
            Dim KeyDate As String = SR.Split("~"c)(1)
            Dim KeyDept As String = SR.Split("~"c)(2)
            Dim KeyRole As String = SR.Split("~"c)(3)
            ' Staff codes not found in the site's staff list produce no rows.
            Dim StaffIdx As Integer = FindStaffIndex(GetSiteStaffList(ThisInfo), KeyStaff, True)
            If StaffIdx >= 0 Then
                rc = DirectCast(GetSiteStaffList(ThisInfo), StaffList).Items(StaffIdx)
                ' Rows are kept unless a department restriction applies that neither grants all
                ' departments nor allows this employee.
                If Not CheckDepartmentRestriction(ThisInfo) OrElse ThisInfo.AllDepartmentsAccessible() OrElse ThisInfo.EmployeeInAllowedDepts(rc) Then
                    Dim StaffName As String = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteCode, rc, IsRadioButtonChecked(GetSurnameFirstNameRadio(Me)), False, False, False, False, False, False, False)
                    Dim SiteName As String = CStr(GetSiteName(ThisInfo))
                    ' Mins starts as the merged total. In show-shifts mode it is replaced per
                    ' split below, so each row carries its own length.
                    Dim Mins As Integer = rslLeaveHours(SR)
                    For Each sp As Roster.Split In rslLeaveShifts(SR)
                        Dim StartText As String = sp.StartTime.Hour.ToString(StringResources2.StringTable.GetMessageText(80660))
                        StartText = StartText & StringResources2.StringTable.GetMessageText(24932) & sp.StartTime.Minute.ToString(StringResources2.StringTable.GetMessageText(80660))
                        Dim EndText As String = sp.EndTime.Hour.ToString(StringResources2.StringTable.GetMessageText(80660))
                        EndText = EndText & StringResources2.StringTable.GetMessageText(24932) & sp.EndTime.Minute.ToString(StringResources2.StringTable.GetMessageText(80660))

                        If IsCheckBoxChecked(GetShowShiftsCheck(Me)) Then
                            Mins = CInt(DateDiff(DateInterval.Minute, sp.StartTime, sp.EndTime))
                        End If
                        ' Break deduction applies only above the threshold. With Use on, a
                        ' threshold of 360 and 30 minutes inserted, 420 becomes 390, while 360
                        ' stays as it is.
                        If us.Breaks.Use AndAlso Mins > us.Breaks.InsertWhenLongerThan Then
                            Mins -= us.Breaks.InsertMins
                        End If
                        ' One row is written per stored split, so merged mode gives one row per
                        ' key and show-shifts mode gives one row per split.
                        AddLeaveRow(SiteCode, KeyStaff, StaffName, SiteName, KeyDept, CDate(KeyDate), StartText, EndText, KeyRole, Mins, "")
                    Next
                End If
            End If
        Next
    End Sub

#End Region

End Class

End Namespace
