' Builds a payroll text export for one weekly or fortnightly timesheet period and writes it to a
' file named after the period's last day. WriteFile works from the clSubmitted and clStaff objects
' and reports problems through message boxes. WriteFileAPI2 does the same job from Core API
' objects, returns errors through outError and adds the written file name to Files. Both walk each
' employee row, then each day, shift and split from a DailyShiftList, emitting a record per worked
' split, per-day leave records merged by SplitCollection, and hour totals for mapped timesheet
' columns. Within this class only WriteFile calls FindMappingIndex.
Imports Core = ObsaTo.Core

Namespace WelroDex
Public Class clExportWageEasy

    ''' <summary>
    ''' Returns False when the user declines to overwrite an existing file or when the write fails.
    ''' Returns True after the file is written and a confirmation is shown. The period is 14 days
    ''' when FortnightlyTimesheet is set and 7 days otherwise.
    ''' </summary>
    Public Function WriteFile(ByVal Form As System.Windows.Forms.Form, ByVal RunningParallel As Boolean, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal FilePostfix As String, ByVal stfUse As clStaff, ByVal ToDirectory As String, ByVal StartDate As Date, ByVal useSubmit As clSubmitted, ByVal LastTimesheet As clSubmitted, ByVal Departments As clDepartments, ByVal MYOBBatch As String) As Boolean
        ' The pay group is looked up once for StartDate and is used for every employee and every
        ' day of the period.
        Dim PayGroup As clGroups.clPayGroup = _comodFiles.Groups.At(StartDate)
        Dim bUseMYOByBatch As Boolean
        ' Batch-specific column mappings apply only when pay group batches are in use and
        ' MYOBByBatch is set; otherwise FindMappingIndex only matches mappings with an empty
        ' batch.
        If _comodFiles.GarviDex.UsePayGroupBatches Then
            bUseMYOByBatch = _comodFiles.GarviDex.MYOBByBatch
        Else
            bUseMYOByBatch = False
        End If

        ' Runs once before the employee loop, which reads department job codes from
        ' _comodFiles.Depts.
        _comodSerialise.ReadDepartments(Form, False, True, True)

        ' The output starts with fixed text from the string table, and more fixed text closes it
        ' after the last employee.
        Dim outstr As String = StringTable.StringTable.GetMessageText(173798)
        Dim sErrors As String = ""
        Dim sEmployeeLines As String
        Dim nEmployeeTotalMinutes As Integer

        ' sEmployeeLines is reset for each submitted row and is only filled inside the branch
        ' where the staff lookup succeeded. The employee block below is written only when it is
        ' non-empty, so nStaffIdx is valid wherever it is used there.
        For nEmployeePass As Integer = 0 To useSubmit.Rows.Count - 1
            sEmployeeLines = ""
            nEmployeeTotalMinutes = 0
            ' IndexOf gives -1 for an unknown staff code; such rows, and staff flagged
            ' DoNotShowOnTimesheet, produce no output.
            Dim nStaffIdx As Integer = stfUse.IndexOf(useSubmit.Rows(nEmployeePass).StaffCode, True)

            If nStaffIdx <> -1 AndAlso stfUse(nStaffIdx).DoNotShowOnTimesheet = False Then
                Dim grpEmployee As clGroups.clGroup = _comodMain.GetPayGroup(stfUse, useSubmit.Rows(nEmployeePass).StaffCode, PayGroup)
                ' Employees without a pay group, or whose group is marked NotToPayroll, are
                ' skipped as well.
                If grpEmployee IsNot Nothing AndAlso Not grpEmployee.NotToPayroll Then

                    Dim dayActual As clSubmitted.clDay = Nothing
                    Dim nLastRowIdx As Integer = -1
                    ' The previous timesheet's final day for the same staff code is passed to
                    ' DailyShiftList: index 13 when fortnightly, 6 otherwise. It stays Nothing
                    ' when there is no previous timesheet or no matching row.
                    If LastTimesheet IsNot Nothing Then
                        nLastRowIdx = LastTimesheet.Rows.IndexOf(useSubmit.Rows(nEmployeePass).StaffCode)
                    End If
                    If nLastRowIdx <> -1 Then
                        dayActual = LastTimesheet.Rows(nLastRowIdx).Days(CInt(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)))
                    End If

                    'These indexes point to the splits within the daily shifts for each day
                    Dim myDailyAward As New modSubmitted.DailyShiftList(useSubmit, nEmployeePass, PayGroup, dayActual, (_comodFiles.Depts.Use = False), (_comodFiles.GarviDex.FortnightlyTimesheet = False), _comodMain.GetRolesToExcludeFromExceptions(grpEmployee, PayGroup))

                    ' Days run 0 to 13 for a fortnightly timesheet and 0 to 6 otherwise. Because a
                    ' fresh SplitCollection is created for each day, leave is only merged within a
                    ' single day.
                    For nCurrentDay As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)

                        Dim dteDateOfCurrentDay As Date = StartDate.AddDays(nCurrentDay)

                        Dim leaveSplits As New SplitCollection

                        For nShift As Integer = 0 To myDailyAward.Days(nCurrentDay).Count - 1
                            Dim sShiftLines As String = ""

                            For nSplitIdx As Integer = 0 To myDailyAward.Days(nCurrentDay)(nShift).ContainedSplits.Count - 1
                                Dim RosterRow As clRoster.clSplit = myDailyAward.Days(nCurrentDay)(nShift).ContainedSplits(nSplitIdx)

                                ' Times past midnight are held as minutes beyond 1440, so a split
                                ' starting or ending at 1440 or later is dated the next day. For
                                ' example, an end of 1500 minutes on day 2 gives dtEnd = StartDate
                                ' plus 3 days.
                                Dim dtStart As Date = StartDate.AddDays(nCurrentDay)
                                Dim dtEnd As Date = StartDate.AddDays(nCurrentDay)
                                Dim sStartTime As String = Format(RosterRow.Span.StartTime.ToDate(dteDateOfCurrentDay, False), StringTable.StringTable.GetMessageText(67500)) & StringTable.StringTable.GetMessageText(183492)
                                Dim sEndTime As String = Format(RosterRow.Span.EndTime.ToDate(dteDateOfCurrentDay, False), StringTable.StringTable.GetMessageText(67500)) & StringTable.StringTable.GetMessageText(183492)

                                'The start and end dates will be the same if the shift
                                'doesnt go over midnight.
                                If RosterRow.Span.StartTime.MinutesSinceMidnight >= 1440 Then
                                    dtStart = StartDate.AddDays(nCurrentDay + 1)
                                End If
                                If RosterRow.Span.EndTime.MinutesSinceMidnight >= 1440 Then
                                    dtEnd = StartDate.AddDays(nCurrentDay + 1)
                                End If

                                Dim bExclude As Boolean = False
                                Dim sPayRateCode As String = ""
                                Dim IsLeave As Boolean = False

                                ' Splits with no role, or whose role is not found for this
                                ' employee's group, count as ordinary work with no pay rate code
                                ' and are never excluded.
                                If RosterRow.RoleType <> "" Then
                                    Dim nRoleIdx As Integer = -1
                                    nRoleIdx = PayGroup.IndexOfRole(RosterRow.RoleType, grpEmployee.Name)
                                    If nRoleIdx <> -1 Then
                                        bExclude = PayGroup.Roles(nRoleIdx).ExcludeFromTimesheets
                                        sPayRateCode = PayGroup.Roles(nRoleIdx).WageEasyPayRateCode
                                        IsLeave = PayGroup.Roles(nRoleIdx).IsLeave
                                    End If
                                End If

                                ' Excluded splits are dropped entirely, including from the
                                ' employee's total minutes. Both leave splits and worked splits
                                ' add to that total.
                                If Not bExclude Then
                                    If IsLeave Then
                                        ' Leave is not written here; SplitCollection merges all
                                        ' splits of the same role within the day into one entry,
                                        ' written after the day's shifts.
                                        leaveSplits.Add(dtStart, dtEnd, RosterRow.RoleType, RosterRow.Span.Minutes)
                                    Else
                                        ' Each worked split becomes one record holding its start
                                        ' and end date and time. The dates come from dtStart and
                                        ' dtEnd, so a split crossing midnight carries the next
                                        ' day's date.
                                        sShiftLines &= StringTable.StringTable.GetMessageText(173900)
                                        sShiftLines = sShiftLines & StringTable.StringTable.GetMessageText(173956) & Format(dtStart, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(174018) & sStartTime & StringTable.StringTable.GetMessageText(183502)
                                        sShiftLines = sShiftLines & StringTable.StringTable.GetMessageText(174058) & Format(dtEnd, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(174018) & sEndTime & StringTable.StringTable.GetMessageText(183530)

                                        ' A job code is written only when mapping by department is
                                        ' on, departments are in use and the split's department is
                                        ' found. RunningParallel selects ParallelMYOBJob instead
                                        ' of MYOBJob. In every other case the same fixed default
                                        ' text is written instead.
                                        If Mappings.ByDepartment AndAlso _comodFiles.Depts.Use Then
                                            Dim nDeptIdx As Integer = _comodFiles.Depts.IndexOf(RosterRow.Department)
                                            If nDeptIdx <> -1 Then
                                                sShiftLines = sShiftLines & StringTable.StringTable.GetMessageText(174248) & If(RunningParallel = False, _comodFiles.Depts.Items(nDeptIdx).MYOBJob, _comodFiles.Depts.Items(nDeptIdx).ParallelMYOBJob) & StringTable.StringTable.GetMessageText(174312)
                                            Else
                                                sShiftLines &= StringTable.StringTable.GetMessageText(174158)
                                            End If
                                        Else
                                            sShiftLines &= StringTable.StringTable.GetMessageText(174158)
                                        End If

                                        ' The pay rate element is omitted when the role has no
                                        ' rate code.
                                        If sPayRateCode <> "" Then
                                            sShiftLines = sShiftLines & StringTable.StringTable.GetMessageText(174342) & sPayRateCode & StringTable.StringTable.GetMessageText(174408)
                                        End If
                                        sShiftLines &= StringTable.StringTable.GetMessageText(174440)
                                    End If
                                    nEmployeeTotalMinutes += RosterRow.Span.Minutes
                                End If

                                RosterRow = Nothing
                            Next

                            ' A shift whose splits were all leave or excluded gets no wrapper, so
                            ' it leaves no trace in the output.
                            If sShiftLines <> "" Then
                                sEmployeeLines = sEmployeeLines & StringTable.StringTable.GetMessageText(174498) & sShiftLines
                                sEmployeeLines &= StringTable.StringTable.GetMessageText(174536)
                            End If
                        Next

                        Dim sLeaveLines As String = ""
                        ' One leave record per role follows the day's shifts, with hours = minutes
                        ' / 60. For example, splits of 240 and 180 minutes for one role merge into
                        ' 420 minutes, formatted as 7 hours.
                        For nLeave As Integer = 0 To leaveSplits.Entries.Count - 1
                            sLeaveLines = sLeaveLines & StringTable.StringTable.GetMessageText(174576) & leaveSplits.Entries(nLeave).RoleName & StringTable.StringTable.GetMessageText(174626) & Format(leaveSplits.Entries(nLeave).Minutes / 60, StringTable.StringTable.GetMessageText(134282)) & StringTable.StringTable.GetMessageText(33400)
                            sLeaveLines = sLeaveLines & StringTable.StringTable.GetMessageText(174648) & Format(leaveSplits.Entries(nLeave).StartTime, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(174700)
                            sLeaveLines = sLeaveLines & StringTable.StringTable.GetMessageText(174726) & Format(leaveSplits.Entries(nLeave).EndTime, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(174774)
                            sLeaveLines &= StringTable.StringTable.GetMessageText(174796)
                        Next
                        If sLeaveLines <> "" Then
                            sEmployeeLines &= sLeaveLines
                        End If
                    Next

                    Dim sMappedColumns As String = ""
                    ' After the days, each timesheet column is exported only if its mapping's pay
                    ' category starts with a fixed prefix from the string table. The category is
                    ' split on '~' and its second and third parts are written, so such a category
                    ' needs at least three parts.
                    For nColumn As Integer = 0 To useSubmit.Columns.Count - 1
                        Dim sngColumnMinutes As Single = 0
                        Dim nMapIndex As Integer = FindMappingIndex(MYOBBatch, Mappings.Mappings, grpEmployee.Name, useSubmit.Columns(nColumn).Name, bUseMYOByBatch)
                        If nMapIndex <> -1 Then
                            Dim mapping As clGlobalSettings.MyobSettings.clMapping = Mappings.Mappings(nMapIndex)
                            If mapping.MYOBPayCategory <> "" AndAlso mapping.MYOBPayCategory.StartsWith(StringTable.StringTable.GetMessageText(133054)) Then
                                Dim saMYOBRef() As String = mapping.MYOBPayCategory.Split("~"c)
                                ' Columns totalling zero minutes are skipped. The hours are
                                ' written with CStr, so 90 minutes appears as 1.5 in the current
                                ' culture's number format.
                                sngColumnMinutes = useSubmit.Rows(nEmployeePass).TotalColumnMinutes(nColumn, "", -1)
                                If sngColumnMinutes <> 0 Then
                                    sMappedColumns = sMappedColumns & StringTable.StringTable.GetMessageText(174836) & saMYOBRef(1) & StringTable.StringTable.GetMessageText(174894)
                                    sMappedColumns = sMappedColumns & StringTable.StringTable.GetMessageText(174904) & saMYOBRef(2) & StringTable.StringTable.GetMessageText(174962)
                                    sMappedColumns = sMappedColumns & StringTable.StringTable.GetMessageText(174994) & CStr(sngColumnMinutes / 60) & StringTable.StringTable.GetMessageText(175040)
                                    sMappedColumns &= StringTable.StringTable.GetMessageText(175060)
                                End If
                            End If
                            mapping = Nothing
                        End If
                    Next

                    If sMappedColumns <> "" Then
                        sEmployeeLines &= sMappedColumns
                    End If
                End If
            End If

            ' The employee block holds the external payroll code, the full name, the collected
            ' lines and the total hours. For example, 450 total minutes becomes 7.5 before
            ' formatting.
            If sEmployeeLines <> "" Then
                outstr = outstr & StringTable.StringTable.GetMessageText(175108) & stfUse(nStaffIdx).ExternalPayrollCode & StringTable.StringTable.GetMessageText(175188)
                outstr = outstr & StringTable.StringTable.GetMessageText(175218) & stfUse(nStaffIdx).FullName(True, False, False, False) & StringTable.StringTable.GetMessageText(175270) & sEmployeeLines
                outstr = outstr & StringTable.StringTable.GetMessageText(175304) & Format(nEmployeeTotalMinutes / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(175352)
                outstr &= StringTable.StringTable.GetMessageText(175382)
            End If
        Next

        outstr &= StringTable.StringTable.GetMessageText(175420)

        If sErrors <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(175452) & sErrors, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        ' The fixed string-table text is appended when ToDirectory does not already end with it,
        ' so the file name can be joined directly.
        Dim sDirectory As String = ToDirectory
        If sDirectory.Substring(sDirectory.Length - 1) <> StringTable.StringTable.GetMessageText(17466) Then
            sDirectory &= StringTable.StringTable.GetMessageText(17466)
        End If

        ' The name is built from the period's last day (StartDate plus 13 or 6 days) in a
        ' string-table date format, then FilePostfix, then a fixed string-table ending.
        Dim sFileName As String = sDirectory & Format(StartDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(132170)) & StringTable.StringTable.GetMessageText(4832) & FilePostfix & StringTable.StringTable.GetMessageText(175596)

        ' An existing file is only replaced after the user confirms. Cancel is the default button,
        ' and choosing it returns False without writing.
        If My.Computer.FileSystem.FileExists(sFileName) Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(175608) & sFileName & StringTable.StringTable.GetMessageText(130576), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                Return False
            End If
        End If

        Try
            ' Append is False, so the whole file is replaced. ASCII encoding turns any non-ASCII
            ' character, for example in a staff name, into a question mark.
            My.Computer.FileSystem.WriteAllText(sFileName, outstr, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' A write failure shows the exception message and returns False, skipping the
            ' confirmation.
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(175652) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

        MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(175720) & sFileName & StringTable.StringTable.GetMessageText(34868), MsgBoxStyle.OkOnly, Nothing)
        Return True
    End Function


    ''' <summary>
    ''' Collects one day's leave splits by role name. Each leave role yields one entry whose minutes
    ''' are summed and whose start and end dates span all of that role's splits.
    ''' </summary>
    Private Class SplitCollection

        Public Class SplitEntry
            Public StartTime As Date
            Public EndTime As Date
            Public RoleName As String
            ''' <summary>
            ''' Sum of the minutes of every split merged into this entry.
            ''' </summary>
            Public Minutes As Integer

        End Class

        Public Entries As List(Of SplitEntry)

        Public Sub New()

            Entries = New List(Of SplitEntry)

        End Sub

        ''' <summary>
        ''' Compares role names exactly. A match absorbs the new split: its minutes are added and
        ''' StartTime/EndTime widen to the earliest start and latest end, so an entry for day 3 to
        ''' day 3 becomes day 3 to day 4 after a split ending on day 4. Because SplitEntry is a
        ''' class, the With block updates the object held in the list.
        ''' </summary>
        Public Sub Add(ByVal StartDate As Date, ByVal EndDate As Date, ByVal Name As String, ByVal Minutes As Integer)
            Dim newItem As SplitEntry
            For nIndex As Integer = 0 To Entries.Count - 1

                With Entries(nIndex)

                    If .RoleName = Name Then

                        .Minutes += Minutes

                        If StartDate < .StartTime Then
                            .StartTime = StartDate
                        End If

                        If EndDate > .EndTime Then
                            .EndTime = EndDate
                        End If

                        ' There is at most one entry per role, so the search stops at the first
                        ' match.
                        Exit Sub

                    End If

                End With

            Next

            'if we get to here then the newitem is brand new
            newItem = New SplitEntry

            newItem.StartTime = StartDate
            newItem.EndTime = EndDate
            newItem.RoleName = Name
            newItem.Minutes = Minutes

            Entries.Add(newItem)

        End Sub

    End Class

    ''' <summary>
    ''' Produces the same export from Core API objects. It never shows a dialog: it returns False
    ''' with the message in outError, and it overwrites an existing file without asking. On success
    ''' the bare file name is added to Files with ToDirectory as its value, unless that name is
    ''' already a key.
    ''' </summary>
    Public Function WriteFileAPI2(ByRef Files As SortedList(Of String, String), ByRef outError As String, ByVal FilePostfix As String, ByVal SiteStaffList As Core.StaffList, ByVal ToDirectory As String, ByVal StartDate As Date, ByVal SiteTimesheet As Core.Timesheet, ByVal LastTimesheet As Core.Timesheet, ByVal SiteDepts As Core.Departments, ByVal SiteMappings As Core.Mappings, ByVal MYOBBatch As String, ByVal PayrollGarviDex As Core.GarviDexSettings, ByVal SitelGarviDex As Core.GarviDexSettings, ByVal SitePayGroup As Core.PayGroup, ByVal SiteCode As String, ByVal PayrollUserSettings As Core.UserSettings) As Boolean

        ' True only when centralised payroll is enabled and this location is the payroll bureau;
        ' the flag is passed to FullName when naming each employee.
        Dim bCentralisedPayroll As Boolean = If(PayrollGarviDex.CentralisedPayrollBureau, PayrollGarviDex.ThisLocationIsPayrollBureau, False)
        Dim bUseMYOByBatch As Boolean
        If PayrollGarviDex.UsePayGroupBatches Then
            bUseMYOByBatch = PayrollGarviDex.MYOBByBatch
        Else
            bUseMYOByBatch = False
        End If

        ' This flag is True when the site timesheet is not fortnightly. Each If(bFortnightly, 6,
        ' 13) then gives 6, a 7-day period, and 13 otherwise. This matches WriteFile, which passes
        ' FortnightlyTimesheet = False in the same DailyShiftList position.
        Dim bFortnightly As Boolean = Not SitelGarviDex.FortnightlyTimesheet

        Dim strOutput As String = StringTable.StringTable.GetMessageText(173798)
        Dim sErrors As String = ""

        Dim dicCollatedRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        ' Each collated row is fetched by position through ElementAtOrDefault on the keys, so
        ' every row is visited once.
        dicCollatedRows = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(SiteTimesheet)

        For nRowIndex As Integer = 0 To dicCollatedRows.Keys.Count - 1
            Dim collatedRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = dicCollatedRows(dicCollatedRows.Keys.ElementAtOrDefault(nRowIndex))
            Dim sEmployeeLines As String = ""
            Dim nEmployeeTotalMinutes As Integer = 0
            Dim sStaffCode As String = collatedRow.StaffCode
            Dim nSiteStaffListIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(SiteStaffList, sStaffCode, True)

            ' Staff missing from the site list, or hidden on the timesheet, produce no block.
            ' AwardRow is only assigned inside this branch, which is also the only place the block
            ' is written.
            If nSiteStaffListIndex <> -1 AndAlso Not SiteStaffList.Items(nSiteStaffListIndex).HideOnTimesheet Then
                Dim AwardRow As Core.StaffListItem = SiteStaffList.Items(nSiteStaffListIndex)
                Dim GroupEmployee As Core.Group = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayGroup(AwardRow, SitePayGroup)

                If GroupEmployee IsNot Nothing AndAlso Not GroupEmployee.NotToPayroll Then

                    Dim ShiftSpans As Core.APIIDList(Of Core.Timesheet.Split) = Nothing
                    ' Only the previous timesheet's final day for this staff code is consulted,
                    ' and only that day's shift splits are passed on. ShiftSpans stays Nothing
                    ' when there is no previous timesheet or that day has no shift.
                    If LastTimesheet IsNot Nothing Then
                        Dim LastRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow.Day = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRow(LastTimesheet, sStaffCode).Days(If(bFortnightly, 6, 13))
                        If LastRow.Shift IsNot Nothing Then
                            ShiftSpans = LastRow.Shift.Splits
                        End If
                        LastRow = Nothing
                    End If

                    ' The site's business hours are rebuilt as clTime values into a clPeriod. This
                    ' period goes to DailyShiftList together with the split break differential and
                    ' StartDate.
                    Dim dtStartTime As New clTime(SitelGarviDex.BusinessHours.Span.StartTime.Hour, SitelGarviDex.BusinessHours.Span.StartTime.Minute)
                    Dim dtEndTime As New clTime(SitelGarviDex.BusinessHours.Span.EndTime.Hour, SitelGarviDex.BusinessHours.Span.EndTime.Minute)
                    Dim prdDuration As New clPeriod(dtStartTime, dtEndTime)

                    'These indexes point to the splits within the daily shifts for each day
                    Dim myDailyAward As New AwardUtilsv2_0.modAPIAwardDailyShiftv2_0.DailyShiftList(prdDuration, SitelGarviDex.SplitBrkDifferential, StartDate, SitePayGroup, collatedRow, ShiftSpans, SiteDepts.Use = False, bFortnightly, _comodMain.GetRolesToExcludeFromExceptions(GroupEmployee, SitePayGroup))

                    For nCurrentDay As Integer = 0 To If(bFortnightly, 6, 13)

                        Dim DailyStartDate As Date = StartDate.AddDays(nCurrentDay)

                        Dim leaveSplits As New SplitCollection

                        For nShift As Integer = 0 To myDailyAward.Days(nCurrentDay).Count - 1
                            Dim sShiftLines As String = ""

                            For nSplitIdx As Integer = 0 To myDailyAward.Days(nCurrentDay)(nShift).ContainedSplits.Count - 1
                                Dim RosterRow As AwardUtilsv2_0.modAPIAwardDailyShiftv2_0.ContainedSplit = myDailyAward.Days(nCurrentDay)(nShift).ContainedSplits(nSplitIdx)

                                ' Split times here are full date-times, so their date parts give
                                ' the record dates directly. A split ending after midnight gets
                                ' the next day's date without the 1440-minute check that WriteFile
                                ' needs.
                                Dim idDate As Date = RosterRow.StartTime.Date
                                Dim edDate As Date = RosterRow.EndTime.Date
                                Dim sRowStartDate As String = Format(RosterRow.StartTime, StringTable.StringTable.GetMessageText(67500)) & StringTable.StringTable.GetMessageText(183492)
                                Dim sRowEndDate As String = Format(RosterRow.EndTime, StringTable.StringTable.GetMessageText(67500)) & StringTable.StringTable.GetMessageText(183492)

                                Dim bExclude As Boolean = False
                                Dim strRate As String = ""
                                Dim IsLeave As Boolean = False

                                If RosterRow.Role <> "" Then
                                    Dim nRoleIdx As Integer = -1
                                    nRoleIdx = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(SitePayGroup, RosterRow.Role, GroupEmployee.Name)
                                    If nRoleIdx <> -1 Then
                                        bExclude = SitePayGroup.Roles(nRoleIdx).ExcludeFromTimesheets
                                        strRate = SitePayGroup.Roles(nRoleIdx).WageEasyPayRateCode
                                        IsLeave = SitePayGroup.Roles(nRoleIdx).IsLeave
                                    End If
                                End If

                                If Not bExclude Then
                                    If IsLeave Then
                                        ' Leave minutes are the split length rounded by CInt, so
                                        ' 07:00 to 11:30 gives 270.
                                        leaveSplits.Add(idDate, edDate, RosterRow.Role, CInt((RosterRow.EndTime - RosterRow.StartTime).TotalMinutes))
                                    Else
                                        sShiftLines &= StringTable.StringTable.GetMessageText(173900)
                                        sShiftLines = sShiftLines & StringTable.StringTable.GetMessageText(173956) & Format(idDate, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(174018) & sRowStartDate & StringTable.StringTable.GetMessageText(183502)
                                        sShiftLines = sShiftLines & StringTable.StringTable.GetMessageText(174058) & Format(edDate, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(174018) & sRowEndDate & StringTable.StringTable.GetMessageText(183530)

                                        ' Job codes depend on the payroll user setting ByDept and
                                        ' a keyed lookup in the site departments. Unlike
                                        ' WriteFile, there is no choice of a parallel job code.
                                        If PayrollUserSettings.DB.ByDept AndAlso SiteDepts.Use Then
                                            If SiteDepts.Items.ContainsKey(RosterRow.Department) Then
                                                sShiftLines = sShiftLines & StringTable.StringTable.GetMessageText(174248) & SiteDepts.Items(RosterRow.Department).MYOBJob & StringTable.StringTable.GetMessageText(174312)
                                            Else
                                                sShiftLines &= StringTable.StringTable.GetMessageText(174158)
                                            End If
                                        Else
                                            sShiftLines &= StringTable.StringTable.GetMessageText(174158)
                                        End If

                                        If strRate <> "" Then
                                            sShiftLines = sShiftLines & StringTable.StringTable.GetMessageText(174342) & strRate & StringTable.StringTable.GetMessageText(174408)
                                        End If
                                        sShiftLines &= StringTable.StringTable.GetMessageText(174440)
                                    End If
                                    ' TotalMinutes is a Double, and the sum is converted back to
                                    ' Integer on assignment, so fractional minutes are rounded
                                    ' into the total.
                                    nEmployeeTotalMinutes += (RosterRow.EndTime - RosterRow.StartTime).TotalMinutes
                                End If

                                RosterRow = Nothing
                            Next

                            If sShiftLines <> "" Then
                                sEmployeeLines = sEmployeeLines & StringTable.StringTable.GetMessageText(174498) & sShiftLines
                                sEmployeeLines &= StringTable.StringTable.GetMessageText(174536)
                            End If
                        Next

                        Dim sLeaveLines As String = ""
                        For nLeave As Integer = 0 To leaveSplits.Entries.Count - 1
                            sLeaveLines = sLeaveLines & StringTable.StringTable.GetMessageText(174576) & leaveSplits.Entries(nLeave).RoleName & StringTable.StringTable.GetMessageText(174626) & Format(leaveSplits.Entries(nLeave).Minutes / 60, StringTable.StringTable.GetMessageText(134282)) & StringTable.StringTable.GetMessageText(33400)
                            sLeaveLines = sLeaveLines & StringTable.StringTable.GetMessageText(174648) & Format(leaveSplits.Entries(nLeave).StartTime, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(174700)
                            sLeaveLines = sLeaveLines & StringTable.StringTable.GetMessageText(174726) & Format(leaveSplits.Entries(nLeave).EndTime, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(174774)
                            sLeaveLines &= StringTable.StringTable.GetMessageText(174796)
                        Next
                        If sLeaveLines <> "" Then
                            sEmployeeLines &= sLeaveLines
                        End If
                    Next

                    Dim sMappedColumns As String = ""
                    For nColumnIndex As Integer = 0 To SiteTimesheet.PayGroups.Columns.Count - 1
                        ' Mappings are stored per batch key: the empty key, or MYOBBatch when
                        ' batch mapping is on. A missing batch, or a missing pay group and column
                        ' pair, means the column is not exported.
                        Dim strDBMapping As String = ""
                        If bUseMYOByBatch Then
                            strDBMapping = MYOBBatch
                        End If

                        If SiteMappings.DB.ContainsKey(strDBMapping) Then
                            Dim dbMapping As New Core.DBMappingKey
                            dbMapping.PayGroup = GroupEmployee.Name
                            dbMapping.ColName = SiteTimesheet.PayGroups.Columns(nColumnIndex).Name

                            If SiteMappings.DB(strDBMapping).Items.ContainsKey(dbMapping) Then
                                'next get the mapping value
                                Dim sMappingValue As String = SiteMappings.DB(strDBMapping).Items(dbMapping)
                                ' As in WriteFile, the value must start with the fixed prefix and
                                ' split on '~' into at least three parts. Column minutes come from
                                ' the collated row, and zero totals are skipped.
                                If sMappingValue <> "" AndAlso sMappingValue.StartsWith(StringTable.StringTable.GetMessageText(133054)) Then
                                    Dim saMYOBRef() As String = sMappingValue.Split("~"c)
                                    Dim sngColumnMinutes As Single = collatedRow.GetSplitColumnMinutes(nColumnIndex)
                                    If sngColumnMinutes <> 0 Then
                                        sMappedColumns = sMappedColumns & StringTable.StringTable.GetMessageText(174836) & saMYOBRef(1) & StringTable.StringTable.GetMessageText(174894)
                                        sMappedColumns = sMappedColumns & StringTable.StringTable.GetMessageText(174904) & saMYOBRef(2) & StringTable.StringTable.GetMessageText(174962)
                                        sMappedColumns = sMappedColumns & StringTable.StringTable.GetMessageText(174994) & CStr(sngColumnMinutes / 60) & StringTable.StringTable.GetMessageText(175040)
                                        sMappedColumns &= StringTable.StringTable.GetMessageText(175060)
                                    End If
                                End If
                            End If
                        End If
                    Next

                    If sMappedColumns <> "" Then
                        sEmployeeLines &= sMappedColumns
                    End If
                End If

                ' Uses the same block layout as WriteFile, except that FullName also receives
                ' SiteCode and bCentralisedPayroll.
                If sEmployeeLines <> "" Then
                    strOutput = strOutput & StringTable.StringTable.GetMessageText(175108) & AwardRow.ExternalPayrollCode & StringTable.StringTable.GetMessageText(175188)
                    strOutput = strOutput & StringTable.StringTable.GetMessageText(175218) & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteCode, AwardRow, True, False, False, bCentralisedPayroll, False, False, False, False) & StringTable.StringTable.GetMessageText(175270) & sEmployeeLines
                    strOutput = strOutput & StringTable.StringTable.GetMessageText(175304) & Format(nEmployeeTotalMinutes / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(175352)
                    strOutput &= StringTable.StringTable.GetMessageText(175382)
                End If
            End If
        Next

        strOutput &= StringTable.StringTable.GetMessageText(175420)

        If sErrors <> "" Then
            outError = StringTable.StringTable.GetMessageText(175452) & sErrors
            Return False
        End If

        Dim sDirectory As String = ToDirectory
        If sDirectory.Substring(sDirectory.Length - 1) <> StringTable.StringTable.GetMessageText(17466) Then
            sDirectory &= StringTable.StringTable.GetMessageText(17466)
        End If

        ' Unlike WriteFile, sFileName holds only the name because it doubles as the key in Files;
        ' the directory is prefixed only for the write.
        Dim sFileName As String = Format(StartDate.AddDays(If(bFortnightly, 6, 13)), StringTable.StringTable.GetMessageText(132170)) & StringTable.StringTable.GetMessageText(4832) & FilePostfix & StringTable.StringTable.GetMessageText(175596)

        Try
            My.Computer.FileSystem.WriteAllText(sDirectory & sFileName, strOutput, False, System.Text.Encoding.ASCII)
            ' A name already in Files is not added again, though the file itself is still
            ' rewritten.
            If Not Files.ContainsKey(sFileName) Then
                Files.Add(sFileName, ToDirectory)
            End If
        Catch ex As Exception
            ' When the write throws, nothing is added to Files and the exception message is
            ' returned through outError.
            outError = StringTable.StringTable.GetMessageText(175652) & ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Searches the list in order and returns the index of the first mapping whose batch, pay group
    ''' and column name all match, or -1. Batch is compared only when UseBatch is set; otherwise the
    ''' empty string is, so only mappings saved with an empty batch are found.
    ''' </summary>
    Private Function FindMappingIndex(ByVal Batch As String, ByVal MappingList As List(Of clGlobalSettings.MyobSettings.clMapping), ByVal PayGroupName As String, ByVal ColumnName As String, ByVal UseBatch As Boolean) As Integer
        Dim sBatch As String = ""
        For nIndex As Integer = 0 To MappingList.Count - 1
            If UseBatch Then sBatch = Batch
            If MappingList(nIndex).Batch = sBatch AndAlso MappingList(nIndex).PayGroup = PayGroupName AndAlso MappingList(nIndex).ColumnName = ColumnName Then Return nIndex
        Next
        Return -1
    End Function


End Class
End Namespace
