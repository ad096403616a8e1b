' Keeps a timesheet screen's collated grid, calendar preview, brand colours and staff rows in step
' with the form's shared timesheet state. The two grid-row handlers first write unsaved grid edits
' back into _timesheet (unless the form is read-only), then rebuild the grid from its collated
' rows. BuildTimesheetView works on a working timesheet, lookupTS. When editable, it fills
' lookupTS from the roster and the clock times for the pay period that starts at thisFromDate,
' then allocates paid shifts to pay minutes. It then shows the result in a modal calendar dialog.
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits Form
    Implements iSubmitTimesheetForm
    Implements frmNewLookTimesheet_API.INewLookTimesheet

    ''' <summary>
    ''' Start date of the pay period; every roster, clock-time and day-offset range in this class is
    ''' measured from it.
    ''' </summary>
    Private thisFromDate As Date

    ''' <summary>
    ''' Grid edits are synced into _timesheet before collating, so rebuilding the grid keeps them;
    ''' _isDirty is then cleared because the timesheet already holds those edits.
    ''' </summary>
    Private Sub RefreshCollatedRows(a As Object, b As EventArgs)
        Using c As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            If Not _isReadOnly Then
                SyncTimesheetWithGrid(False, True)
                _isDirty = False
            End If
            BuildTimesheetGrid(modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(_timesheet))
        End Using
    End Sub

    ''' <summary>
    ''' Does the same steps as RefreshCollatedRows, in the same order.
    ''' </summary>
    Private Sub RebuildCollatedRows(a As Object, b As EventArgs)
        Using c As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            If Not _isReadOnly Then
                SyncTimesheetWithGrid(False, True)
                _isDirty = False
            End If
            BuildTimesheetGrid(modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(_timesheet))
        End Using
    End Sub

    Private Sub BuildTimesheetView(a As Object, b As EventArgs)
        Dim cachedStaff As clStaff
        Dim activePayGroup As clGroups.clPayGroup
        Dim oRoster As ObsaTo.Core.Roster
        Dim c As clClockTimes.clDay
        Dim _clockTimesPayWeek As clClockTimes
        Dim _bothClocks As clClockTimes
        Dim _clockTimesPayWeek_API As ObsaTo.Core.ClockTimes
        Dim _numDays As Integer
        Dim _thisTimesheet As ObsaTo.Core.Timesheet
        Dim payGroup As ObsaTo.Core.PayGroup
        Dim iT As modAPIAwardv2_0.EightFourTwoWeekBaseTS
        Dim secondaryClocks As ObsaTo.Core.ClockTimes
        Dim externalWeek1 As clClockTimes
        Dim externalWeek2 As clClockTimes
        Dim oTS As clSubmitted
        Dim lookupTS As ObsaTo.Core.Timesheet

        ' The FASTER flag picks how lookupTS is made: APIClone of the notes text, or a JSON
        ' serialise-then-deserialise of the source timesheet.
        If ObsaTo.Core.FASTER Then
            lookupTS = ObsaTo.Core.APIClone(Of ObsaTo.Core.Timesheet)(GetNotesText(_timesheetSource))
        Else
            lookupTS = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(SerialiseToJson(_timesheetSource.GetTimesheet(), New String() {}))
        End If

        If Not _isReadOnly Then
            Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
                ' A pay group stored on the timesheet (one with at least one column) takes
                ' precedence over the group in effect at thisFromDate.
                If GetColumnCount(lookupTS.PayGroups.Columns) > 0 Then
                    activePayGroup = ToOldPayGroupFormat(lookupTS.PayGroups)
                Else
                    activePayGroup = GetGroupsAt(Groups, thisFromDate)
                End If

                oRoster = Nothing
                ReadRoster(Me, thisFromDate, App.RosterHelpers.CurrentStaff, StaffAPI, Nothing, Nothing, oRoster, Nothing, Nothing, False, False, False, True, True, False)

                c = Nothing
                _clockTimesPayWeek = Nothing
                _bothClocks = Nothing
                _clockTimesPayWeek_API = Nothing
                ' The read spans 7 or 14 days from the start, ending one day past the period, e.g.
                ' a weekly sheet from the 1st reads through the 8th. If it fails the form closes,
                ' and Using still removes the overlay.
                If Not ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, Cloud.Session.modSession.Username, thisFromDate, thisFromDate.AddDays(If(GarviDex.FortnightlyTimesheet, 14, 7)), Nothing, _clockTimesPayWeek_API, False, False) Then
                    Close()
                    Exit Sub
                End If

                ' Week one is always days 0 to 6; week two (days 7 to 13) is filled only for
                ' fortnightly sheets, otherwise _bothClocks stays Nothing.
                _clockTimesPayWeek = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(_clockTimesPayWeek_API, thisFromDate, thisFromDate.AddDays(6.0))
                If GarviDex.FortnightlyTimesheet Then
                    _bothClocks = ConvertClockTimesForRange(_clockTimesPayWeek_API, thisFromDate.AddDays(7.0), thisFromDate.AddDays(13.0))
                End If

                _numDays = If(GarviDex.FortnightlyTimesheet, 14, 7)
                ' c is the single day just after the period (day 7 weekly, day 14 fortnightly),
                ' taken as Days(0) of a one-day range.
                c = CType(ConvertClockTimesForRange(_clockTimesPayWeek_API, thisFromDate.AddDays(_numDays), thisFromDate.AddDays(_numDays)), clClockTimes).Days(0)

                ' External clock times are read for the same span and merged into each week the
                ' same way as the primary ones, but the result of this read is not checked.
                If GarviDex.ReadClockTimesFromExternalLocation Then
                    secondaryClocks = Nothing
                    ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, GarviDex.ExternalClockFileUsername, thisFromDate, thisFromDate.AddDays(If(GarviDex.FortnightlyTimesheet, 14, 7)), Nothing, secondaryClocks, False, False)
                    externalWeek1 = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(secondaryClocks, thisFromDate, thisFromDate.AddDays(6.0))
                    _clockTimesPayWeek = MergeStaffClockTimes(App.RosterHelpers.CurrentStaff, _clockTimesPayWeek, externalWeek1)
                    If GarviDex.FortnightlyTimesheet Then
                        externalWeek2 = ConvertClockTimesForRange(secondaryClocks, thisFromDate.AddDays(7.0), thisFromDate.AddDays(13.0))
                        _bothClocks = MergeStaffClockTimes(App.RosterHelpers.CurrentStaff, _bothClocks, externalWeek2)
                    End If
                End If

                ' Offsets 0 to 13 are passed for every sheet, weekly ones included.
                For i As Integer = 0 To 13
                    TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(lookupTS, Cloud.Session.modSession.Username, StaffAPI, New List(Of String)(), thisFromDate, i, oRoster, _clockTimesPayWeek, _bothClocks, False, False, c, GarviDex, SiteSettings, Groups.GetPayGroupAt(thisFromDate), Nothing)
                Next

                _thisTimesheet = ShowFormCentered(Me, thisFromDate, True)
                payGroup = ToNewPayGroupFormat(activePayGroup)
                ' The last boolean is true only for weekly sheets, matching the weekly flag passed
                ' to AllocateAllPaidShiftsToPayMinutes below.
                iT = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(BridaToAPIv2_0, thisFromDate, _endDate, False, GarviDex.ThisLocationIsPayrollBureau, Cloud.Session.modSession.Username, Not GarviDex.FortnightlyTimesheet, payGroup, "", "")

                Dim interpreter As New modAPIAwardv2_0.Interpreter(lookupTS)
                Dim customisedAward As ObsaTo.Core.CustomisedAward = UseCustomisedAward(lookupTS, CustomisedAwardBatches.Items("").CustomisedAward)
                interpreter.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, StaffAPI, thisFromDate, IsPermissionAllowed(Access, enumUserPerm.SEE_FINANCIALS), _thisTimesheet, oRoster, iT, False, Not GarviDex.FortnightlyTimesheet, customisedAward, False, _isReadOnly, True)
            End Using
        End If

        ' Runs in read-only mode too, so the calendar always gets lookupTS, filled or not.
        oTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(thisFromDate, lookupTS, False, Nothing)
        ' Falls back to the current roster staff when the converted sheet has no staff entries.
        If oTS.Staff IsNot Nothing AndAlso CountStaffEntries(oTS.Staff) <> 0 Then
            cachedStaff = oTS.Staff
        Else
            cachedStaff = App.RosterHelpers.CurrentStaff
        End If

        ' The dialog is modal, and Using disposes it once it closes.
        Using calendarView As New frmNewLookViewTimesheetCal(cachedStaff, False, Cloud.Session.modSession.Username, LocOpts.ShowSurnameLast, oTS, thisFromDate, _isReadOnly)
            ShowDialogOn(calendarView, Me)
        End Using
    End Sub

    ''' <summary>
    ''' Re-applies brand colours to the form's panels and labels, updates the timesheet source's
    ''' theme if one is set, then redraws the screen days.
    ''' </summary>
    Public Sub UpdateBrandTheme() Implements frmNewLookTimesheet_API.INewLookTimesheet.UpdateBrandTheme
        lblPublished.ForeColor = GetBrandForeColour()
        CType(GetLabel6(Me), Control).ForeColor = modNewLookColours.REBRAND_FG
        SetBackColour(Me, GetBrandBackColour())
        CType(GetMainPanel(Me), Control).BackColor = GetBrandBackColour()
        CType(GetEndOfDayPanel(Me), Control).BackColor = GetBrandBackColour()
        SetBackColor(scrDays, GetBrandBackColour())
        SetBackColor(Panel5, GetBrandBackColour())
        SetBackColor(GetTopPanel(Me), GetBrandMagenta())
        SetBackColor(GetBelowTopPanel(Me), modNewLookColours.REBRAND_MAGENTA)
        SetForeColor(GetFirstNewLabel(Me), modNewLookColours.REBRAND_DARK_GREY)
        SetBackColor(GetPanel1(Me), GetBrandMagenta())
        SetBackColor(GetSummaryPanel(Me), modNewLookColours.REBRAND_MAGENTA)
        If _timesheetSource IsNot Nothing Then
            RefreshBrandTheme(_timesheetSource)
        End If
        RefreshView(GetScreenDays(Me))
    End Sub

    ''' <summary>
    ''' Adds an empty row, keyed by staff code, for each staff member not terminated before the
    ''' timesheet start. Existing keys are left untouched, so a code that appears twice in StaffAPI
    ''' yields one row.
    ''' </summary>
    Private Sub FillCollatedRowsByStaff(ByRef _CollatedRows As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow))
        Dim nMax As Integer = StaffAPI.Items.Count - 1
        For aidx As Integer = 0 To nMax
            Dim StaffListItem As ObsaTo.Core.StaffListItem = StaffAPI.Items(aidx)
            If Not StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WasTerminatedBefore(StaffListItem, _timesheet.StartDate) Then
                Dim _Code2 As String = StaffListItem.Code
                If Not _CollatedRows.ContainsKey(_Code2) Then
                    Dim value As New modAPIAwardCollatedRowv2_0.CollatedTimesheetRow(Nothing)
                    value.StaffCode = _Code2
                    _CollatedRows(_Code2) = value
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Refresh repaints the sales grid at once, and Invalidate queues one more paint after the form
    ''' is first shown.
    ''' </summary>
    Private Sub OnFormShown(a As Object, b As EventArgs)
        RefreshControl(GetSalesGrid(Me))
        InvalidateControl(GetSalesGrid(Me))
    End Sub
End Class
End Namespace
