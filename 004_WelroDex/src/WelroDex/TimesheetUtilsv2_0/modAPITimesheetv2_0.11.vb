' Builds the inputs that award and overtime calculations need from roster and timesheet shifts:
' per-staff day grids over a 28-day window, collated rows for the part of a pay cycle before a
' rolling range, timesheets stitched from weekly or fortnightly blocks, and a timesheet refilled
' from a roster and then allocated to pay minutes. Each reader loads shifts through the roster and
' timesheet API calls and then folds them together. In every merge, roster data is used only where
' no submitted timesheet covers the date. Errors from the reads come back through the ByRef error
' strings instead of being thrown here.
Option Strict Off
Imports System.ServiceModel
Imports System.Web.Script.Serialization
Imports ObsaTo
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetv2_0
    ''' <summary>
    ''' Returns each staff member's days for StartDate through StartDate+27, keyed by staff code. An
    ''' empty StaffCode includes every staff member. If the read fails, the result is an empty
    ''' dictionary and Err carries whatever the read reported.
    ''' </summary>
    Private Function BuildStaffDays(BridaToAPIv2_0 As Core, SiteCode As String, StartDate As Date, SaveInTimesheet As Boolean, Last28Days As Boolean, StaffCode As String, ByRef Err As String) As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS.Days)
        If SaveInTimesheet Then
            'Get the roster shifts
            Dim RosterShifts As Core.RosterShiftsList = Nothing
            'Get the timesheet shifts and then we can remove the roster shifts that are now existing as timesheet rows
            Dim TimesheetShifts As Core.TimesheetShiftsList = Nothing
            ' When saving in the timesheet, roster shifts are read together with timesheet shifts,
            ' so rostered days that have not yet been submitted can still be included.
            If RosterUtilsv2_0.modAPIRosterv2_0.ReadShiftsOnlyWithTimesheetShifts(BridaToAPIv2_0, SiteCode, StartDate, StartDate.AddDays(27), RosterShifts, TimesheetShifts, Err) Then
                Return MergeShiftsByStaff(TimesheetShifts, RosterShifts, StartDate, StaffCode)
            End If
        Else
            'Get the timesheet for its shifts which can also then tell us the date range for the roster
            Dim TSShifts As Core.TimesheetShiftsList = Nothing
            Dim TSType As Core.TimesheetType = Core.TimesheetType.ORIGINAL
            ' The Last28Days mode reads the PAYROLL copy of the timesheet; otherwise the ORIGINAL
            ' copy is read. No roster is read in this branch, so an empty roster list is merged.
            If Last28Days Then
                TSType = Core.TimesheetType.PAYROLL
            End If
            If ReadShiftsOnly(BridaToAPIv2_0, SiteCode, TSType, StartDate, StartDate.AddDays(27), TSShifts, Err) Then
                Return MergeShiftsByStaff(TSShifts, New Core.RosterShiftsList, StartDate, StaffCode)
            End If
        End If
        Return New Dictionary(Of String, AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS.Days)
    End Function

    ''' <summary>
    ''' Roster is ByRef, and the removals below change the caller's list. Timesheet days are written
    ''' first and roster days second, so a roster split on an unsubmitted date replaces the
    ''' timesheet entry for that staff member and day.
    ''' </summary>
    Private Function MergeShiftsByStaff(Timesheet As Core.TimesheetShiftsList, ByRef Roster As Core.RosterShiftsList, StartDate As Date, StaffCode As String) As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS.Days)
        'Firstly remove any roster days which already have a corresponding timesheet day and that timesheet has been submitted
        Dim SubmittedDates As New List(Of Date)

        For Dt = 0 To Timesheet.Count - 1
            If Timesheet(Dt).IsSubmitted Then
                SubmittedDates.Add(Timesheet(Dt).Date.Date)
            End If
        Next
        ' Walks backwards so that RemoveAt does not shift the items that are still to be checked.
        For Dt = Roster.Count - 1 To 0 Step -1
            If SubmittedDates.Contains(Roster(Dt).Date.Date) Then
                Roster.RemoveAt(Dt)
            End If
        Next

        Dim Days As New Dictionary(Of String, AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS.Days)

        For Dt = 0 To Timesheet.Count - 1
            Dim TSDate As Date = Timesheet(Dt).Date.Date
            For Sh = 0 To Timesheet(Dt).Shifts.Count - 1
                Dim Shift As Core.TimesheetShift = Timesheet(Dt).Shifts(Sh)
                Dim StaffMemberInDays As String = Shift.StaffCode
                ' An empty StaffCode means all staff. With a specific code, only the first
                ' matching shift of each day is used, because of the Exit For below.
                If StaffCode = "" OrElse Shift.StaffCode = StaffCode Then
                    For Spl = 0 To Shift.Splits.Count - 1
                        ' The key is created only when the shift has at least one split, so staff
                        ' with split-less shifts get no entry.
                        If Not Days.ContainsKey(StaffMemberInDays) Then
                            Days.Add(StaffMemberInDays, New AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS.Days)
                        End If
                        ' The day index is the offset from StartDate. For example, StartDate 1
                        ' March and a day of 3 March give n = 2. TotalDays is a Double, and it is
                        ' converted implicitly because Option Strict is off.
                        Dim n As Integer = (TSDate - StartDate).TotalDays
                        AddTimesheetSplitToTimes(Days, StaffMemberInDays, n, Shift.Splits(Spl))
                    Next
                    If StaffCode <> "" Then Exit For
                End If
            Next
        Next

        For Dt = 0 To Roster.Count - 1
            Dim TSDate As Date = Roster(Dt).Date.Date
            For Sh = 0 To Roster(Dt).Shifts.Count - 1
                Dim Shift As Core.RosterShift = Roster(Dt).Shifts(Sh)
                Dim StaffMemberInDays As String = Shift.StaffCode
                If StaffCode = "" OrElse Shift.StaffCode = StaffCode Then
                    For Spl = 0 To Shift.Splits.Count - 1
                        If Not Days.ContainsKey(StaffMemberInDays) Then
                            Days.Add(StaffMemberInDays, New AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS.Days)
                        End If
                        Dim n As Integer = (TSDate - StartDate).TotalDays
                        AddRosterSplit(Days, StaffMemberInDays, n, Shift.Splits(Spl))
                    Next
                    If StaffCode <> "" Then Exit For
                End If
            Next
        Next
        Return Days
    End Function

    ''' <summary>
    ''' Each call installs a fresh Day at index n, so only the last split processed for a staff
    ''' member on a given day remains. The split's start, end and role are copied into a
    ''' single-split Timesheet.Shift.
    ''' </summary>
    Private Sub AddTimesheetSplitToTimes(ByRef Days As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS.Days), StaffMemberInDays As String, n As Integer, Detail As Core.TimesheetSplitDetail)
        Days(StaffMemberInDays).DayEntries(n) = New AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS.Day
        Dim Split As New Core.Timesheet.Split With {.StartTime = Detail.StartTime, .EndTime = Detail.EndTime, .Role = Detail.Role}
        If Days(StaffMemberInDays).DayEntries(n).Shift Is Nothing Then
            Days(StaffMemberInDays).DayEntries(n).Shift = New Core.Timesheet.Shift
        End If
        Dim Shift As Core.Timesheet.Shift = Days(StaffMemberInDays).DayEntries(n).Shift
        Shift.StaffCode = StaffMemberInDays
        Shift.Splits = New Core.APIIDList(Of Core.Timesheet.Split) From {Split}
    End Sub

    ''' <summary>
    ''' This is the roster counterpart of AddTimesheetSplitToTimes. It replaces the day entry in the
    ''' same way and copies the roster split's start, end and role into a single-split shift.
    ''' </summary>
    Private Sub AddRosterSplit(ByRef Days As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS.Days), StaffMemberInDays As String, n As Integer, Detail As Core.RosterSplitDetail)
        Days(StaffMemberInDays).DayEntries(n) = New AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS.Day
        Dim Split As New Core.Timesheet.Split With {.StartTime = Detail.StartTime, .EndTime = Detail.EndTime, .Role = Detail.Role}
        Dim Shift As Core.Timesheet.Shift = Days(StaffMemberInDays).DayEntries(n).Shift
        Shift.StaffCode = StaffMemberInDays
        Shift.Splits = New Core.APIIDList(Of Core.Timesheet.Split) From {Split}
    End Sub


    ''' <summary>
    ''' Collates rows for the RollStartDateForward to RollEndDateForward range. When Offset &gt; 0,
    ''' the shifts worked earlier in the same pay cycle, up to the day before the range, are folded
    ''' in first so that overtime over the cycle can account for them.
    ''' </summary>
    Private Function GetCollatedRows(BridaToAPIv2_0 As Core, SiteCode As String, StartDate As Date, Offset As Integer, RollStartDateForward As Date, RollEndDateForward As Date, SaveInTimesheet As Boolean, Last28Days As Boolean, Last2Weeks As Boolean, StaffCode As String, ByRef Err As String) As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        Dim Timesheet As New Core.Timesheet(RollStartDateForward, RollEndDateForward)
        If Offset > 0 AndAlso StartDate < RollStartDateForward Then
            ' Steps forward by whole cycles until past the range start, then steps back one cycle
            ' to land on the last cycle start at or before it. For example, StartDate 1 Jan,
            ' Offset 14 and RollStart 20 Jan stop at 29 Jan, step back to 15 Jan, and read 15 Jan
            ' to 19 Jan.
            Do Until StartDate > RollStartDateForward
                StartDate = StartDate.AddDays(Offset)
            Loop
            StartDate = StartDate.AddDays(-Offset)
            ' If the cycle start equals RollStartDateForward, there are no earlier days to read.
            If StartDate < RollStartDateForward Then
                If SaveInTimesheet Then
                    'Get the roster shifts
                    Dim RosterShifts As Core.RosterShiftsList = Nothing
                    'Get the timesheet shifts and then we can remove the roster shifts that are now existing as timesheet rows
                    Dim TimesheetShifts As Core.TimesheetShiftsList = Nothing
                    If RosterUtilsv2_0.modAPIRosterv2_0.ReadShiftsOnlyWithTimesheetShifts(BridaToAPIv2_0, SiteCode, StartDate, RollStartDateForward.AddDays(-1), RosterShifts, TimesheetShifts, Err) Then
                        ' This overload also takes the roster shifts, so rostered but unsubmitted
                        ' days count toward the cycle totals.
                        CombinePaidSplitsFor4WeeklyOT(Last2Weeks, Timesheet, TimesheetShifts, RosterShifts, StaffCode)
                    End If
                Else
                    'Get the timesheet for its shifts which can also then tell us the date range for the roster
                    Dim TSShifts As Core.TimesheetShiftsList = Nothing
                    Dim TSType As Core.TimesheetType = Core.TimesheetType.ORIGINAL
                    If Last28Days Then
                        TSType = Core.TimesheetType.PAYROLL
                    End If
                    If ReadShiftsOnly(BridaToAPIv2_0, SiteCode, TSType, StartDate, RollStartDateForward.AddDays(-1), TSShifts, Err) Then
                        CombinePaidSplitsFor4WeeklyOT(Last2Weeks, Timesheet, TSShifts, StaffCode)
                    End If
                End If
            End If
        End If
        ' A specific StaffCode returns a one-entry dictionary keyed by that code.
        If StaffCode = "" Then
            Return AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(Timesheet)
        Else
            Return New Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) From {{StaffCode, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRow(Timesheet, StaffCode)}}
        End If
    End Function

    ''' <summary>
    ''' Builds a timesheet from NumDays2Add consecutive 7-day blocks, counting the first block. For
    ''' example, NumDays2Add = 4 reads StartDate, +7, +14 and +21, covering 28 days. With
    ''' NumDays2Add of zero or less, the empty timesheet from the constructor is returned.
    ''' </summary>
    Private Function GetFourWeeklyTimesheet(BridaToAPIv2_0 As Core, SiteCode As String, GarviDexSettings As Core.GarviDexSettings, Err As String, Last28Days As Boolean, NumDays2Add As Integer, StartDate As Date, ByRef ErrString As String) As Core.Timesheet
        Dim TS As New Core.Timesheet(StartDate, StartDate.AddDays(If(Last28Days, 6, 13)))

        If NumDays2Add > 0 Then
            Dim NextTS As Core.Timesheet = Nothing
            ' The first week is read directly into TS. Each later week is read into NextTS and
            ' combined into TS.
            Read(BridaToAPIv2_0, SiteCode, Core.TimesheetType.ORIGINAL, StartDate, StartDate.AddDays(6), Nothing, TS, ErrString)
            For Count = 2 To NumDays2Add
                StartDate = StartDate.AddDays(7)
                Read(BridaToAPIv2_0, SiteCode, Core.TimesheetType.ORIGINAL, StartDate, StartDate.AddDays(6), Nothing, NextTS, ErrString)
                ' Read errors go to ErrString, while the combine step is passed Err by value.
                CombinePaidSplitsFor4WeeklyOT(TS, NextTS, Err)
            Next
        End If
        Return TS
    End Function

    ''' <summary>
    ''' Same as GetFourWeeklyTimesheet but with 14-day blocks, so NumDays2Add = 2 covers 28 days.
    ''' </summary>
    Private Function GetFortnightTimesheet(BridaToAPIv2_0 As Core, SiteCode As String, GarviDexSettings As Core.GarviDexSettings, Err As String, Last28Days As Boolean, NumDays2Add As Integer, StartDate As Date, ByRef ErrString As String) As Core.Timesheet
        Dim TS As New Core.Timesheet(StartDate, StartDate.AddDays(If(Last28Days, 6, 13)))

        If NumDays2Add > 0 Then
            Dim NextTS As Core.Timesheet = Nothing
            Read(BridaToAPIv2_0, SiteCode, Core.TimesheetType.ORIGINAL, StartDate, StartDate.AddDays(13), Nothing, TS, ErrString)
            For Count = 2 To NumDays2Add
                StartDate = StartDate.AddDays(14)
                Read(BridaToAPIv2_0, SiteCode, Core.TimesheetType.ORIGINAL, StartDate, StartDate.AddDays(13), Nothing, NextTS, ErrString)
                CombinePaidSplitsFor4WeeklyOT(TS, NextTS, Err)
            Next
        End If
        Return TS
    End Function


    ''' <summary>
    ''' Refills a timesheet's unconfirmed days from the roster, recomputes public holiday parts, and
    ''' then allocates paid shifts to pay minutes, returning the result in outRows. All days are
    ''' reset and refilled only when fillAllDays is set.
    ''' </summary>
    Public Sub FillTimeSheetFromRoster(ByRef siteTimesheet As Core.Timesheet, ByRef outRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow), bridaToAPIv2_0 As Core, siteCode As String, siteGarviDex As Core.GarviDexSettings, siteUserSettings As Core.UserSettings,
                                       sitePayGroups As Core.PayGroups, siteCustomisedAward As Core.CustomisedAward, sitePayDetails As Core.PayDetails, sitePubHols As Core.PubHols, siteLocHols As Core.PubHols, siteStaffList As Core.StaffList, siteRoster As Core.Roster, rosterType As Core.RosterType, Optional fillAllDays As Boolean = False)
        Dim Err As String = ""
        Dim Dt As Date = GetRosterStartDate(siteRoster)

        Dim PayGroup As Core.PayGroup = GetActivePayGroup(sitePayGroups, Dt)
        Dim StaffListForTimesheet As Core.StaffList

        ' A timesheet with no pay groups takes the pay group active at the roster start date.
        If siteTimesheet Is Nothing OrElse CountGroups(siteTimesheet.PayGroups.Groups) = 0 Then
            siteTimesheet.PayGroups = PayGroup
        End If
        If siteTimesheet.Staff Is Nothing Then
            siteTimesheet.Staff = New List(Of Core.StaffListItem)
        End If

        StaffListForTimesheet = siteStaffList
        ' Once a timesheet is submitted and has its own staff, that staff list replaces the site
        ' list's items, so the fill uses the staff saved with the timesheet.
        If GetStaffListCount(siteTimesheet.Staff) > 0 AndAlso siteTimesheet.IsSubmitted Then
            StaffListForTimesheet.Items.Clear()
            For StCnt1 = 0 To GetStaffListCount(siteTimesheet.Staff) - 1
                StaffListForTimesheet.Items.Add(siteTimesheet.Staff(StCnt1))
            Next
        End If

        Dim siteDepartments As Core.Departments = siteUserSettings.Departments
        ' The old-format settings and pay group are built once here and reused by UpdateDay for
        ' every day.
        Dim garviDexSettingsOLD =
                GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ConvertToOldGarviDexFormat(siteGarviDex,
                                                                              siteDepartments)
        Dim siteUserSettingsSite As clSiteSettings = PrintSettingsFromUserSettings(siteUserSettings)
        Dim payGroupOLD As clGroups.clPayGroup = ToOldPayGroupFormat(siteTimesheet.PayGroups)

        Dim RosterLength As TimeSpan = SubtractDates(siteRoster.EndDate, GetRosterStartDate(siteRoster))
        ' The loop includes both ends. A roster from 1 March to 14 March spans 13 days and runs 14
        ' iterations.
        For StCnt = 0 To RosterLength.Days
            Dim DayDate As Date = Dt.AddDays(StCnt)
            ' Template rosters are not tied to real dates, so they get no public holiday parts.
            If rosterType = Core.RosterType.TEMPLATE Then
                siteTimesheet.Days(DayDate).PHParts = New List(Of Core.Timesheet.PHPart)
            Else
                siteTimesheet.Days(DayDate).PHParts = PubHolsUtilsv2_0.modAPIPubHolsv2_0.GetPHPartsForDay(DayDate, sitePubHols, siteLocHols, True, siteGarviDex)
            End If

            ' Confirmed days keep their shifts unless fillAllDays forces them to be cleared and
            ' refilled from the roster.
            If Not CType(GetDayByDate(siteTimesheet.Days, DayDate), Core.Timesheet.Day).IsConfirmed OrElse fillAllDays Then
                ClearShifts(siteTimesheet.Days(DayDate).Shifts)
                modAPITimesheetFillv2_0.UpdateDay(siteTimesheet, siteCode, StaffListForTimesheet, New List(Of String), Dt, StCnt, siteRoster, Nothing, Nothing, True, True, Nothing, garviDexSettingsOLD, siteUserSettingsSite, payGroupOLD, Nothing)
            End If
        Next

        'Get the last unconfirmed timesheet
        Dim LastUnconfirmedTimesheet = GetLastTimesheet(bridaToAPIv2_0, siteCode, Dt, siteGarviDex.FortnightlyTimesheet, Err)
        ' Details of the base period ending at the timesheet's end date are gathered, weekly when
        ' the roster is not fortnightly, for the interpreter's overtime allocation.
        Dim LastTimesheetDetails = GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(bridaToAPIv2_0, Dt, siteTimesheet.EndDate, True, garviDexSettingsOLD.ThisLocationIsPayrollBureau, siteCode, Not siteGarviDex.FortnightlyRoster, PayGroup, Err, "")

        AddManualCols(siteTimesheet, StaffListForTimesheet, siteCode, siteDepartments, siteTimesheet.PayGroups)

        Dim Interpreter As New Interpreter(siteTimesheet, siteGarviDex, siteUserSettings, sitePayGroups, siteCustomisedAward, sitePayDetails, sitePubHols, siteLocHols, False)

        ' With no staff on the timesheet, the site staff list is used and the final flag is True,
        ' so leave is gathered for all staff at the site.
        If GetStaffListCount(siteTimesheet.Staff) = 0 Then
            'There are no staff, so get all the leave for all staff at this site
            outRows =
                Interpreter.AllocateAllPaidShiftsToPayMinutes(Nothing, siteCode, StaffListForTimesheet, Dt,
                                                              True, LastUnconfirmedTimesheet, Nothing,
                                                              LastTimesheetDetails, False,
                                                              Not siteGarviDex.FortnightlyTimesheet,
                                                              siteCustomisedAward, False, True, True)
        Else
            outRows =
                Interpreter.AllocateAllPaidShiftsToPayMinutes(Nothing, siteCode, siteTimesheet.Staff, Dt, True,
                                                              LastUnconfirmedTimesheet, Nothing, LastTimesheetDetails, False,
                                                              Not siteGarviDex.FortnightlyTimesheet, siteCustomisedAward, False, True, False)
        End If
    End Sub

End Module
End Namespace
