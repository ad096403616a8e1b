' Provides clock-on and timesheet helpers that keep no state of their own; they read shared
' settings and data from _comodFiles, _comodMain, _comodSerialise and modSession. The clock-on
' helpers check the session user, list the worked roles of the current pay group, and check a
' chosen department and role against the site settings. The timesheet helpers find the first
' unsubmitted period and work out business-day bounds. The report builders load a first period,
' then merge each later period into it. Each period reuses a stored original timesheet that starts
' on the same day, and otherwise is built from the roster.
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports ObsaTo.Core

Namespace ClockOn.Rules
Module ClockOnHelpers

    ''' <summary>
    ''' Returns True when the session username equals one string-table message. When a debugger is
    ''' attached, a second message also matches. In all other cases it returns False.
    ''' </summary>
    Public Function IsUserNamed() As Boolean

        Dim Result As Boolean

        If modSession.Username = StringTable.StringTable.GetMessageText(630556) Then
            Result = True
        ElseIf Debugger.IsAttached Then
            ' This branch runs only when the first comparison failed, so the second name is
            ' accepted only under a debugger.
            Result = modSession.Username = StringTable.StringTable.GetMessageText(630576)
        Else
            Result = False
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Uses the pay group in force at the current moment. It returns the names of its worked roles
    ''' in order of first appearance, without duplicates. For example, roles A (worked), B (not
    ''' worked) and A (worked) give a list holding only "A".
    ''' </summary>
    Public Function GetWorkedRoleNames() As List(Of String)

        Dim PayGroup = _comodFiles.Groups.At(Now)

        Dim Roles As New List(Of String)

        For DetailIndex = 0 To PayGroup.Roles.Count - 1

            If PayGroup.Roles(DetailIndex).IsWorked Then
                ' List.Contains uses the default string comparer, so names that differ only in
                ' letter case count as different roles.
                If Not Roles.Contains(PayGroup.Roles(DetailIndex).Name) Then
                    Roles.Add(PayGroup.Roles(DetailIndex).Name)
                End If
            End If

        Next

        Return Roles

    End Function

    Public Function IsRolePromptEnabled() As Boolean

        Return _comodFiles.SiteSettings.PromptForRoleAtClockon

    End Function

    Public Function IsDeptPromptEnabled() As Boolean

        Return _comodFiles.SiteSettings.PromptForDeptAtClockon

    End Function

    ''' <summary>
    ''' Returns True when the clock-on may go ahead. On False, FullMessage holds the reason to show.
    ''' Either skip setting makes any department and role acceptable. The order of the checks
    ''' decides which message appears.
    ''' </summary>
    Public Function TryResolveClockOnRole(ByVal DeptName As String,
                                          ByVal RoleName As String,
                                          ByRef FullMessage As String) As Boolean

        FullMessage = ""

        ' The desktop no-prompt option comes first, so it overrides the mandatory setting below.
        If _comodFiles.GarviDex.Custom.NoPromptForClockOnRoleOnDesktop Then
            Return True
        End If

        If Not _comodFiles.SiteSettings.ClockRoleDeptMandatory Then
            Return True
        End If

        ' When both prompts are on, a missing department, a missing role, or both missing all give
        ' the one combined message. The department-only and role-only messages below are used only
        ' when a single prompt is enabled.
        If IsRolePromptEnabled() AndAlso IsDeptPromptEnabled() Then

            ' In VB, comparing a Nothing string with "" gives True, so a Nothing argument counts
            ' as missing here.
            If DeptName = "" OrElse RoleName = "" Then
                FullMessage = StringTable.StringTable.GetMessageText(630596)
                Return False
            End If

        End If

        If IsDeptPromptEnabled() Then

            If DeptName = "" Then
                FullMessage = StringTable.StringTable.GetMessageText(630696)
                Return False
            End If

        End If

        If IsRolePromptEnabled() Then

            If RoleName = "" Then
                FullMessage = StringTable.StringTable.GetMessageText(630778)
                Return False
            End If

        End If

        FullMessage = ""
        Return True

    End Function

    ''' <summary>
    ''' Returns the start date of the first period with no submitted original timesheet for the
    ''' session user, as a Date boxed in Object. It returns Nothing if the timesheet list cannot be
    ''' fetched.
    ''' </summary>
    Public Function GetFirstUnsubmittedTimesheetDate(ByVal SourceForm As Form,
                                                     Optional ByVal CanUseAsync As Boolean = True) As Object

        Dim LatestSubmitted As New List(Of String)

        Dim StartDate As Date = _comodFiles.SiteSettings.StartDateOfFirstTimesheet

        Dim Timesheets As TimesheetList = Nothing
        ' The list call fills Timesheets only when it succeeds. Returning before the loop keeps a
        ' Nothing list from being indexed.
        If Not TimesheetUtilsv2_0.modAPITimesheetv2_0.List(SourceForm, modSession.Username, TimesheetType.ORIGINAL, Timesheets, CanUseAsync) Then

            Return Nothing

        End If

        For TimesheetIndex = 0 To Timesheets.Count - 1

            If Timesheets(TimesheetIndex).IsSubmitted Then
                ' Each submitted start date is stored as formatted text plus a suffix. The lookup
                ' below builds its key the same way, so a match depends only on that formatted
                ' text.
                LatestSubmitted.Add(Format(Timesheets(TimesheetIndex).StartDate, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(523278))
            End If

        Next

        ' The only way out of this loop is the Return. The search steps forward from the
        ' configured first timesheet date until it reaches a date with no submitted sheet.
        While True

            If Not LatestSubmitted.Contains(Format(StartDate, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(523278)) Then

                Return StartDate

            End If

            ' Steps 14 days for fortnightly timesheets and 7 otherwise. For example, with weekly
            ' sheets submitted for the first two weeks, the third start date (first date plus 14
            ' days) is returned.
            StartDate = StartDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 14, 7)))

        End While

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds the date and time at which the business day containing RoundedDate starts, from the
    ''' business-hours span start time.
    ''' </summary>
    Public Function GetBusinessDayStart(ByVal RoundedDate As Date) As Date

        Dim StartTime As clTime

        RoundedDate = CDate(Format(RoundedDate, StringTable.StringTable.GetMessageText(237358)))

        ' Only the call's effect is used; its return value is discarded. It runs before
        ' BusinessHours is read.
        _comodMain.GetDayIndex(RoundedDate)

        StartTime = _comodFiles.GarviDex.BusinessHours.Span.StartTime

        ' A start hour below zero means the business day begins on the previous calendar day, so
        ' the date moves back one day before the time is attached.
        If StartTime.Hour < 0 Then
            RoundedDate = RoundedDate.AddDays(-1)
        End If

        Return CDate(Format(RoundedDate, StringTable.StringTable.GetMessageText(237358)) & StringTable.StringTable.GetMessageText(4832) & StartTime.ToString(False, False))

    End Function

    ''' <summary>
    ''' Mirrors GetBusinessDayStart for the end time. An end hour of 24 or more places the end on
    ''' the next calendar day.
    ''' </summary>
    Public Function GetBusinessDayEnd(ByVal RoundedDate As Date) As Date

        Dim RoundedDateDate As Date = CDate(Format(RoundedDate, StringTable.StringTable.GetMessageText(237358)))

        _comodMain.GetDayIndex(RoundedDateDate)

        Dim EndTime As clTime = _comodFiles.GarviDex.BusinessHours.Span.EndTime

        Dim Result As Date

        ' For example, an end hour of 24 or more moves the date part to the day after RoundedDate.
        ' An earlier hour keeps the same day.
        If EndTime.Hour >= 24 Then
            Result = CDate(Format(RoundedDateDate.AddDays(1), StringTable.StringTable.GetMessageText(237358)) & StringTable.StringTable.GetMessageText(4832) & EndTime.ToString(False, False))
        Else
            Result = CDate(Format(RoundedDateDate, StringTable.StringTable.GetMessageText(237358)) & StringTable.StringTable.GetMessageText(4832) & EndTime.ToString(False, False))
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Builds one combined submitted report covering NumOfSubmitted consecutive weeks, starting at
    ''' StartDate. A count of zero or less returns an empty clSubmitted.
    ''' </summary>
    Public Function BuildSubmittedReport(ByVal SourceForm As Form,
                                         ByVal IsMainUser As Boolean,
                                         ByVal Username As String,
                                         ByVal NumOfSubmitted As Integer,
                                         ByVal StartDate As Date,
                                         ByVal ProduceCosts As Boolean,
                                         ByVal UserHasViewHourlyRates As Boolean) As clSubmitted

        Dim Result As clSubmitted
        Dim WeekTimesheet As Timesheet
        Dim AllocatedTS As clSubmitted
        Dim IsLastWeek As Boolean

        Result = New clSubmitted
        WeekTimesheet = Nothing

        If NumOfSubmitted <= 0 Then
            Return Result
        End If

        AllocatedTS = New clSubmitted
        ' Hourly-rate costing is requested only for the final week, and only when the user may
        ' view hourly rates. For a count of 1, the first week is also the last.
        IsLastWeek = (NumOfSubmitted = 1)

        If IsMainUser Then

            Result = BuildSubmittedForWeek(SourceForm, False, StartDate, IsLastWeek AndAlso UserHasViewHourlyRates)

        Else

            ' For another user, the read supplies WeekTimesheet. Result is then replaced by the
            ' printable form of that sheet, whatever the read put into it.
            _comodSerialise.ReadSubmittedOrTimesheet(SourceForm, Username, StartDate, WeekTimesheet, Result, IsLastWeek AndAlso UserHasViewHourlyRates, True, False, False)
            Result = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(StartDate, WeekTimesheet, False, Nothing)

        End If

        ' For example, with a count of 3 the loop loads the weeks at StartDate plus 7 and plus 14
        ' days. Only the week at plus 14 is flagged as last.
        For WeekIndex = 2 To NumOfSubmitted

            IsLastWeek = (WeekIndex = NumOfSubmitted)

            StartDate = StartDate.AddDays(7)

            If IsMainUser Then
                AllocatedTS = BuildSubmittedForWeek(SourceForm, False, StartDate, IsLastWeek AndAlso UserHasViewHourlyRates)
            Else
                _comodSerialise.ReadSubmittedOrTimesheet(SourceForm, Username, StartDate, WeekTimesheet, AllocatedTS, IsLastWeek AndAlso UserHasViewHourlyRates, True, False, False)
                AllocatedTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(StartDate, WeekTimesheet, False, Nothing)
            End If

            ' Each later week is merged into the first week's report, so Result accumulates the
            ' whole span.
            Result.CombinePaidSplitsFor4WeeklyOr8WeeklyOT(AllocatedTS)

        Next

        Return Result

    End Function

    ''' <summary>
    ''' Same flow as BuildSubmittedReport, with two differences. IgnoreBaseTimesheet is passed on
    ''' for the session user, and later periods are 14 days apart rather than 7.
    ''' </summary>
    Public Function BuildSubmittedPeriodReport(ByVal SourceForm As Form,
                                               ByVal IsMainUser As Boolean,
                                               ByVal IgnoreBaseTimesheet As Boolean,
                                               ByVal Username As String,
                                               ByVal NumOfSubmitted As Integer,
                                               ByVal StartDate As Date,
                                               ByVal ProduceCosts As Boolean,
                                               ByVal UserHasViewHourlyRates As Boolean) As clSubmitted

        Dim Result As clSubmitted
        Dim WeekTimesheet As Timesheet
        Dim AllocatedTS As clSubmitted
        Dim IsLastWeek As Boolean

        Result = New clSubmitted()
        WeekTimesheet = Nothing

        If NumOfSubmitted <= 0 Then
            Return Result
        End If

        AllocatedTS = New clSubmitted
        IsLastWeek = (NumOfSubmitted = 1)

        If IsMainUser Then

            Result = BuildSubmittedForWeek(SourceForm, IgnoreBaseTimesheet, StartDate, IsLastWeek AndAlso UserHasViewHourlyRates)

        Else

            _comodSerialise.ReadSubmittedOrTimesheet(SourceForm, Username, StartDate, WeekTimesheet, Result, IsLastWeek AndAlso UserHasViewHourlyRates, True, False, False)
            Result = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(StartDate, WeekTimesheet, False, Nothing)

        End If

        For WeekIndex = 2 To NumOfSubmitted

            IsLastWeek = (WeekIndex = NumOfSubmitted)

            ' With a count of 3, the periods start at StartDate, StartDate plus 14 and StartDate
            ' plus 28 days.
            StartDate = StartDate.AddDays(14)

            If IsMainUser Then
                AllocatedTS = BuildSubmittedForWeek(SourceForm, IgnoreBaseTimesheet, StartDate, IsLastWeek AndAlso UserHasViewHourlyRates)
            Else
                _comodSerialise.ReadSubmittedOrTimesheet(SourceForm, Username, StartDate, WeekTimesheet, AllocatedTS, IsLastWeek AndAlso UserHasViewHourlyRates, True, False, False)
                AllocatedTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(StartDate, WeekTimesheet, False, Nothing)
            End If

            Result.CombinePaidSplitsFor4WeeklyOr8WeeklyOT(AllocatedTS)

        Next

        Return Result

    End Function

    ''' <summary>
    ''' Builds a combined Timesheet over NumOfSubmitted weeks 7 days apart. Later weeks are merged
    ''' through CombinePaidSplitsFor4WeeklyOT, together with UsernameInOtherTimesheet.
    ''' </summary>
    Public Function BuildTimesheetForWeeks(ByVal SourceForm As Form,
                                           ByVal IsMainUser As Boolean,
                                           ByVal Username As String,
                                           ByVal UsernameInOtherTimesheet As String,
                                           ByVal IsWeekly As Boolean,
                                           ByVal NumOfSubmitted As Integer,
                                           ByVal StartDate As Date,
                                           ByVal ProduceCosts As Boolean,
                                           ByVal UserHasViewHourlyRates As Boolean) As Timesheet

        ' The preset span is 7 days for weekly and 14 for fortnightly. It is returned unchanged
        ' when the count is zero or less, and is otherwise replaced or filled by the first load.
        Dim TS As New Timesheet(StartDate, StartDate.AddDays(If(IsWeekly, 6, 13)))
        Dim AllocatedTS As Timesheet
        Dim IsLastWeek As Boolean

        If NumOfSubmitted <= 0 Then
            Return TS
        End If

        AllocatedTS = Nothing
        IsLastWeek = (NumOfSubmitted = 1)

        If IsMainUser Then
            TS = LoadTimesheetForWeek(SourceForm, Username, StartDate, IsWeekly, IsLastWeek AndAlso UserHasViewHourlyRates)
        Else
            ' For another user, TS itself is handed to the read, and no clSubmitted is asked for.
            _comodSerialise.ReadSubmittedOrTimesheet(SourceForm, Username, StartDate, TS, Nothing, IsLastWeek AndAlso UserHasViewHourlyRates, True, False, False)
        End If

        For WeekIndex = 2 To NumOfSubmitted

            IsLastWeek = (WeekIndex = NumOfSubmitted)

            StartDate = StartDate.AddDays(7)

            If IsMainUser Then
                AllocatedTS = LoadTimesheetForWeek(SourceForm, Username, StartDate, IsWeekly, IsLastWeek AndAlso UserHasViewHourlyRates)
            Else
                _comodSerialise.ReadSubmittedOrTimesheet(SourceForm, Username, StartDate, AllocatedTS, Nothing, IsLastWeek AndAlso UserHasViewHourlyRates, True, False, False)
            End If

            ' Each later week's timesheet is merged into TS, so TS accumulates the whole span.
            TimesheetUtilsv2_0.modAPITimesheetv2_0.CombinePaidSplitsFor4WeeklyOT(TS, AllocatedTS, UsernameInOtherTimesheet)

        Next

        Return TS

    End Function

    ''' <summary>
    ''' Same as BuildTimesheetForWeeks, except that later periods start 14 days apart.
    ''' </summary>
    Public Function BuildTimesheetForDays(ByVal SourceForm As Form,
                                          ByVal IsMainUser As Boolean,
                                          ByVal Username As String,
                                          ByVal UsernameInOtherTimesheet As String,
                                          ByVal IsWeekly As Boolean,
                                          ByVal NumOfSubmitted As Integer,
                                          ByVal StartDate As Date,
                                          ByVal ProduceCosts As Boolean,
                                          ByVal UserHasViewHourlyRates As Boolean) As Timesheet

        Dim TS As New Timesheet(StartDate, StartDate.AddDays(If(IsWeekly, 6, 13)))
        Dim AllocatedTS As Timesheet
        Dim IsLastWeek As Boolean

        If NumOfSubmitted <= 0 Then
            Return TS
        End If

        AllocatedTS = Nothing
        IsLastWeek = (NumOfSubmitted = 1)

        If IsMainUser Then
            TS = LoadTimesheetForWeek(SourceForm, Username, StartDate, IsWeekly, IsLastWeek AndAlso UserHasViewHourlyRates)
        Else
            _comodSerialise.ReadSubmittedOrTimesheet(SourceForm, Username, StartDate, TS, Nothing, IsLastWeek AndAlso UserHasViewHourlyRates, True, False, False)
        End If

        For WeekIndex = 2 To NumOfSubmitted

            IsLastWeek = (WeekIndex = NumOfSubmitted)

            StartDate = StartDate.AddDays(14)

            If IsMainUser Then
                AllocatedTS = LoadTimesheetForWeek(SourceForm, Username, StartDate, IsWeekly, IsLastWeek AndAlso UserHasViewHourlyRates)
            Else
                _comodSerialise.ReadSubmittedOrTimesheet(SourceForm, Username, StartDate, AllocatedTS, Nothing, IsLastWeek AndAlso UserHasViewHourlyRates, True, False, False)
            End If

            TimesheetUtilsv2_0.modAPITimesheetv2_0.CombinePaidSplitsFor4WeeklyOT(TS, AllocatedTS, UsernameInOtherTimesheet)

        Next

        Return TS

    End Function

    ''' <summary>
    ''' For the session user, first looks for a stored original timesheet starting on WeekStartDate
    ''' and converts it for printing. Only when no such sheet is found or read does it build a
    ''' report from the roster.
    ''' </summary>
    Private Function BuildSubmittedForWeek(ByVal SourceForm As Form,
                                           ByVal IgnoreBaseTimesheet As Boolean,
                                           ByVal WeekStartDate As Date,
                                           ByVal ProduceCosts As Boolean) As clSubmitted

        Dim RoundedTS As clSubmitted
        Dim TS As Timesheet
        Dim TSList As TimesheetList
        Dim RosterV1 As SolriNia.Core.Roster
        Dim RosterData As Roster
        Dim BaseTS As modSubmitted.EightFourTwoWeekBaseTS
        Dim WACAward As CustomisedAward
        Dim StoppingPoint As Integer
        Dim RoundedRoster As clRoster

        RoundedTS = New clSubmitted
        TS = Nothing
        TSList = Nothing

        If TimesheetUtilsv2_0.modAPITimesheetv2_0.List(SourceForm, modSession.Username, TimesheetType.ORIGINAL, TSList, False) Then

            For TSIndex = 0 To TSList.Count - 1

                Dim ResultWorkedDate As Date = TSList(TSIndex).StartDate

                ' Only the date parts are compared, so a stored start date with a time of day
                ' still matches.
                If Date.Compare(ResultWorkedDate.Date, WeekStartDate.Date) = 0 Then

                    ' The read span follows the fortnightly timesheet setting: 14 days when it is
                    ' on, otherwise 7.
                    If TimesheetUtilsv2_0.modAPITimesheetv2_0.Read(SourceForm, modSession.Username, TimesheetType.ORIGINAL, WeekStartDate, WeekStartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), Nothing, TS, ProduceCosts) Then
                        Return TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(WeekStartDate, TS, False, Nothing)
                    End If

                End If

            Next

        End If

        RoundedRoster = New clRoster
        RosterV1 = New SolriNia.Core.Roster
        RosterData = New Roster

        ' The roster is read into RosterData and then converted. The result replaces the clRoster
        ' created above.
        _comodSerialise.ReadRoster(SourceForm, WeekStartDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, RosterV1, Nothing, RosterData, Nothing, RoundedRoster, False, False, False, False, True, False)

        RoundedRoster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(WeekStartDate, RosterData)

        ' Columns come from the pay group in force on the week's start date, not the current one.
        RoundedTS.InitialiseColumns(_comodFiles.Groups.At(WeekStartDate))

        ' The day count follows the fortnightly roster setting, not the timesheet setting: days 0
        ' to 13 or 0 to 6.
        StoppingPoint = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

        For DayIndex = 0 To StoppingPoint

            RoundedTS.UpdateDay(App.RosterHelpers.CurrentStaff, New List(Of String), WeekStartDate, DayIndex, RoundedRoster, Nothing, Nothing, True, _comodFiles.LocOpts.ShowSurnameLast, True, Nothing)

        Next

        BaseTS = New modSubmitted.EightFourTwoWeekBaseTS

        ' When the base timesheet is ignored, the allocation below gets the newly created, empty
        ' base object.
        If Not IgnoreBaseTimesheet Then
            BaseTS = _comodMain.GetEightWeekOrFourWeekOr2WeekBaseTS(SourceForm, True, "", Not _comodFiles.GarviDex.FortnightlyRoster, WeekStartDate, Nothing, ProduceCosts, False)
        End If

        WACAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(RoundedTS, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' Allocation runs only after the days are filled, the base timesheet is chosen and the
        ' award is picked, since it uses all three.
        RoundedTS.AllocateAllPaidShiftsToPayMinutes(SourceForm, modSession.Username, App.RosterHelpers.CurrentStaff, WeekStartDate, True, App.RosterHelpers.GetSubmittedForPrinting(SourceForm, WeekStartDate, ProduceCosts), RoundedRoster, BaseTS, False, Not _comodFiles.GarviDex.FortnightlyTimesheet, WACAward, False)

        Return RoundedTS

    End Function

    ''' <summary>
    ''' Returns a stored original timesheet for Username starting on WeekStartDate when one can be
    ''' read. Otherwise it fills a timesheet from the roster and allocates paid shifts through an
    ''' award interpreter.
    ''' </summary>
    Private Function LoadTimesheetForWeek(ByVal SourceForm As Form,
                                          ByVal Username As String,
                                          ByVal WeekStartDate As Date,
                                          ByVal IsWeekly As Boolean,
                                          ByVal ProduceCosts As Boolean) As Timesheet

        Dim TS As Timesheet
        Dim TSList As TimesheetList
        Dim RosterData As Roster
        Dim Group As PayGroup
        Dim BaseTS As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS
        Dim WACAward As CustomisedAward

        TS = Nothing

        ' When Username equals this string-table message, the session user's name is used in its
        ' place.
        If Username = StringTable.StringTable.GetMessageText(25274) Then
            Username = modSession.Username
        End If

        TSList = Nothing

        If TimesheetUtilsv2_0.modAPITimesheetv2_0.List(SourceForm, Username, TimesheetType.ORIGINAL, TSList, False) Then

            For TSIndex = 0 To TSList.Count - 1

                Dim ResultWorkedDate As Date = TSList(TSIndex).StartDate

                If Date.Compare(ResultWorkedDate.Date, WeekStartDate.Date) = 0 Then

                    If TimesheetUtilsv2_0.modAPITimesheetv2_0.Read(SourceForm, Username, TimesheetType.ORIGINAL, WeekStartDate, WeekStartDate.AddDays(If(IsWeekly, 6, 13)), Nothing, TS, ProduceCosts) Then
                        Return TS
                    End If

                End If

            Next

        End If

        RosterData = New Roster

        _comodSerialise.ReadRoster(SourceForm, WeekStartDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, RosterData, Nothing, Nothing, False, False, False, False, True, False)

        ' Always fills 14 days, whether IsWeekly is True or False.
        For DayIndex = 0 To 13

            TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(TS, Username, _comodFiles.StaffAPI, New List(Of String), WeekStartDate, DayIndex, RosterData, Nothing, Nothing, False, True,
                                                                 New clClockTimes.clDay(),
                                                                 _comodFiles.GarviDex, _comodFiles.SiteSettings, _comodFiles.Groups.At(WeekStartDate), Nothing)

        Next

        Group = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(_comodFiles.Groups.At(WeekStartDate))

        ' The base timesheet is looked up up to TS.EndDate, using the pay group converted to the
        ' v2 format.
        BaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, WeekStartDate, TS.EndDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Username, IsWeekly, Group, "", "")

        Dim AwardInterpreter As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(TS)

        WACAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(TS, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' The interpreter wraps TS, so allocating paid shifts here updates the timesheet that is
        ' returned.
        AwardInterpreter.AllocateAllPaidShiftsToPayMinutes(SourceForm, Username, _comodFiles.StaffAPI, WeekStartDate, True, Nothing, RosterData, BaseTS, False, IsWeekly, WACAward, False, False, True)

        Return TS

    End Function

End Module
End Namespace
