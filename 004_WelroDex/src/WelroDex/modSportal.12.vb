' Sends staff availability entries to Sportal by copying a command template built from message
' texts and filling its tokens once for each day of each entry. Each filled command is queued on
' the shared EndPointBatchList. ProcessBatchCommands runs after each entry's days have been
' queued, and RunBatchCommands runs once after all entries. The routine reads shared settings from
' _comodFiles (the fortnightly roster flag, the site's first timesheet date and the starting
' weekday index) and the module flag OverrideDisableChangesToDataOnServer. When a debugger is
' attached, the first entry is also sent through UpdateUnavailability before any batch work
' starts.
Imports SolriNia
Imports Renci.SshNet

Namespace WelroDex
Partial Public Module modSportal
#Region "AVAILABILITY"


    Public Sub Send_AvailabilityToSportal(ByVal SiteCode As String, ByVal UpdateFromList As clAvailability, ByVal UpdateFlag As String, ByVal DisableChangesToDataOnServer As Boolean, ByVal mStaff As clStaff, Optional IsBulk As Boolean = False)
        Dim BatchCommand As String
        Dim UTIL As Utils
        Dim recordCount As Integer
        Dim listOfEndPoints As List(Of String)
        Dim SubmitAvailabilityItem As ObsaTo.Core.AvailabilityItem
        Dim action As WelroDex.SportalRestAPI.rest_modSportal_Availability.eAvailUpdateAction
        Dim daysOfWeekSet As Integer
        Dim weekDayNo As Integer
        Dim weekNumber As String
        Dim weekToggled As Boolean
        Dim firstTimesheetDate As DateTime
        Dim fortnightWeek As Integer
        Dim cycleStart As DateTime
        Dim cycleWeek As Integer
        Dim dayIdx As Integer
        Dim EndPointCommand As String
        Dim availType As modEnums.enmAvailTypes
        Dim span As clPeriod
        Dim cycleFlag As String
        Dim startTimeText As String
        Dim endTimeText As String
        Dim weekDay As Integer
        Dim staffIndex As Integer

#Region "STEP 1: SET UP ENVIRONMENT"
        ' The server update is skipped only when the caller disables it and the module-level
        ' override is off; with the override on, the update still goes ahead.
        If (DisableChangesToDataOnServer = True) And (OverrideDisableChangesToDataOnServer = False) Then Return

        ' This path runs only under an attached debugger and uses only the first entry. The action
        ' is Approved or Declined depending on which of two message texts UpdateFlag equals.
        If Debugger.IsAttached Then
            Dim availabilityList As New ObsaTo.Core.AvailabilityList()
            SubmitAvailabilityItem = CType(ConvertAvailabilityEntry(UpdateFromList(0)), ObsaTo.Core.AvailabilityItem)

            If UpdateFlag = StringResources2.StringTable.GetMessageText(23478) Then
                action = WelroDex.SportalRestAPI.rest_modSportal_Availability.eAvailUpdateAction.Approved
            ElseIf UpdateFlag = StringResources2.StringTable.GetMessageText(23586) Then
                action = WelroDex.SportalRestAPI.rest_modSportal_Availability.eAvailUpdateAction.Declined
            End If

            UpdateUnavailability(action, SiteCode, UpdateFromList(0).StaffCode, _comodFiles.GarviDex.StartingWeekDayIndex, GetUserName3(_comodFiles.Access), SubmitAvailabilityItem)

            If DebugMode = True Then
                Debugger.Break()
            End If
        End If

        Dim wlsrvc As New clsSportalAPI(CStr(GetSportalServer()), True, 600000)
#End Region

#Region "STEP 2: SET THE UPDATE COMMAND FILE"
        '**************************************************************************
        'STEP 2
        '   Set the update file
        '**************************************************************************
        BatchCommand = ""
        ' Bulk and single updates start from different base texts; the appends that follow are the
        ' same for both.
        If Not IsBulk Then
            BatchCommand = StringResources2.StringTable.GetMessageText(79010)
        Else
            BatchCommand = StringResources2.StringTable.GetMessageText(78974)
        End If

        UTIL = New Utils

        ' Each per-day command starts as a copy of this text, so the order of these appends sets
        ' the layout of every queued command.
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79038)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79064)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79108)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79172)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79236)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79280)
        BatchCommand &= StringResources2.StringTable.GetMessageText(79316)
        BatchCommand &= StringResources2.StringTable.GetMessageText(79372)
        BatchCommand &= StringResources2.StringTable.GetMessageText(79412)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79452)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79504)
        BatchCommand &= StringResources2.StringTable.GetMessageText(79580)
        BatchCommand &= StringResources2.StringTable.GetMessageText(79624)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79660)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79696)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79748)
        BatchCommand &= StringResources2.StringTable.GetMessageText(79804)
        BatchCommand = BatchCommand & StringResources2.StringTable.GetMessageText(79856)
        BatchCommand &= StringResources2.StringTable.GetMessageText(79912)
        BatchCommand &= StringResources2.StringTable.GetMessageText(80004)

        daysOfWeekSet = CountAvailabilityEntries(_comodFiles.Avail) * 7
        recordCount = 0

        listOfEndPoints = New List(Of String)
        For weekDayNo = 1 To 7
            listOfEndPoints.Add(WeekdayName(weekDayNo, False, FirstDayOfWeek.System))
        Next
#End Region

#Region "SEND AVAILABILITY UPDATE COMMAND TO SPORTAL"
        For Each entry As clAvailability.Entry In UpdateFromList
            recordCount += 1
            GenericXmlSerializer.SerializeObject(Of clAvailability.Entry)(entry)

            ' An entry is skipped only when both its start and its end fall in a year before the
            ' current one; an entry that starts in an earlier year and ends in the current year is
            ' still sent.
            If entry.StartDate.Year < Now.Year AndAlso entry.EndDate.Year < Now.Year Then Continue For

            If Not IsBulk Then
                ' For non-bulk updates, each field passed to IsSiteCodeValid is wrapped by
                ' UTIL.Squote, and both dates use the format text 17108, the same format the
                ' command tokens use.
                IsSiteCodeValid(StringResources2.StringTable.GetMessageText(80096) & StringResources2.StringTable.GetMessageText(80148) & UTIL.Squote(UpdateFlag) _
                    & StringResources2.StringTable.GetMessageText(63856) & UTIL.Squote(SiteCode) _
                    & StringResources2.StringTable.GetMessageText(80180) & UTIL.Squote(entry.StaffCode) _
                    & StringResources2.StringTable.GetMessageText(80226) & UTIL.Squote(Format(entry.StartDate, StringResources2.StringTable.GetMessageText(17108))) _
                    & StringResources2.StringTable.GetMessageText(80262) & UTIL.Squote(Format(entry.EndDate, StringResources2.StringTable.GetMessageText(17108))))
            End If

            weekNumber = StringResources2.StringTable.GetMessageText(50742)
            ' With a fortnightly roster, the week number is the parity of whole weeks since the
            ' site's first timesheet date, so entries that start an even number of weeks apart get
            ' the same number.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                firstTimesheetDate = _comodFiles.SiteSettings.StartDateOfFirstTimesheet
                ' This is Floor(days / 7) And 1, plus 1 below. For example, 10 days gives week 2
                ' and 15 days gives week 1. A start before the first timesheet also gives 1 or 2.
                fortnightWeek = CInt(Math.Floor(DateDiff(DateInterval.Day, firstTimesheetDate, entry.StartDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) / 7)) And 1
                fortnightWeek += 1
                weekNumber = fortnightWeek.ToString()
            Else
                cycleStart = entry.StartDate
                cycleWeek = CInt(DateDiff(DateInterval.Day, cycleStart, entry.StartDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) \ 7 Mod 2
                cycleWeek += 1
                weekNumber = cycleWeek.ToString()
            End If

            ' The toggle flag is reset for each entry, so each entry can flip its week number at
            ' most once.
            weekToggled = False
            For dayIdx = 0 To entry.rawDays.Count() - 1
                ' Each day starts from an unmodified copy of the template, so no token values
                ' carry over from the previous day.
                EndPointCommand = BatchCommand
                availType = entry.rawDays(dayIdx).AvailabilityType
                span = entry.rawDays(dayIdx).Span
                staffIndex = 0
                weekDay = 0

                cycleFlag = StringResources2.StringTable.GetMessageText(12132)
                If entry.FortnightlyCycle Then
                    cycleFlag = StringResources2.StringTable.GetMessageText(12138)
                End If

                weekDay = (dayIdx + entry.StartingWeekDayIndex) Mod 7 + 1

                ' Days with an index of 7 or more belong to a second week. At the first such day,
                ' weekNumber swaps between two message texts; any value that matches neither
                ' becomes text 80294.
                If dayIdx > 6 And Not weekToggled Then
                    If weekNumber = StringResources2.StringTable.GetMessageText(80294) Then
                        weekNumber = StringResources2.StringTable.GetMessageText(50742)
                    Else
                        weekNumber = StringResources2.StringTable.GetMessageText(80294)
                    End If
                    weekToggled = True
                End If

                ' Check whether the Staff has been terminated
                ' Dont bother to send Availability if so!
                staffIndex = FindStaffIndex(mStaff, entry.StaffCode, True)
                ' And binds tighter than Or, so a command is queued when UpdateFlag equals text
                ' 23586, or when the staff member is found and is either not terminated or passes
                ' IsStaffTerminated outside a bulk run. AndAlso keeps mStaff from being indexed
                ' when FindStaffIndex returns a negative value.
                If UpdateFlag = StringResources2.StringTable.GetMessageText(23586) Or (staffIndex >= 0 AndAlso (Not mStaff(staffIndex).IsTerminated Or IsStaffTerminated(mStaff(staffIndex)) And Not IsBulk)) Then
                    ' Both String.Replace and VB Replace change every occurrence of a token, so a
                    ' token that appears more than once in the template is filled everywhere.
                    EndPointCommand = EndPointCommand.Replace(StringResources2.StringTable.GetMessageText(80300), SiteCode)
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80324), entry.StaffCode)
                    EndPointCommand = EndPointCommand.Replace(StringResources2.StringTable.GetMessageText(80358), "")
                    EndPointCommand = EndPointCommand.Replace(StringResources2.StringTable.GetMessageText(80392), Format(entry.StartDate, StringResources2.StringTable.GetMessageText(17108)))
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80416), Format(entry.EndDate, StringResources2.StringTable.GetMessageText(17108)))
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80436), cycleFlag)
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80466), weekNumber)
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80488), WeekdayName(weekDay, False, FirstDayOfWeek.Monday))
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80510), CStr(weekDay))
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80538), CStr(availType))
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80578), "")

                    ' Start and end time tokens are blanked when there is no span, and also for
                    ' ANY_TIME and NOT_AT_ALL even if a span is present.
                    If span Is Nothing Or availType = modEnums.enmAvailTypes.ANY_TIME Or availType = modEnums.enmAvailTypes.NOT_AT_ALL Then
                        EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80616), "")
                        EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80640), "")
                    Else
                        ' Hour and minute are each padded with format text 80660 and joined by
                        ' text 24932; minutes are taken from the span's time of day, not from its
                        ' date.
                        startTimeText = Hour(span.StartTime).ToString(StringResources2.StringTable.GetMessageText(80660)) & StringResources2.StringTable.GetMessageText(24932) & Minute(span.StartTime).ToString(StringResources2.StringTable.GetMessageText(80660))
                        endTimeText = Hour(span.EndTime).ToString(StringResources2.StringTable.GetMessageText(80660)) & StringResources2.StringTable.GetMessageText(24932) & span.EndTime.Minute.ToString(StringResources2.StringTable.GetMessageText(80660))
                        EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80616), startTimeText)
                        EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80640), endTimeText)
                    End If

                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80668), UpdateFlag)
                    ' The user code and the current time are read afresh for each token. The time
                    ' strings follow the current culture and may differ slightly between tokens.
                    EndPointCommand = EndPointCommand.Replace(StringResources2.StringTable.GetMessageText(80688), CurrentUserCode())
                    EndPointCommand = EndPointCommand.Replace(StringResources2.StringTable.GetMessageText(80716), Now.ToString())
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80746), CurrentUserCode())
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80774), Now.ToString())
                    EndPointCommand = Replace(EndPointCommand, StringResources2.StringTable.GetMessageText(80804), Now.ToString())
                    EndPointCommand = EndPointCommand.Replace(StringResources2.StringTable.GetMessageText(80852), Now.ToString())

                    ' Only commands that passed the staff check reach the shared batch list;
                    ' skipped days add nothing.
                    EndPointBatchList.Add(EndPointCommand)
                End If

                ' ProcessPendingEvents is called for every day, whether or not a command was
                ' queued.
                ProcessPendingEvents()
            Next

            ' Batch processing happens once per entry, after all of that entry's day commands have
            ' been queued.
            ProcessBatchCommands()
        Next

        ' The final run happens only after every entry has been expanded and processed.
        RunBatchCommands()
        ObsaTo.Core.JSONSerialise(UpdateFromList, New String() {})
#End Region

    End Sub

#End Region


End Module
End Namespace
