' Helper functions for rostering screens. They map weekday names to positions in the roster week,
' turn stored weekly or fortnightly roster templates into shift templates for one staff member,
' and switch the active site. They also test week parity and holiday days, check department
' access, and prepare payroll and timesheet data. Most of them read shared settings, access lists
' and holidays from _comodFiles and the session instead of taking them as parameters.
' GetWeekdayIndexes and BuildShiftTemplates both depend on StartingWeekDayIndex.
' CheckUserSiteAccess may also load another site and close matching open forms.
Imports WelroDex
Imports Rostering.Calculations

Namespace App
Partial Module RosterHelpers
    ''' <summary>
    ''' Maps a weekday name to its position 1 to 7 in the roster week. Position i gets weekday
    ''' number (StartingWeekDayIndex + i) Mod 7 + 1, so with index 0 the positions 1 to 7 get
    ''' numbers 2, 3, 4, 5, 6, 7, 1. A name outside the seven throws KeyNotFoundException at the
    ''' lookup.
    ''' </summary>
    Function GetWeekdayIndexes(ByVal DayName As String) As Integer
        Dim i As Integer
        Dim ReturnArray As Dictionary(Of String, Integer)
        ReturnArray = New Dictionary(Of String, Integer)
        For i = 1 To 7
            ' The third argument 0 is FirstDayOfWeek.System, so the name given to each number
            ' follows the machine's first-day-of-week setting. The seven numbers are distinct, so
            ' Add never meets a duplicate key.
            ReturnArray.Add(WeekdayName((_comodFiles.GarviDex.StartingWeekDayIndex + i) Mod 7 + 1, False, 0), i)
        Next
        Return ReturnArray(DayName)
    End Function
    ''' <summary>
    ''' Reads each stored template week and builds, for StaffName, one clShiftTemplate per roster
    ''' week, each holding seven days of splits. A fortnightly template yields two of them. A week
    ''' whose template fails to read adds nothing and does not advance the numbering, so the numbers
    ''' stay consecutive.
    ''' </summary>
    Function BuildShiftTemplates(ByVal StaffName As String) As List(Of clStaffExt.clShiftTemplate)
        Dim WeekNo As Integer
        Dim ReturnVal As New List(Of clStaffExt.clShiftTemplate)
        ' WeekNo numbers the output templates. With a fortnightly roster and two readable template
        ' weeks, they are numbered 1, 2, 3, 4.
        WeekNo = 1
        For i = 1 To _comodFiles.SiteSettings.LeaveTemplate.WeekCount
            Dim roster As New clRoster
            Dim wlRoster As New SolriNia.Core.Roster
            Dim dayParticipationRoster As New ObsaTo.Core.Roster
            Dim StartDate As Date = _comodFiles.SiteSettings.LeaveTemplate.StartDate.Date
            ' Weekday with FirstDayOfWeek.Monday gives 1 to 7 starting at Monday, so the
            ' subtraction yields 0 for Monday. The date moves forward until it falls on the
            ' configured start day, which ends only when StartingWeekDayIndex lies in 0 to 6.
            While Weekday(StartDate, 2) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex
                StartDate = StartDate.AddDays(1)
            End While
            ' The template ID is a fixed prefix, then a weekly or fortnightly marker, then the
            ' week number i.
            Dim RosterID As String = StringTable.StringTable.GetMessageText(837146) & If(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(246902), StringTable.StringTable.GetMessageText(246926)) & i
            If _comodSerialise.ReadTemplate(Nothing, StartDate, RosterID, CurrentStaff, _comodFiles.StaffAPI, wlRoster, Nothing, dayParticipationRoster, Nothing, roster, False, True, True, True, True) Then
                Dim shiftTemplate As New clStaffExt.clShiftTemplate
                shiftTemplate.TemplateWeekNumber = WeekNo
                ' The second template is always built but is added only for fortnightly rosters,
                ' where it holds days 7 to 13.
                Dim shiftTemplate2 As clStaffExt.clShiftTemplate
                For j = 0 To 6
                    shiftTemplate.Days.Add(New clStaffExt.clDay)
                Next
                shiftTemplate2 = New clStaffExt.clShiftTemplate
                shiftTemplate2.TemplateWeekNumber = WeekNo + 1
                For j = 0 To 6
                    shiftTemplate2.Days.Add(New clStaffExt.clDay)
                Next
                If _comodFiles.GarviDex.FortnightlyRoster Then
                    WeekNo = WeekNo + 2
                Else
                    WeekNo = WeekNo + 1
                End If
                For j = 0 To 6
                    ' IndexOfShiftByStaff gives -1 when the staff member has no shift that day,
                    ' and the day then stays empty.
                    Dim DayIndex As Integer = RosterCalculations2.IndexOfShiftByStaff(dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)), StaffName)
                    If DayIndex <> -1 Then
                        For k = 0 To dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)).Shifts(DayIndex).Splits.Count - 1
                            Dim Split As New clStaffExt.clSplit
                            Split.Department = dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)).Shifts(DayIndex).Splits(k).Department
                            Split.Role = dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)).Shifts(DayIndex).Splits(k).Role
                            ' Each split's span is placed on the actual roster date of day j, with
                            ' its start and end times copied.
                            Split.Span = New clPeriod(dayParticipationRoster.StartDate.AddDays(j), dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)).Shifts(DayIndex).Splits(k).StartTime, dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)).Shifts(DayIndex).Splits(k).EndTime)
                            shiftTemplate.Days(j).Splits.Add(Split)
                        Next
                    End If
                Next
                ReturnVal.Add(shiftTemplate)
                If _comodFiles.GarviDex.FortnightlyRoster Then
                    For j = 7 To 13
                        Dim DayIndex As Integer = RosterCalculations2.IndexOfShiftByStaff(dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)), StaffName)
                        If DayIndex <> -1 Then
                            For k = 0 To dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)).Shifts(DayIndex).Splits.Count - 1
                                Dim Split As New clStaffExt.clSplit
                                Split.Department = dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)).Shifts(DayIndex).Splits(k).Department
                                Split.Role = dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)).Shifts(DayIndex).Splits(k).Role
                                Split.Span = New clPeriod(dayParticipationRoster.StartDate.AddDays(j), dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)).Shifts(DayIndex).Splits(k).StartTime, dayParticipationRoster.Days(dayParticipationRoster.StartDate.AddDays(j)).Shifts(DayIndex).Splits(k).EndTime)
                                ' Day j of the second week is stored at j - 7, so both templates
                                ' use indexes 0 to 6.
                                shiftTemplate2.Days(j - 7).Splits.Add(Split)
                            Next
                        End If
                    Next
                    ReturnVal.Add(shiftTemplate2)
                End If
            End If
        Next
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Switches to the site named SiteName, matched first against a site's Username and then
    ''' against its Name. It returns False only when a named site is not found or fails to load. The
    ''' default site and the main or app-credentials site take their own paths, which show the
    ''' no-main-site notice only when no command-line arguments were given.
    ''' </summary>
    Function CheckUserSiteAccess(ByVal frm As Form, ByVal SiteName As String, ByVal Access As clAccess) As Boolean
        Dim DefaultName As String
        Dim i, indx, j As Integer
        DefaultName = DefaultSiteName
        If Access Is Nothing Then
            ' With no access list passed in, a clone of the global list is searched instead.
            Access = CType(CloneAccess(_comodFiles.Access), clAccess)
        End If
        indx = -1
        j = Access.Sites.Count - 1
        For i = 0 To j
            If Access.Sites(i).Username = SiteName Then
                indx = i
                Exit For
            End If
        Next
        If indx = -1 Then
            j = Access.Sites.Count - 1
            For i = 0 To j
                If Access.Sites(i).Name = SiteName Then
                    indx = i
                    Exit For
                End If
            Next
        End If
        If SiteName = DefaultName Then
            If SiteName = _comodFiles.Access.MainSiteName AndAlso My.Application.CommandLineArgs.Count = 0 Then
                StartupHelpers.StartupTasks.ShowNoMainSite(frm, False, True)
                LoadSite(frm, False, New clAccess.Site, Cloud.Session.modSession.OrigUsername, False)
            Else
                LoadSite(frm, True, New clAccess.Site, Cloud.Session.modSession.OrigUsername, False)
            End If
            SiteName = _comodFiles.Access.MainSiteName
        ElseIf SiteName = _comodFiles.AppCredentials.Username OrElse SiteName = _comodFiles.Access.MainSiteName Then
            If My.Application.CommandLineArgs.Count = 0 Then
                StartupHelpers.StartupTasks.ShowNoMainSite(frm, False, True)
                LoadSite(frm, True, New clAccess.Site, Cloud.Session.modSession.OrigUsername, False)
            End If
        Else
            ' The position found in Access is used to read _comodFiles.Access.Sites. LoadSite
            ' receives a clone of that entry together with its Username.
            If indx = -1 OrElse Not LoadSite(frm, True, _comodMain.Clone(Of clAccess.Site)(_comodFiles.Access.Sites(indx)), _comodFiles.Access.Sites(indx).Username, False) Then
                Return False
            End If
            SiteName = _comodFiles.Access.Sites(indx).Name
        End If
        ' Runs backward because closing a form removes it from OpenForms, which shifts the indexes
        ' of the forms after it.
        For i = My.Application.OpenForms.Count - 1 To 0 Step -1
            If My.Application.OpenForms(i).Text = StringTable.StringTable.GetMessageText(702676) Then
                My.Application.OpenForms(i).Close()
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Tells whether dt falls an even number of calendar weeks from WeekStartDate. DateDiff counts
    ''' week boundaries crossed, with Sunday as the default first day. A Monday start and a date 14
    ''' days later give 2 and True, while 7 days later gives 1 and False. Earlier dates give
    ''' negative counts, and -1 Mod 2 is -1, so those also give False.
    ''' </summary>
    Public Function IsEvenWeekOfYear(ByVal WeekStartDate As Date, ByVal dt As Date) As Boolean
        If DateDiff(DateInterval.WeekOfYear, WeekStartDate, dt) Mod 2 = 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns True only for a day that IsPublicHoliday reports as a holiday and whose day parts
    ''' each span the whole day, counting 00:00 and 24:00 inclusively. Any other day, including an
    ''' ordinary working day, gives False.
    ''' </summary>
    Public Function IsDayAvailable(ByVal dt As Date) As Boolean
        Dim isHoliday, PartialDay As Boolean
        Dim DayParts As List(Of clPeriod)
        Dim i, j As Integer
        isHoliday = IsPublicHoliday(dt, _comodFiles.PubHols, _comodFiles.LocHols, True)
        PartialDay = False
        DayParts = _comodMain.GetDaysParts(dt, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
        j = DayParts.Count - 1
        For i = 0 To j
            ' A single day part that misses either midnight marks the whole day as partial. An
            ' empty list leaves PartialDay False, so a holiday with no parts counts as a full day.
            If Not PeriodContains(DayParts(i), New clTime(0, 0), True) OrElse Not PeriodContains(DayParts(i), New clTime(24, 0), True) Then
                PartialDay = True
            End If
        Next
        If isHoliday Then
            Return Not PartialDay
        End If
        Return False
    End Function
    Public Function GetConfigValue() As String
        Return CStr(LookupText(837180))
    End Function
    ''' <summary>
    ''' Returns True as soon as any configured department name appears in the logged-in user's
    ''' AccessibleDepartments. With no departments it returns False.
    ''' </summary>
    Public Function HasAccessibleDepartment() As Boolean
        Dim i As Integer
        For i = 0 To _comodFiles.GarviDex.Departments.Count - 1
            If _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(_comodFiles.GarviDex.Departments(i).Name) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Copies each payroll item into a clSubmittedItem in the same order. Each copy gets both the
    ''' original TimesheetToUpdate and a printable form of it converted against the item's start
    ''' date. An empty list gives an empty result.
    ''' </summary>
    Public Function ConvertPayrollItems(ByVal MultiplePayrollItems As List(Of frmPayroll_API.PayrollItem)) As List(Of clSubmittedItem)
        Dim i As Integer
        Dim PayrollItem As frmPayroll_API.PayrollItem
        Dim MultiplePayrollItemsLoc As New List(Of clSubmittedItem)
        i = 0
        Do While i <= MultiplePayrollItems.Count - 1
            PayrollItem = MultiplePayrollItems(i)
            MultiplePayrollItemsLoc.Add(New clSubmittedItem(PayrollItem.Server, PayrollItem.Password, PayrollItem.CompanyFile, PayrollItem.MYOBAdvanced, TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(PayrollItem.StartDate, PayrollItem.TimesheetToUpdate, False, Nothing), PayrollItem.TimesheetToUpdate, PayrollItem.SiteName, PayrollItem.FullSiteName, PayrollItem.StartDate, PayrollItem.IsWeekly, PayrollItem.PayGroupBatchName, PayrollItem.MYOBJobNumber, PayrollItem.TABSLocationID, PayrollItem.SeparatePayrollForMainSite, PayrollItem.customisedAward) With {.Depts = PayrollItem.Depts, .DeptsControlledCentrally = PayrollItem.DeptsControlledCentrally, .Roles = PayrollItem.Roles, .RolesControlledCentrally = PayrollItem.RolesControlledCentrally, .MainPassword = PayrollItem.MainPassword, .MainServer = PayrollItem.MainServer, .MainSiteName = PayrollItem.MainSiteName, .OverrideStartingWeekDayIndexPlusOne = PayrollItem.OverrideStartingWeekDayIndexPlusOne, .ReallocatedHours = PayrollItem.ReallocatedHours, .Success = PayrollItem.Success})
            PayrollItem = Nothing
            i = i + 1
        Loop
        Return MultiplePayrollItemsLoc
    End Function
    ''' <summary>
    ''' Fills paid minutes for every manual column of each row whose staff code is found in the
    ''' timesheet's staff list. Rows with unknown codes are left untouched.
    ''' </summary>
    Public Sub FillSubmittedRows(ByRef Timesheet As clSubmitted)
        Dim StaffPayGroups As clGroups.clPayGroup
        Dim StaffClass As clStaff
        Dim i, j As Integer
        Dim Index As Integer
        Dim s, SCode As String
        Dim e As clStaff.Entry
        Dim RHrs As Single
        StaffPayGroups = Timesheet.PayGroups
        StaffClass = Timesheet.Staff
        For i = 0 To Timesheet.Rows.Count - 1
            SCode = Timesheet.Rows(i).StaffCode
            Index = IndexOfStaff(StaffClass, SCode, True)
            s = ""
            If Index <> -1 Then
                e = StaffClass(Index)
                ' The session username joined with the staff code forms the key passed to
                ' FillPaidSplitMinutes.
                s = Cloud.Session.modSession.Username & e.Code
                For j = 0 To Timesheet.Columns.Count - 1
                    If Timesheet.Columns(j).IsManual Then
                        RHrs = 0
                        If Index <> -1 AndAlso IsMainSiteForStaff(e) Then
                            ' A default allowance applies only at the staff member's main site;
                            ' elsewhere RHrs stays 0. The pay group column is read at the same
                            ' position j, so its columns must line up with the timesheet's
                            ' columns.
                            RHrs = GetDefaultAllowance(e, StaffPayGroups.Columns(j).Name)
                        End If
                        FillPaidSplitMinutes(Timesheet, i, j, RHrs, s)
                    End If
                Next
            End If
        Next
    End Sub
End Module
End Namespace
