' Loads one weekly or fortnightly timesheet into the timesheet form and prepares it for review or
' editing. When a session username is present, it reads the submitted timesheet, clock times,
' lists and roster from the API. Otherwise it reads the timesheet through the stand-alone path. It
' then checks permissions, the week-start setting and public holidays, builds the day buttons and
' opens the first unconfirmed day. Fields such as _timesheet, _roster, _isReadOnly and
' _includeAdjustments are filled here in order, and the later steps read them, so the order of the
' steps matters.
Imports ObsaTo.Core
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, frmNewLookTimesheet_API.INewLookTimesheet

    ''' <summary>
    ''' Returns False as soon as a read fails, the permission check refuses, the week-start day
    ''' disagrees with the site settings or the public-holiday dialog is cancelled. It returns True
    ''' only after the day buttons, controls and staff lookup are populated.
    ''' </summary>
    Public Function OpenTimesheet(StartDate As Date, EndDate As Date) As Boolean Implements frmNewLookTimesheet_API.INewLookTimesheet.OpenTimesheet
        Me.StartDate = StartDate
        Me.EndDate = EndDate

        ' A usable session username selects the API path; without one, only the timesheet itself
        ' is read and no clock times, lists or roster are loaded.
        If IsValidTextInput(Cloud.Session.modSession.Username) Then
            ' Clears what an earlier open left behind, so a reused form does not mix clock times
            ' or roster from another period.
            _clockTimes = Nothing
            _roster = Nothing
            _isEditable = True
            ' Fills _originalTimesheet, _timesheet and the neighbouring _firstDay/_lastDay from
            ' the submitted data; if this fails nothing else is loaded.
            If Not _comodSerialise.ReadSubmitted_APIWithPrevAndNextDay(Me, Cloud.Session.modSession.Username, Me.StartDate, Me.EndDate, _comodFiles.StaffAPI, _originalTimesheet, _timesheet, _firstDay, _lastDay, True) Then
                Return False
            End If

            ' The day offsets here and in later loops are inclusive: 13 gives 14 days for a
            ' fortnight and 6 gives 7 days for a week.
            _previousTimesheet = New ObsaTo.Core.Timesheet(Me.StartDate, Me.StartDate.AddDays(If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 13, 6)))

            ' The read range ends one day past the last timesheet day: StartDate+14 for a
            ' fortnight, StartDate+7 for a week.
            If Not ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(CType(GetParentForm(Me), Form), Cloud.Session.modSession.Username, Me.StartDate, Me.StartDate.AddDays(If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 14, 7)), Nothing, _clockTimes, False, False) Then
                Return False
            End If

            ' The first week's print copy always covers StartDate to StartDate+6, whatever the
            ' period length.
            _startClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(_clockTimes, Me.StartDate, Me.StartDate.AddDays(6))
            If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate) Then
                _endClockTimes = CType(ConvertClockTimesForPrinting(_clockTimes, Me.StartDate.AddDays(7), Me.StartDate.AddDays(13)), clClockTimes)
            Else
                ' A weekly timesheet still gets an empty second-week object, so _endClockTimes is
                ' never left unset.
                _endClockTimes = New clClockTimes()
            End If

            Dim lists As ObsaTo.Core.Lists = Nothing
            If Not ListUtilsv2_0.modAPIListv2_0.Get(Me, Cloud.Session.modSession.Username, True, False, False, True, False, lists, False) Then
                Return False
            End If

            ' A second week of a fortnight takes its roster from the fortnight's start. For
            ' StartDate 15th, the roster dated 8th is looked up.
            Dim isSecondWeek As Boolean = _comodMain.IsSecondWeekOfFortnight(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), Me.StartDate, _comodFiles.SiteSettings.StartDateOfFirstTimesheet)
            Dim rosterDate As Date = Me.StartDate
            _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate)
            If isSecondWeek AndAlso _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate) Then
                rosterDate = Me.StartDate.AddDays(-7)
            End If

            Dim rosterFound As Boolean = False
            ' A roster counts as found only when its start date matches rosterDate exactly, so a
            ' roster starting on any other day is ignored.
            For rosterIndex As Integer = 0 To GetRosterItemCount(lists.Rosters) - 1
                If CompareDates(GetRosterItemStartDate(lists.Rosters(rosterIndex)), rosterDate) = 0 Then
                    rosterFound = True
                    Exit For
                End If
            Next

            SelectedDate = ConvertToDate(Global.ClockOn.Rules.ClockOnHelpers.GetFirstUnsubmittedTimesheetDate(Me, True))
            ' The timesheet is read-only when the first unsubmitted date lies after StartDate,
            ' meaning this period precedes it.
            _isReadOnly = CompareDates(SelectedDate, Me.StartDate) > 0

            ' A rotating roster is generated only when the site uses rotation and no stored roster
            ' matched rosterDate; otherwise the stored roster is read.
            If _comodFiles.SiteSettings.RotatingRosters.Use AndAlso Not rosterFound Then
                If isSecondWeek AndAlso LoadFortnightlyTimesheet(_comodFiles.GarviDex, Me.StartDate, Me.EndDate) Then
                    ' The span is counted from the fortnight's first day, and fortnights (14 days)
                    ' are the rotation unit.
                    Dim rosterSpan As TimeSpan = GetDateDifference(Me.StartDate.AddDays(-7), _comodFiles.SiteSettings.RotatingRosters.StartDate)
                    ' Worked example: 28 days since the rotation start, with 3 rotation weeks,
                    ' gives 28 \ 14 = 2, 2 Mod 3 = 2, and 2 + 1 = 3, so rotation week 3 is read.
                    Dim rotationWeek As Integer = CInt(rosterSpan.Days \ 14 Mod _comodFiles.SiteSettings.RotatingRosters.WeekCount + 1)
                    _comodSerialise.ReadRotatingRoster(Me, Me.StartDate.AddDays(-7), rotationWeek, Global.App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, Nothing, _roster, Nothing, False, False, False, False, True)
                    _comodSerialise.WriteRoster(Me, Me.StartDate.AddDays(-7), Nothing, Nothing, False, _comodFiles.StaffAPI, New ObsaTo.Core.Roster(), _roster, Nothing, True, True, False)
                Else
                    ' Outside a fortnight's second week, the span runs from StartDate and is
                    ' divided by 14 or 7 depending on whether the timesheet is fortnightly.
                    Dim rosterSpan As TimeSpan = GetDateDifference(Me.StartDate, _comodFiles.SiteSettings.RotatingRosters.StartDate)
                    ' Here / is floating division, so the Mod and +1 work on a Double that CInt
                    ' then rounds to nearest. Weekly, 14 days and 3 weeks give 14 / 7 = 2, 2 Mod 3
                    ' = 2, and 2 + 1 = 3.
                    Dim rotationWeek As Integer = CInt(rosterSpan.Days / IIf(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 14, 7) Mod _comodFiles.SiteSettings.RotatingRosters.WeekCount + 1)
                    _comodSerialise.ReadRotatingRoster(Me, Me.StartDate, rotationWeek, Global.App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, Nothing, _roster, Nothing, False, False, False, False, True)
                    ' The generated roster is written back for StartDate, so the next open finds
                    ' it by date.
                    _comodSerialise.WriteRoster(Me, Me.StartDate, Nothing, Nothing, False, _comodFiles.StaffAPI, New ObsaTo.Core.Roster(), _roster, Nothing, True, True, False)
                End If
            Else
                ' Only the neighbouring-day holders still Nothing after the submitted-timesheet
                ' read are passed in. A day already set there is handed over as Nothing instead.
                If _firstDay Is Nothing AndAlso _lastDay Is Nothing Then
                    _comodSerialise.ReadRoster_APIWithPrevAndNextDay(Me, rosterDate, _comodFiles.StaffAPI, _roster, _firstDay, _lastDay, False)
                ElseIf _firstDay Is Nothing Then
                    _comodSerialise.ReadRoster_APIWithPrevAndNextDay(Me, rosterDate, _comodFiles.StaffAPI, _roster, _firstDay, Nothing, False)
                ElseIf _lastDay Is Nothing Then
                    _comodSerialise.ReadRoster_APIWithPrevAndNextDay(Me, rosterDate, _comodFiles.StaffAPI, _roster, Nothing, _lastDay, False)
                Else
                    _comodSerialise.ReadRoster_APIWithPrevAndNextDay(Me, rosterDate, _comodFiles.StaffAPI, _roster, Nothing, Nothing, False)
                End If
            End If

            ' A fortnightly timesheet paired with a roster that is not fortnightly needs the
            ' second-week adjustment only in the second week.
            If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate) AndAlso Not _comodFiles.GarviDex.FortnightlyRoster AndAlso isSecondWeek Then
                RosterUtilsv2_0.modAPIRosterv2_0.SetSecondWeek(_roster, _roster, _comodFiles.StaffAPI)
            End If
        Else
            SelectedDate = CDate(Global.ClockOn.Rules.ClockOnHelpers.GetFirstUnsubmittedTimesheetDate(Me, True))
            If CompareDates(SelectedDate, Me.StartDate) > 0 Then
                ' A period before the first unsubmitted date is read as stand-alone and locked;
                ' otherwise the submitted-or-current timesheet is read as editable.
                _comodSerialise.StandAloneReadTimesheet(Me, Cloud.Session.modSession.Username, Me.StartDate, _originalTimesheet, _timesheet, Nothing, False, True, True)
                _isReadOnly = True
            Else
                _comodSerialise.ReadSubmittedOrTimesheet(Me, Cloud.Session.modSession.Username, Me.StartDate, _timesheet, Nothing, True, True, False, False)
                _isReadOnly = False
            End If
        End If

        ' The search stops at the first confirmed day; one is enough for the permission check
        ' below.
        Dim dayConfirmed As Boolean = False
        For dayIndex As Integer = 0 To If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 13, 6)
            If TimesheetUtilsv2_0.modAPITimesheetv2_0.DayIsConfirmed(_timesheet, dayIndex) Then
                dayConfirmed = True
                Exit For
            End If
        Next

        ' Opening is refused only when the user can neither complete end of day nor submit
        ' timesheets, is denied reviewing confirmed days, and no day is confirmed yet.
        If Not IsActionAllowed(_comodFiles.Access, enumUserPerm.COMPLETE_END_OF_DAY) AndAlso Not IsActionAllowed(_comodFiles.Access, enumUserPerm.SUBMIT_TIMESHEETS) AndAlso _comodFiles.Access.Allowed(enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) AndAlso Not dayConfirmed Then
            ShowMessageWithIcon(Me, LookupByIndex(981624), LookupByIndex(982066), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Return False
        End If

        Dim dayNames As New List(Of String)
        ' One button per day. A button's index equals the day offset from StartDate, which the
        ' selection code below relies on.
        For dayIndex As Integer = 0 To If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 13, 6)
            dayNames.Add(Format(StartDate.AddDays(dayIndex), CStr(LookupByIndex(246650))))
        Next
        CType(GetScrDays(Me), Global.ClientControls.ButtonListPanel).SetItems(dayNames)

        ' The mark-already-sent button is shown only when the timesheet is editable, while the
        ' submit button is always shown with text that depends on read-only state.
        SetControlVisible(GetMarkAlreadySentButton(Me), Not _isReadOnly)
        SetControlVisible(GetSubmitButton(Me), True)
        If _isReadOnly Then
            SetButtonText(GetSubmitButton(Me), Global.StringTable.StringTable.GetMessageText(982116))
        Else
            SetButtonText(GetSubmitButton(Me), Global.StringTable.StringTable.GetMessageText(980022))
        End If
        CType(GetNbtLockDay(Me), Control).Visible = False
        SetControlVisible(nlbFinalise, Not _isReadOnly)
        ' Finalising stays enabled for system engineers and admins, and for anyone not denied
        ' reviewing confirmed days.
        SetEnabled(nlbFinalise, CheckSystemEngineer(_comodFiles.Access) OrElse _comodFiles.Access.IsAdmin() OrElse Not IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY))
        SetEnabled(GetNlbFinaliseAll(Me), CheckSystemEngineer(_comodFiles.Access) OrElse CheckIsAdmin(_comodFiles.Access) OrElse Not _comodFiles.Access.Allowed(enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY))
        SetControlVisible(nbtReset, Not _isReadOnly)
        SetEnabled(GetNbtReset(Me), _comodFiles.Access.IsSystemEngineer OrElse CheckIsAdmin(_comodFiles.Access) OrElse Not _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_END_OF_DAY))
        SetGridReadOnly(ngrSubmit, _isReadOnly)
        ' Undo/redo history is reset on every open, so edits made to an earlier timesheet are not
        ' carried into this one.
        ResetUndoRedo(_comodMain.rstUndoRedo)

        If Not _isReadOnly Then
            ' StartingWeekDayIndex is shifted by one and wrapped to match DayOfWeek numbering,
            ' where Sunday is 0. Index 6 becomes 7, wraps to 0 and so means Sunday; index 0
            ' becomes 1, Monday.
            Dim weekStartDay As Integer = _comodFiles.GarviDex.StartingWeekDayIndex + 1
            If weekStartDay = 7 Then
                weekStartDay = 0
            End If
            If weekStartDay <> CInt(_comodFiles.SiteSettings.StartDateOfFirstTimesheet.DayOfWeek) Then
                ShowMessageWithIcon(Me, LookupByIndex(982138), LookupByIndex(620730), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return False
            End If

            ' Public holidays are handled only for an editable timesheet whose current pay group
            ' does not exclude them.
            If Not CType(GetGroupAtDate(_comodFiles.Groups, GetCurrentDateTime()), clGroups.clPayGroup).NoPubHols() Then
                ' The stored holiday list is used only when it is non-empty, its first entry is on
                ' or after StartDate and that entry's year is not earlier than the current year.
                ' Otherwise any existing holiday parts are kept, or the user enters them manually.
                If GetPublicHolidayCount(_comodFiles.PubHols) > 0 AndAlso CompareDates(ParseStringToDate(_comodFiles.PubHols(0).DateValue.ToShortDateString()), ParseStringToDate(Me.StartDate.ToShortDateString())) >= 0 AndAlso _comodFiles.PubHols(0).DateValue.Year >= GetCurrentDateTime().Date.Year Then
                    For dayOffset As Integer = 0 To If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 13, 6)
                        Dim holidayDate As Date = Me.StartDate.AddDays(dayOffset)
                        ' Each day's holiday parts are replaced, including for days with no
                        ' holiday.
                        CType(GetDayAtDate(_timesheet.Days, holidayDate), ObsaTo.Core.Timesheet.Day).PHParts = _comodMain.GetPHPartsForDay(holidayDate, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                    Next
                Else
                    Dim hasPHParts As Boolean = False
                    For dayOffset As Integer = 0 To GetDayListCount(_timesheet.Days) - 1
                        If GetPayHourPartCount(_timesheet.Days(Me.StartDate.AddDays(dayOffset)).PHParts) > 0 Then
                            hasPHParts = True
                            Exit For
                        End If
                    Next

                    ' The manual dialog appears only when no day already has holiday parts, so
                    ' reopening a timesheet does not ask again.
                    If Not hasPHParts Then
                        Using waiting As New Global.AppSettings.ControlHelpers.WaitingOverlay(Me)
                            ' The overlay image is cleared while the dialog is open and shown
                            ' again afterwards; returning on cancel disposes both the dialog and
                            ' the overlay.
                            waiting.ClearImage()
                            Using pubHolsForm As New frmNewLookPubHolsManual(Me.StartDate, _timesheet)
                                ShowDialogWithOwner(pubHolsForm, Me)
                                If pubHolsForm.retCancelled Then
                                    Return False
                                End If
                                waiting.ShowWaitingImage()
                                Dim pubHols As Boolean() = pubHolsForm.retPubHols
                                ' Ticking any single day is enough to include adjustments.
                                For holIndex As Integer = 0 To pubHols.Count() - 1
                                    If pubHols(holIndex) Then
                                        _includeAdjustments = True
                                        Exit For
                                    End If
                                Next
                                BuildPublicHolidayParts(Me.StartDate, pubHols)
                            End Using
                        End Using
                    End If
                End If
            End If
        End If

        ' When every day is confirmed, the Finalise All button is hidden and the last day (offset
        ' 13 or 6) is opened and selected.
        If TimesheetUtilsv2_0.modAPITimesheetv2_0.AllDaysConfirmed(_timesheet, If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 13, 6)) Then
            SetControlVisible(nlbFinaliseAll, False)
            OpenTimesheetForm(If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 13, 6), _includeAdjustments, False, False)
            SetSelectedIndex(GetScrDays(Me), If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 13, 6))
        Else
            ' Otherwise Finalise All is shown only for an editable timesheet on a site that
            ' enables it, and the first unconfirmed day is opened.
            SetControlVisible(GetNlbFinaliseAll(Me), Not _isReadOnly AndAlso _comodFiles.GarviDex.Custom.EnableFinalisingAllTimesheets)
            For dayIndex As Integer = 0 To If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 13, 6)
                If Not IsDayConfirmed(_timesheet, dayIndex) Then
                    OpenTimesheetForm(dayIndex, _includeAdjustments, False, False)
                    CType(GetScrDays(Me), Global.ClientControls.ButtonListPanel).SelectedIndex = dayIndex
                    Exit For
                End If
            Next
        End If

        UpdateDateLabel()

        ' Staff are indexed by staff code; when a code repeats, the first item is kept and later
        ' ones are skipped.
        For staffIndex As Integer = 0 To GetStaffListCount(_comodFiles.StaffAPI.Items) - 1
            Dim staffItem As ObsaTo.Core.StaffListItem = _comodFiles.StaffAPI.Items(staffIndex)
            Dim staffCode As String = CStr(GetStaffCode(staffItem))
            If Not StaffItems.ContainsKey(staffCode) Then
                StaffItems.Add(staffCode, staffItem)
            End If
        Next

        Return True
    End Function

End Class
End Namespace
