' Wraps requests to the roster service and decides role-day eligibility for shifts. Each public
' call fills a RosterRequest with the core reference, site name and any dates, then passes it to
' DoProcess with a fetch or delete callback. It turns the result into a Boolean plus out
' parameters, and a Nothing result returns False without setting outError. Read also cleans the
' loaded roster and can consolidate and validate it. IsRoleDayApplicable checks holiday and
' unavailable-day rules for one role and split, and SetSecondWeek copies a week from another
' roster into days 7 to 13 before revalidating roles.
Imports WL = ObsaTo
Namespace WelroDex.RosterUtilsv2_0
Partial Public Module modAPIRosterv2_0

#Region "Master API"

    ''' <summary>
    ''' ApplicPHOnly is tested before ApplicNotPH, so when both are set only the holiday-only rule
    ''' applies. The NADays test runs for the calendar day of the split's start and of its end, so
    ''' an overnight split fails if either day is marked.
    ''' </summary>
    Private Function IsRoleDayApplicable(ByVal WeekStart As Date, ByVal DayIndex As Integer, ByVal PayGroup As clGroups.clPayGroup, ByVal RoleIndex As Integer, ByVal ShiftSplit As ObsaTo.Core.Roster.Split) As Boolean
        Dim DayParts As List(Of clPeriod)
        Dim ShiftPeriod As clPeriod
        Dim StartDay As Integer
        Dim EndDay As Integer
        Dim DayDiff As TimeSpan
        Dim InPubHol As Boolean
        ' The checks below treat these day parts, built from the public and local holiday lists,
        ' as holiday time on the roster day.
        DayParts = _comodMain.GetDaysParts(WeekStart.AddDays(DayIndex), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
        ' The shift period is anchored to the roster day WeekStart plus DayIndex and uses the
        ' split's own start and end times.
        ShiftPeriod = New clPeriod(WeekStart.AddDays(DayIndex), ShiftSplit.StartTime, ShiftSplit.EndTime)
        If PayGroup.Roles(RoleIndex).ApplicPHOnly Then
            InPubHol = False
            'Join the parts of the day that run on from each other
            For iPart As Integer = DayParts.Count - 1 To 1 Step -1
                ' The loop walks backwards so RemoveAt never shifts an index still to be visited.
                ' Parts 00:00 to 12:00 and 12:00 to 24:00 become one 00:00 to 24:00 part, so a
                ' shift crossing noon can still be contained whole.
                If TimesEqual(DayParts(iPart - 1).EndTime, DayParts(iPart).StartTime) Then
                    ' A new clTime is built from the later part's end time rather than assigning
                    ' that part's instance, which is removed on the next line.
                    DayParts(iPart - 1).EndTime = New clTime(DayParts(iPart).EndTime)
                    DayParts.RemoveAt(iPart)
                End If
            Next iPart
            For iPart As Integer = 0 To DayParts.Count - 1
                ' The shift must fit inside a single merged part; a shift that only partly
                ' overlaps holiday time leaves InPubHol False and the role is rejected.
                If DayParts(iPart).Contains(ShiftPeriod, True) Then
                    InPubHol = True
                    Exit For
                End If
            Next iPart
            If Not InPubHol Then
                Return False
            End If
        ElseIf PayGroup.Roles(RoleIndex).ApplicNotPH Then
            For iPart As Integer = 0 To DayParts.Count - 1
                ' Any positive overlap with a holiday part, however short, makes a not-on-holidays
                ' role inapplicable.
                If GetOverlap(DayParts(iPart), ShiftPeriod) > 0 Then
                    Return False
                End If
            Next iPart
        End If
        ' Only the date parts are subtracted, so times are ignored. With WeekStart on a Monday and
        ' a split running Tuesday 22:00 to Wednesday 06:00, StartDay is 1 and EndDay is 2.
        DayDiff = ShiftSplit.StartTime.Date - WeekStart.Date
        StartDay = CInt(DayDiff.TotalDays)
        DayDiff = ShiftSplit.EndTime.Date - WeekStart.Date
        EndDay = CInt(DayDiff.TotalDays)
        ' Day offsets count from the configured starting weekday, so they are converted to a
        ' Monday-based index before NADays is indexed.
        If PayGroup.Roles(RoleIndex).NADays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, StartDay)) Then
            Return False
        End If
        If PayGroup.Roles(RoleIndex).NADays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, EndDay)) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' For iDay 7, source day is FromRoster.StartDate and target is Roster.StartDate plus 7; iDay
    ''' 13 maps source plus 6 to target plus 13. ValidateRoles then runs from Roster.StartDate over
    ''' the updated roster.
    ''' </summary>
    Public Sub SetSecondWeek(ByRef Roster As ObsaTo.Core.Roster, ByVal FromRoster As ObsaTo.Core.Roster, ByVal Staff As ObsaTo.Core.StaffList)
        Dim NewWSDate As Date
        For iDay As Integer = 7 To 7 + 6
            NewWSDate = FromRoster.StartDate.AddDays(iDay - 7)
            Roster.Days(Roster.StartDate.AddDays(iDay)) = CopyDayTo(FromRoster.Days(NewWSDate), NewWSDate, Roster.StartDate.AddDays(iDay))
        Next iDay
        ValidateRoles(Roster, Staff, Roster.StartDate, False)
    End Sub

    ''' <summary>
    ''' Success needs a non-null result with IsEnabled set. A Nothing result returns False and
    ''' leaves outError untouched, so callers cannot tell it apart from a failure with no message.
    ''' </summary>
    Public Function GetAudit(ByVal WL As WL.Core,
                             ByVal SiteName As String,
                             ByVal StartDate As Date,
                             ByRef outAuditList As WL.Core.AuditList, ByRef outError As String) As Boolean
        Dim Params As New RosterRequest
        Params.CoreRef = WL
        Params.Title = SiteName
        Params.StartDate = StartDate
        'Run the process to send off to the Roster API
        Dim result As ProcessResult = DoProcess(Nothing, AddressOf FetchRosterAudit, Params, "", "", False, True, False)
        If result IsNot Nothing AndAlso result.IsEnabled Then
            outAuditList = result.Audits
            Return True
        Else
            If result Is Nothing Then
                Return False
            Else
                outError = result.Text
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Follows GetAudit's pattern with FetchRosters and no date. A Nothing result is treated as
    ''' cancellation and leaves both out parameters unset.
    ''' </summary>
    Public Function List(ByVal WL As WL.Core,
                         ByVal SiteName As String,
                         ByRef outRosterList As WL.Core.RosterList, ByRef outError As String) As Boolean
        Dim Params As New RosterRequest
        Params.CoreRef = WL
        Params.Title = SiteName
        Dim Result As ProcessResult = DoProcess(Nothing, AddressOf FetchRosters, Params, "", "", False, True, False)
        If Result IsNot Nothing Then
            If Result.IsEnabled Then
                outRosterList = Result.Rosters
                Return True
            Else
                outError = Result.Text
                Return False
            End If
        Else
            'cancelled
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same flow as List, but uses the FetchPublishedRosters callback.
    ''' </summary>
    Public Function ListPublished(ByVal WL As WL.Core, ByVal SiteName As String,
                         ByRef outRosterList As WL.Core.RosterList, ByRef outError As String) As Boolean
        Dim Params As New RosterRequest
        Params.CoreRef = WL
        Params.Title = SiteName
        Dim Result As ProcessResult = DoProcess(Nothing, AddressOf FetchPublishedRosters, Params, "", "", False, True, False)
        If Result IsNot Nothing Then
            If Result.IsEnabled Then
                outRosterList = Result.Rosters
                Return True
            Else
                If Result IsNot Nothing Then
                    outError = Result.Text
                End If
                Return False
            End If
        Else
            'cancelled
            Return False
        End If
    End Function

    ''' <summary>
    ''' IsActive marks a successful delete. On failure the result's Name is returned as the error
    ''' text.
    ''' </summary>
    Public Function Delete(ByVal WL As WL.Core,
                           ByVal SiteName As String, ByVal StartDate As Date,
                           ByRef outError As String) As Boolean
        Dim Params As New RosterRequest
        Dim Result As DeleteResult
        Params.Title = SiteName
        Params.StartDate = StartDate
        Params.CoreRef = WL
        Result = DoProcess(Nothing, AddressOf DeleteRoster, Params, "", "", False, True, False)
        If Result Is Nothing Then Return False
        If Result.IsActive Then
            Return (True)
        Else
            outError = Result.Name
            Return False
        End If
    End Function


    ''' <summary>
    ''' Same as Delete, but uses the DeletePublishedRoster2 callback.
    ''' </summary>
    Public Function DeletePublishedRoster(ByVal WL As WL.Core,
                           ByVal SiteName As String, ByVal StartDate As Date,
                           ByRef outError As String) As Boolean
        Dim Params As New RosterRequest
        Dim result As DeleteResult
        Params.Title = SiteName
        Params.StartDate = StartDate
        Params.CoreRef = WL
        result = DoProcess(Nothing, AddressOf DeletePublishedRoster2, Params, "", "", False, True, False)
        If result Is Nothing Then Return False
        If result.IsActive Then
            Return (True)
        Else
            outError = result.Name
            Return False
        End If
    End Function

    ''' <summary>
    ''' IsDirty marks a successful load and yields both the original roster and the roster to
    ''' change. StartDate and EndDate bound the request, while validation is driven from StartDate.
    ''' </summary>
    Public Function Read(ByVal WL As WL.Core,
                            ByVal SiteName As String, ByVal StartDate As Date, ByVal EndDate As Date,
                            ByVal SiteGarviDex As WL.Core.GarviDexSettings, ByVal SiteUserSettings As WL.Core.UserSettings, ByVal SiteStaffList As WL.Core.StaffList,
                            ByVal SitePayGroups As WL.Core.PayGroups,
                            ByVal SitePubHols As WL.Core.PubHols, ByVal SiteLocHols As WL.Core.PubHols,
                            ByRef outOrigRoster As WL.Core.Roster, ByRef outRosterToChange As WL.Core.Roster, ByRef outError As String, Optional ByVal ProceedValidation As Boolean = True) As Boolean
        Dim Params As New RosterRequest
        Dim result As ReadResult
        'Load the existing roster
        Params.Title = SiteName
        Params.StartDate = StartDate
        Params.EndDate = EndDate
        Params.CoreRef = WL
        result = DoProcess(Nothing, AddressOf FetchRosterList, Params, "", "", False, True, False)
        If result IsNot Nothing Then
            If result.IsDirty Then
                outOrigRoster = result.OriginalRoster
                outRosterToChange = result.TargetRoster
                'Do all the roster validation before saving
                KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudget(outRosterToChange)
                If ProceedValidation Then
                    ConsolidateValidateRoster(outRosterToChange, SiteName, SiteGarviDex, SiteUserSettings, SiteStaffList, SitePayGroups, SitePubHols, SiteLocHols, StartDate, False)
                End If
                Return True
            Else
                outError = result.Notes
                Return False
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Uses the same request shape as Read, but returns only the target roster, with no cleanup or
    ''' validation.
    ''' </summary>
    Public Function ReadPublishedCopy(ByVal WL As WL.Core,
                           ByVal SiteName As String, ByVal StartDate As Date, ByVal EndDate As Date,
                           ByRef outRosterToChange As WL.Core.Roster, ByRef outError As String) As Boolean
        Dim Params As New RosterRequest
        Dim result As ReadResult
        'Load the existing published roster
        Params.Title = SiteName
        Params.StartDate = StartDate
        Params.EndDate = EndDate
        Params.CoreRef = WL
        result = DoProcess(Nothing, AddressOf FetchPublishedRosterList, Params, "", "", False, True, False)
        If result IsNot Nothing Then
            If result.IsDirty Then
                outRosterToChange = result.TargetRoster
                Return True
            Else
                outError = result.Notes
                Return False
            End If
        Else
            Return False
        End If
    End Function

#End Region

End Module
End Namespace
