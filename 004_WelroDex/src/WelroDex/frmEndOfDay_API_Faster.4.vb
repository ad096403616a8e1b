' Prepares the end-of-day form for one date and department filter, and holds the helpers it uses.
' SwitchDaysOrDepartments turns the date into a day index within the timesheet and checks the
' holiday parts against current holiday data. It then restores the saved display option and
' bookmark scroll position, fills the day from roster and clock data through UpdateDay, and cleans
' up the shifts before setting up navigation and the save buttons. Refreshing is blocked at the
' start, and each early Return and the normal end unblock it. Both the form and
' RemoveOverlappingShifts read and change mTimesheetAPIv2_0 in place, keyed by
' mtTimesheetStartDate plus miDayIndexBase14.
Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

#Region "Properties"

    'ROSTER

    Private _settingEndOfDayOption As Boolean

#End Region

#Region "'   Public Auto-Properties"

#Region "'      Controls"

#End Region

#End Region

#Region "'   Methods"

    ''' <summary>
    ''' Called when this form is displayed and when a new day is selected
    ''' </summary>
    ''' <param name="ForDate"></param>
    ''' <remarks></remarks>
    Public Sub SwitchDaysOrDepartments(ByVal ForDate As Date, ByVal Departments As List(Of String))

        ' Each Return below calls UnblockCallsToRefreshMe(False, False) before closing, and the
        ' normal end calls it with (True, False), so the block never outlives this method except
        ' on an exception.
        Me.BlockCallsToRefreshMe()

        ' A single empty department name means no filter and is stored as an empty list, so the
        ' later Count check falls back to department "". An empty list skips the index because of
        ' AndAlso and is stored as it is.
        If Departments.Count = 1 AndAlso Departments(0) = "" Then

            Me.msDepartmentFilter = New List(Of String)

        Else

            Me.msDepartmentFilter = Departments

        End If

        Me.RosterDate = ForDate

        Me.pnlNoDoubleClick.BringToFront()

        Me._dayOffset = GetDayIndex(Me.RosterDate)    'The day to be processed

        ' CDate throws unless GetClockFileName returns text that parses as a date; that date is
        ' the week base used for the title and the instruction label.
        _statusText = GetClockFileName(Me.RosterDate, False)
        BaseDate = CDate(_statusText)

        ' SkipValidation is True when BaseDate falls in the second week of a fortnightly
        ' timesheet; it also picks the alternate clock times further down.
        SkipValidation = IsSecondWeekOfFortnight(FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), BaseDate, _comodFiles.SiteSettings.StartDateOfFirstTimesheet)

        If _comodFiles.GarviDex.EndOfDayByDepartment = True Then
            Me.Text = "GarviDex:Roster - " & Me.BuildDepartmentText() & " " & Format(Me.RosterDate, "dd-MMM-yyyy")
        Else
            Me.Text = "GarviDex:Roster - " & Format(BaseDate.AddDays(_dayOffset), "dd-MMM-yyyy")
        End If

        ' miDayIndexBase14 counts days from mtTimesheetStartDate, from 0 to 13. For example,
        ' _dayOffset 2 in the second week gives 9, and Days(start.AddDays(9)) is the entry used
        ' everywhere below.
        If SkipValidation = True Then
            Me.miDayIndexBase14 = Me._dayOffset + 7
        Else
            Me.miDayIndexBase14 = Me._dayOffset
        End If

        ' In capture mode every day of the timesheet is checked and the result is saved. Otherwise
        ' only the selected day is checked and changed in memory.
        If AppSettings.ControlHelpers.CaptureInProgress = True Then
            If Me.IsReadOnly = False Then
                If _comodFiles.Groups.GetPayGroupAt(Now).NoPubHols = False Then
                    Dim tlDatesToCheck As New List(Of Date)
                    Dim tiEndDay As Integer
                    ' The loop runs from 0 to tiEndDay inclusive, so 14 days are checked for a
                    ' fortnightly timesheet and 7 for a weekly one.
                    If FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.mtTimesheetStartDate, Me.mtTimesheetEndDate) = True Then
                        tiEndDay = 13
                    Else
                        tiEndDay = 6
                    End If

                    For i As Integer = 0 To tiEndDay
                        Dim tDay As Date = Me.mtTimesheetStartDate.AddDays(i)
                        If _comodMain.CheckIfPubHolsMatchTimesheet(tDay, Me.mTimesheetAPIv2_0.Days(tDay).PHParts) = False Then
                            tlDatesToCheck.Add(tDay)
                        End If
                    Next

                    If tlDatesToCheck.Count > 0 Then
                        ' Yes recalculates holiday parts for each mismatched day and writes the
                        ' submitted timesheet. No keeps the stored parts. Cancel unblocks
                        ' refreshing and closes the form.
                        Select Case MessageBox.modMessageBox.Show(Me, "The public holidays worked have been added or edited since this timesheet was last updated.  " & _
                                                                  "Do you wish to update the public holiday status for this end of day processing ?", _
                                                            "End of Day", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                            Case Windows.Forms.DialogResult.Yes
                                'Update the holidays
                                For Each tDateRep As Date In tlDatesToCheck
                                    Me.mTimesheetAPIv2_0.Days(tDateRep).PHParts = _comodMain.GetPHPartsForDay(tDateRep, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                                Next
                                _comodSerialise.WriteSubmitted(Me, WelroDex.Cloud.Session.modSession.Username, Me.mtTimesheetStartDate, App.RosterHelpers.CurrentStaff, Nothing, True, Me.OriginalTimesheet, Me.mTimesheetAPIv2_0, True, False, True)
                            Case Windows.Forms.DialogResult.No

                            Case Windows.Forms.DialogResult.Cancel
                                Me.UnblockCallsToRefreshMe(False, False)
                                Me.Close()
                                Return
                        End Select
                    End If
                End If
            End If

        Else
            'OK, so if a staff members tries to process EOD for a day which does NOT have a public holiday assigned to a secured day..
            'Check whether user wants to update it
            If _comodMain.CheckIfPubHolsMatchTimesheet(Me.RosterDate, Me.mTimesheetAPIv2_0.Days(Me.mtTimesheetStartDate.AddDays(Me.miDayIndexBase14)).PHParts) = False Then
                ' The check uses RosterDate against the stored entry at start plus
                ' miDayIndexBase14. Yes replaces that entry's parts without writing the timesheet;
                ' Cancel closes the form.
                Select Case MessageBox.modMessageBox.Show(Me, "The public holidays worked have been added or edited since this timesheet was last updated.  " & _
                                                          "Do you wish to update the public holiday status for this end of day processing ?", _
                                                    "End of Day", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    Case Windows.Forms.DialogResult.Yes
                        'Update the holidays
                        Me.mTimesheetAPIv2_0.Days(Me.mtTimesheetStartDate.AddDays(Me.miDayIndexBase14)).PHParts = _comodMain.GetPHPartsForDay(Me.RosterDate, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                    Case Windows.Forms.DialogResult.No

                    Case Windows.Forms.DialogResult.Cancel
                        Me.UnblockCallsToRefreshMe(False, False)
                        Me.Close()
                        Return
                End Select
            End If
        End If

        ' The lock state is read from the same day entry that the rest of the method edits.
        Me.btnLockDay.Text = If(Me.mTimesheetAPIv2_0.Days(Me.mtTimesheetStartDate.AddDays(Me.miDayIndexBase14)).IsLocked = True, "Day is Locked", "Days can be locked")

        StartupHelpers.StartupTasks.RunStartupTask()

        'ROSTER
        Dim tDate As Date = Me.mtTimesheetStartDate.AddDays(Me.miDayIndexBase14)
        ' Each holiday part becomes a period on tDate, so the time strip can show holiday spans
        ' across the business-hours span.
        Dim tlDayParts As List(Of ObsaTo.Core.Timesheet.PHPart) = Me.mTimesheetAPIv2_0.Days(tDate).PHParts
        Dim llPeriods As New List(Of clPeriod)
        For i As Integer = 0 To tlDayParts.Count - 1
            llPeriods.Add(New clPeriod(New clTime(tDate, tlDayParts(i).StartDate), New clTime(tDate, tlDayParts(i).EndDate)))
        Next
        With _comodFiles.GarviDex.BusinessHours
            Me._timeStrip.Initialise(Me._stripIndex, Me.ColumnWidth, Me._hourIndex, .Span, .BlockLength, llPeriods)
        End With

        ' Any holiday part marks the day as a holiday. The label says public holiday when PubHols
        ' has an entry for the date, otherwise local holiday. _includePublicHolidays is only set
        ' here and never cleared in this method.
        If tlDayParts.Count > 0 Then
            If _comodFiles.PubHols.PubHolEntry(tDate) Is Nothing = False Then
                Me.lblInstruct.Text = "No rostering of shifts is needed for " & Format(BaseDate.AddDays(_dayOffset), "ddd dd/MM/yyyy") & ".  This day is a Public Holiday."
            Else
                Me.lblInstruct.Text = "No rostering of shifts is needed for " & Format(BaseDate.AddDays(_dayOffset), "ddd dd/MM/yyyy") & ".  This day is a Local Holiday."
            End If
            Me.lblInstruct.BackColor = Color.DarkRed
            Me.lblInstruct.ForeColor = Color.White
            Me._includePublicHolidays = True
        Else
            Me.lblInstruct.Text = "No rostering of shifts is needed for " & Format(BaseDate.AddDays(_dayOffset), "ddd dd/MM/yyyy") & "."
        End If

        ' Restores the last chosen filter option outside capture mode; the value decides which
        ' radio button is checked.
        If AppSettings.ControlHelpers.CaptureInProgress = False Then
            _settingEndOfDayOption = True 'To make sure they don't click it yet!
            Select Case _comodFiles.LocOpts.Time.LastSelectedEndOfDayOption
                Case enmEndOfDayOpts.HIDE_MATCH_ROSTER : Me.radOnlyShowExceptions.Checked = True
                Case enmEndOfDayOpts.HIDE_NO_PAY : Me.radHideNoPay.Checked = True
                Case enmEndOfDayOpts.SHOW_ALL : Me.radShowAllStaff.Checked = True
            End Select
            _settingEndOfDayOption = False
        End If

        ' The first department in the filter, or "" when there is none, picks the bookmark and the
        ' notes shown for this day.
        Dim tDepartment As String = ""
        If Me.msDepartmentFilter.Count > 0 Then
            tDepartment = Me.msDepartmentFilter(0)
        End If

        Dim tBookmark As ObsaTo.Core.Timesheet.Bookmark = Me.mTimesheetAPIv2_0.Days(Me.mtTimesheetStartDate.AddDays(Me.miDayIndexBase14)).DepartmentInfo(tDepartment).Bookmark

        Me.ResetScrollPosition()
        Me.RefreshStaffCount()

        ' Scrolls only when there are more lines than shift selectors. The top line becomes the
        ' bookmarked staff member's index in BuildStaffList, and the scrollbar is set with
        ' mbIgnoreScroll raised. If the code isn't found, the position from ResetScrollPosition
        ' stays.
        If tBookmark.StaffCode <> "" Then
            If Me.VisibleLineCount > Me.SHIFT_SELECTOR_COUNT Then
                Dim tlStaff As List(Of String) = Me.BuildStaffList()
                For i As Integer = 0 To tlStaff.Count - 1
                    If tlStaff(i) = tBookmark.StaffCode Then
                        Me.miTopVisibleLine = i
                        Me.mbIgnoreScroll = True
                        Me.vscMain.Maximum = Me.miTopVisibleLine
                        Me.vscMain.Value = Me.miTopVisibleLine
                        Me.mbIgnoreScroll = False
                        Exit For
                    End If
                Next
            End If
        End If
        If AppSettings.ControlHelpers.CaptureInProgress = False Then
            Me.RefreshMe(True)
        End If

        ' In department mode each group is kept only when HideHoursForStaff returns True; the loop
        ' runs backwards so RemoveAt doesn't skip entries. For groups A, B, C where only B returns
        ' True, tlGroups becomes [B] and tbAdd is True.
        Dim tlGroups As List(Of String) = Me.GetEndofDayFilteredDepts()

        Dim tbAdd As Boolean = False

        If _comodFiles.GarviDex.EndOfDayByDepartment = True AndAlso tlGroups.Count > 0 Then

            For i As Integer = tlGroups.Count - 1 To 0 Step -1
                tbAdd = Me.HideHoursForStaff(tlGroups(i))
                If tbAdd = False Then
                    tlGroups.RemoveAt(i)
                End If
            Next

            If tlGroups.Count > 0 Then tbAdd = True
        Else
            tbAdd = Me.HideHoursForDay()
        End If

        ' Fills the selected day of the timesheet from roster and clock data for the remaining
        ' groups, with tbAdd passed on from the step above.
        TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(Me.mTimesheetAPIv2_0, WelroDex.Cloud.Session.modSession.Username, _comodFiles.StaffAPI, tlGroups, Me.mtTimesheetStartDate, Me.miDayIndexBase14, Me._roster, Me._clockTimes, Me.ClockTimesAlternate, tbAdd, False, Me._clockDay, _comodFiles.GarviDex, _comodFiles.SiteSettings, _comodFiles.Groups.GetPayGroupAt(Me.mtTimesheetStartDate), Nothing)

        ' Clamping runs before the overlap pass, so splits are compared after they have been
        ' limited to business hours.
        Me.ClampShiftsToBusinessHours()

        RemoveOverlappingShifts(Me.mTimesheetAPIv2_0, Me.mtTimesheetStartDate.AddDays(Me.miDayIndexBase14))
        Me.ConfigureSalesGrid(False)

        ' This runs only with a non-zero default pay method, an unconfirmed day and a roster date
        ' that is today's calendar date. The alternate clock times are used in the second week.
        ' The warning shows at most once, because Exit For follows the first clocked-in staff
        ' member whichever button is chosen.
        If CInt(_comodFiles.SiteSettings.TCP.DefaultPays.DefaultMethod) <> 0 Then
            If Me.DayIsConfirmed = False AndAlso DateDiff(DateInterval.Day, Me.RosterDate, Now) = 0 Then
                For i As Integer = 0 To App.RosterHelpers.CurrentStaff.Count - 1
                    If App.RosterHelpers.CurrentStaff(i).IsTerminated = False AndAlso RosterRules2.StaffRosterHelpers.IsHiddenOnEod(WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(i).Code) = False Then
                        Dim tbIn As Boolean = False
                        If Me.SkipValidation Then
                            tbIn = Me.ClockTimesAlternate.Days(Me._dayOffset).IsClockedIn(_comodFiles.GarviDex, App.RosterHelpers.CurrentStaff(i).Code)
                        Else
                            tbIn = Me._clockTimes.Days(Me._dayOffset).IsClockedIn(_comodFiles.GarviDex, App.RosterHelpers.CurrentStaff(i).Code)
                        End If
                        If tbIn = True Then
                            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Some staff members are still clocked in.  " & _
                                                    "These staff will have their default hours inserted if you continue with covering days.  Do you wish to continue (We recommend cancelling if you have", _
                                                    MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.Cancel Then
                                StartupHelpers.StartupTasks.RunStartupTask()
                                Me.UnblockCallsToRefreshMe(False, False)
                                Me.Close()
                                Return
                            End If
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        ' Notes come from the day entry at tDate, the same date as miDayIndexBase14, for the
        ' filtered department.
        Me.txtNotes.Text = Me.mTimesheetAPIv2_0.Days(tDate).DepartmentInfo(tDepartment).Notes

        modSportal.LoadSiteInfo(modSportal.SiteCodeForSportal(), Nothing)

        ' A Nothing result is replaced by an empty list, so later lookups on _dailyNotes need no
        ' null check.
        Me._dailyNotes = modSportal.GetSportalDailyNotes(WelroDex.Cloud.Session.modSession.Username, "", Me.RosterDate.Date, Me.RosterDate.Date, True, BusinessHoursIncludeMidnight(_comodFiles.GarviDex))
        If Me._dailyNotes Is Nothing Then Me._dailyNotes = New SortedList(Of Date, SortedList(Of String, String))

        Me.tmrHidePanel.Enabled = True
        ' Only slots with a roster strip are initialised, and the matching ClockStrips entry is
        ' initialised with it.
        For i As Integer = 0 To Me.SHIFT_SELECTOR_COUNT - 1
            If Me._rosterStrips(i) Is Nothing = False Then
                Me.ClockStrips(i).Initialise(Me.RosterDate)
                Me._rosterStrips(i).Initialise(Me.RosterDate)
            End If
        Next

        Me.RefreshMe(False)
        ' Previous is disabled on index 0 and Next on the last index: 13 for a fortnight, 6 for a
        ' week.
        Me.btnPreviousDay.Enabled = Not Me.miDayIndexBase14 = 0

        Me.btnNextDay.Enabled = Not Me.miDayIndexBase14 = If(FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.mtTimesheetStartDate, Me.mtTimesheetEndDate) = True, 13, 6)
        ' The confirmed-day message is only informational; processing goes on and
        ' UpdateProcessedState decides what stays editable.
        If _comodFiles.Access.Allowed(enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) = True AndAlso _comodFiles.Access.IsAdmin = False Then
            If Me.DayIsConfirmed = True Then
                MessageBox.modMessageBox.Show(Me, "This day has already been confirmed so you do not need to process it again.", "End of Day", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        Me.UpdateProcessedState()
        Me.UnblockCallsToRefreshMe(True, False)

    End Sub


    ''' <summary>
    ''' Enables the save controls first, then disables them all when the day is already processed or
    ''' CanEditEndOfDay is False. AlreadyProcessed is True only when _selectedDate is strictly later
    ''' than the timesheet start: a start of 1 Mar with 2 Mar selected gives True, and 1 Mar
    ''' selected gives False.
    ''' </summary>
    Private Sub UpdateProcessedState()
        Dim tSelected As Date

        Me.btnReset.Enabled = True
        Me.btnOK.Enabled = True
        CType(GetSaveAsIncompleteButton(Me), Control).Enabled = True

        tSelected = Me._selectedDate
        Me.AlreadyProcessed = Date.Compare(tSelected, Me.mtTimesheetStartDate) > 0

        If Me.AlreadyProcessed = True OrElse Me.CanEditEndOfDay() = False Then
            Me.btnOK.Enabled = False
            Me.btnReset.Enabled = False
            CType(GetSaveAsIncompleteButton(Me), Control).Enabled = False
        End If

        If Me.AlreadyProcessed = True Then
            Me.Text = Me.Text & ""
        End If

    End Sub


    ''' <summary>
    ''' Row height is RowSpacing + 22 + SubRowOffset. With a height of 25 and TopOffset 0 in capture
    ''' mode, Y=60 gives 2 with AdjustForHeader (floor) and 3 without (60 Mod 25 &gt; 0 rounds up),
    ''' while Y=50 gives 2 either way.
    ''' </summary>
    Private Function GetRowFromPosition(ByVal PositionY As Integer, ByVal AdjustForHeader As Boolean) As Integer

        Dim miTemp As Integer
        Dim miRow As Integer

        If AppSettings.ControlHelpers.CaptureInProgress = True Then
            If AdjustForHeader = True Then
                miTemp = CInt(Math.Floor((PositionY - Me.TopOffset) / (Me.RowSpacing + 22 + Me.SubRowOffset)))
            ElseIf (PositionY - Me.TopOffset) Mod (Me.RowSpacing + 22 + Me.SubRowOffset) > 0 Then
                miTemp = CInt(Math.Floor((PositionY - Me.TopOffset) / (Me.RowSpacing + 22 + Me.SubRowOffset)) + 1)
            Else
                miTemp = CInt((PositionY - Me.TopOffset) / (Me.RowSpacing + 22 + Me.SubRowOffset))
            End If
            Return miTemp
        End If

        ' Outside capture mode the 151-pixel header is removed and CInt rounds to the nearest row
        ' with banker's rounding. With height 25 and TopOffset 0, Y=211 gives 60/25 = 2.4, so row
        ' 2.
        miRow = CInt((PositionY - 151 - Me.TopOffset) / (Me.RowSpacing + 22 + Me.SubRowOffset) - If(AdjustForHeader, 1, 0))

        If miRow < 0 Then
            miRow = 0
        End If

        ' A sales row is subtracted after the clamp to 0, so a position on the first row returns
        ' -1 when sales or forced cost-centre sales are shown.
        If _comodFiles.SiteSettings.ShowSales = True Then
            miRow -= 1
        ElseIf _comodFiles.GarviDex.UseCostCentres = True AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre = True Then
            miRow -= 1
        End If

        miTemp = miRow
        Return miTemp

    End Function

    ''' <summary>
    ''' Reloads the local options before reading, so a value saved since the form opened is
    ''' returned.
    ''' </summary>
    Private Function GetLastInsertIntoShiftMinutes() As Integer
        _comodSerialise.ReadLocOpts(Me, "", "")

        Return _comodFiles.LocOpts.LastInsertIntoShiftMinutes
    End Function

    ''' <summary>
    ''' Reads, changes one field, then writes, so other local options keep their stored values
    ''' rather than this form's copy.
    ''' </summary>
    Private Sub SaveLastInsertIntoShiftMinutes(ByVal Minutes As Integer)
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.LastInsertIntoShiftMinutes = Minutes
        _comodSerialise.WriteLocOpts(Me)
    End Sub

    ''' <summary>
    ''' Within each shift, each split is compared with every earlier split. When the overlap is
    ''' positive, the later-indexed split is removed. Going from the end keeps RemoveAt from
    ''' shifting indices that are still to be visited. Splits 9-12, 11-13 and 14-15 become 9-12 and
    ''' 14-15.
    ''' </summary>
    Public Sub RemoveOverlappingShifts(ByRef TshUse As ObsaTo.Core.Timesheet, ByVal tDate As Date)

        Dim tDay As ObsaTo.Core.Timesheet.Day = TshUse.Days(tDate)

        Dim miCount1 As Integer
        Dim miCount2 As Integer
        Dim miCount3 As Integer
        Dim mtStart As Date
        Dim mtEnd1 As Date
        Dim mtStart2 As Date
        Dim mtEnd2 As Date

        For miCount1 = 0 To tDay.Shifts.Count - 1

            For miCount2 = tDay.Shifts(miCount1).Splits.Count - 1 To 0 Step -1

                mtStart = tDay.Shifts(miCount1).Splits(miCount2).StartTime
                mtEnd1 = tDay.Shifts(miCount1).Splits(miCount2).EndTime

                For miCount3 = miCount2 - 1 To 0 Step -1

                    mtStart2 = tDay.Shifts(miCount1).Splits(miCount3).StartTime
                    mtEnd2 = tDay.Shifts(miCount1).Splits(miCount3).EndTime

                    If WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.OverlapMinutes(mtStart, mtEnd1, mtStart2, mtEnd2) > 0 Then
                        'Remove this second one........
                        tDay.Shifts(miCount1).Splits.RemoveAt(miCount2)
                        ' After a removal, the removed split is not compared any further, and the
                        ' outer loop moves to the next lower index.
                        Exit For
                    End If
                Next
            Next
        Next

    End Sub

#End Region

End Class
End Namespace
