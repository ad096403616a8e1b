' Refreshes, validates and rewrites the submitted timesheet for the period starting at
' mdWeekStart, and builds text summaries of unconfirmed days and missing department columns.
' ValidateInData runs a fixed chain: it reads staff, then the pay group, submitted timesheet,
' global settings and pay details, recalculates public holiday parts, runs the award interpreter
' on a clone, writes the timesheet back and then reports staff with no pay group. The Build
' methods read _timesheetSource. ApplyPublicHolidayParts overwrites holiday parts from per-day
' flags. Every day loop covers offsets 0 to 6, or 0 to 13 when FortnightlyTimesheet is set.
Imports App
Imports AppSettings
Imports EndOfDayView
Imports MessageDialogs
Imports ObsaTo
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.Cloud.Session.modSession


Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits Form

    ''' <summary>
    ''' First day of the period; every day index in this class is an offset from it, so index 0 is
    ''' this date and index 13 is the last day of a fortnight.
    ''' </summary>
    Dim mdWeekStart As Date




    ''' <summary>
    ''' Returns False as soon as any read fails, or after listing staff with no pay group; an early
    ''' Exit Function inside the Using block still disposes the waiting overlay.
    ''' </summary>
    Private Function ValidateInData() As Boolean
        Dim sMsg As String
        Dim i As Integer
        Dim dtDay As Date
        Dim StaffDetailTemp As Core.StaffDetailList
        Dim StaffCeiling As Integer
        Dim StaffIndex As Integer
        Dim hasPubHolOverride As Boolean
        Dim tsFinal As Core.Timesheet

        sMsg = ""

        Using c As New ControlHelpers.WaitingOverlay(Me)

            Dim staff As New Core.StaffList

            _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, Username, RosterHelpers.CurrentStaff, Nothing, staff, False, False, False, True, False, False, True, Nothing, False)
            ' The converted list replaces RosterHelpers.CurrentStaff, which ReadSubmitted,
            ' WriteSubmitted and the pay group check below all use, so this must come first.
            RosterHelpers.CurrentStaff = ConvertStaffListForPrinting(staff)

            _payGroup = GetGroupsAt(_comodFiles.Groups, mdWeekStart)

            If Not _comodSerialise.ReadSubmitted(Me, Username, mdWeekStart, RosterHelpers.CurrentStaff, _originalTimesheet, _timesheet, Nothing, True, False, True) Then
                ValidateInData = False
                Exit Function
            End If

            If Not _comodSerialise.ReadGlobalSettings(Me, False, False, True, False) Then
                ValidateInData = False
                Exit Function
            End If

            If Not _comodSerialise.ReadPayDetailsAPI2_0(Me, Username, _payDetails, _originalPayDetails, True) Then
                ValidateInData = False
                Exit Function
            End If

            ' A pay group that reports NoPubHols skips the recalculation of public holiday parts
            ' entirely.
            hasPubHolOverride = _payGroup.NoPubHols()

            ' When the submitting method is 0, only the message is shown and holiday parts are
            ' left as read; validation carries on.
            If _comodFiles.LocOpts.Time.Submitting.Method = 0 Then
                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(983902), MsgBoxStyle.OkOnly, Nothing)
            ElseIf Not hasPubHolOverride Then
                If _comodFiles.PubHols.Count > 0 Then
                    ' Only the first entry of PubHols is checked; the ToShortDateString round trip
                    ' compares dates without their time parts.
                    If CDate(_comodFiles.PubHols(0).DateValue.ToShortDateString()) >= CDate(mdWeekStart.ToShortDateString()) Then
                        If _comodFiles.PubHols(0).DateValue.Year >= Now.Date.Year Then
                            ' This covers 14 days for a fortnightly timesheet, otherwise 7.
                            ' Confirmed days keep the public holiday parts they already have.
                            For i = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                                dtDay = mdWeekStart.AddDays(i)
                                If Not _timesheet.Days(dtDay).IsConfirmed Then
                                    _timesheet.Days(dtDay).PHParts = _comodMain.GetPHPartsForDay(dtDay, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                                End If
                            Next
                        End If
                    End If
                End If
            End If

            ' The award interpreter is given the clone tsFinal, not _timesheet.
            tsFinal = _comodMain.Clone(_timesheet)

            Dim timesheetFromts As New WelroDex.AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(tsFinal)

            Dim Award1 As Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

            timesheetFromts.AllocateAllPaidShiftsToPayMinutes(Me, Username, _comodFiles.StaffAPI, mdWeekStart, True, Nothing, Nothing, Nothing, False, Not _comodFiles.GarviDex.FortnightlyTimesheet, Award1, False, False, True)

            If _comodFiles.GarviDex.EnablePayroll Then
                StaffDetailTemp = Nothing
                ' Staff detail is read for the week before mdWeekStart; a failed read aborts
                ' before anything is written back.
                If Not StaffUtilsv2_0.modAPIStaffv2_0.ReadDetail(Me, Username, mdWeekStart.AddDays(-7), StaffDetailTemp, True) Then
                    ValidateInData = False
                    Exit Function
                End If
                TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaffDetail(_originalTimesheet, _comodFiles.StaffAPI, StaffDetailTemp)
            End If

            ' The return value is ignored, so the pay group check runs even if this write fails.
            _comodSerialise.WriteSubmitted(Me, Username, mdWeekStart, RosterHelpers.CurrentStaff, Nothing, True, _originalTimesheet, _timesheet, True, False, True)

            ' With no staff the ceiling is -1 and the loop body never runs.
            StaffCeiling = RosterHelpers.CurrentStaff.Count - 1
            For StaffIndex = 0 To StaffCeiling
                ' Collects, one per line, the names of staff who are not terminated, have no pay
                ' group and are not marked DoNotShowOnTimesheet.
                If Not IsEntryTerminated(RosterHelpers.CurrentStaff(StaffIndex)) Then
                    If GetPayGroupFor(RosterHelpers.CurrentStaff, RosterHelpers.CurrentStaff(StaffIndex).Code, _payGroup) Is Nothing Then
                        'allow off site staff to not show on timesheet
                        If Not RosterHelpers.CurrentStaff(StaffIndex).DoNotShowOnTimesheet Then
                            If sMsg <> "" Then
                                sMsg &= ControlChars.CrLf
                            End If
                            sMsg &= RosterHelpers.CurrentStaff(StaffIndex).FullName(False, False, False, False)
                        End If
                    End If
                End If
            Next

        End Using

        ' The message appears after the Using block ends, so the overlay is already gone.
        If sMsg <> "" Then
            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(984142) & sMsg, MsgBoxStyle.OkOnly, Nothing)
            ValidateInData = False
            Exit Function
        End If

        ValidateInData = True

    End Function

    Private Sub ShowPreSubmit(CollatedData As Dictionary(Of String, CollatedTimesheetRow))
        BuildTimesheetGrid(CollatedData)
        pnlMain.Visible = False
        pnlPreSubmit.Visible = True
        ngrSubmit.Visible = True
        ' Setting None and then Both re-applies the scroll bars to the freshly built and shown
        ' grid.
        ngrSubmit.ScrollBars = ScrollBars.None
        ngrSubmit.ScrollBars = ScrollBars.Both
        ' The save button stays hidden in read-only mode.
        nbtSavePreSub.Visible = Not _isReadOnly
    End Sub

    ''' <summary>
    ''' Lists each unconfirmed day as dd/MM/yy on its own line; in fortnightly mode offsets 0 to 6
    ''' get " (Wk1)" and 7 to 13 get " (Wk2)", so offset 8 is shown as mdWeekStart plus 8 days with
    ''' " (Wk2)". Returns an empty string when every day is confirmed.
    ''' </summary>
    Private Function BuildDateHeader() As String
        Dim sRssOut As String
        Dim Ctr As Integer
        Dim ceiling As Integer

        sRssOut = ""

        If Not _comodFiles.GarviDex.FortnightlyTimesheet Then
            ceiling = 6
        Else
            ceiling = 13
        End If

        Ctr = 0
        While Ctr <= ceiling
            ' Confirmed days jump to Conted, which still advances the counter.
            If _timesheetSource.GetDayConfirmed(Ctr) Then GoTo Conted

            sRssOut = sRssOut & IIf(sRssOut = "", "", ControlChars.CrLf) & Format(mdWeekStart.AddDays(Ctr), "dd/MM/yy") & IIf(_comodFiles.GarviDex.FortnightlyTimesheet, IIf(Ctr < 7, " (Wk1)", " (Wk2)"), "")
Conted:
            Ctr += 1
        End While
        BuildDateHeader = sRssOut

    End Function

    ''' <summary>
    ''' Returns an empty string unless EndOfDayByDepartment is on; otherwise it names each
    ''' department, once, that lacks a column on at least one day.
    ''' </summary>
    Private Function BuildDepartmentList() As String
        Dim y As Integer
        Dim ceiling As Integer
        Dim x As Integer
        Dim lastCounterIndex As Integer
        Dim sData As String

        sData = ""

        If _comodFiles.GarviDex.EndOfDayByDepartment Then
            lastCounterIndex = _comodFiles.Depts.Items.Count - 1
            x = 0
            While x <= lastCounterIndex
                If _comodFiles.GarviDex.FortnightlyTimesheet Then
                    ceiling = 13
                Else
                    ceiling = 6
                End If

                y = 0
                While y <= ceiling
                    ' The first day missing the department's column jumps to department_found; if
                    ' every day has it, the loop ends and line_finished skips the name.
                    If Not HasColumnNamed(_timesheetSource, y, _comodFiles.Depts.Items(x).Name) Then GoTo department_found
                    y += 1
                End While
                GoTo line_finished

department_found:
                sData = sData & IIf(sData = "", "", ControlChars.CrLf) & _comodFiles.Depts.Items(x).Name
line_finished:
                x += 1
            End While
        End If

        BuildDepartmentList = sData
    End Function

    ''' <summary>
    ''' For each day that lacks at least one department column, adds a line with the date label,
    ''' message text 984278, the missing department names and message text 16844; days with no
    ''' missing department are left out.
    ''' </summary>
    Private Function BuildDepartmentSummary() As String
        Dim y As Integer
        Dim ceiling As Integer
        Dim z As Integer
        Dim lastCounterIndex As Integer
        Dim sData As String
        Dim sDepts As String

        sData = ""

        If _comodFiles.GarviDex.EndOfDayByDepartment Then

            If _comodFiles.GarviDex.FortnightlyTimesheet Then
                ceiling = 13
            Else
                ceiling = 6
            End If

            y = 0
            While y <= ceiling
                sDepts = ""
                lastCounterIndex = _comodFiles.Depts.Items.Count - 1
                z = 0
                While z <= lastCounterIndex
                    ' A department is listed for this day only when no column on day y carries its
                    ' name.
                    If Not HasColumnNamed(_timesheetSource, y, _comodFiles.Depts.Items(z).Name) Then
                        sDepts = sDepts & IIf(sDepts = "", "", ControlChars.CrLf) & _comodFiles.Depts.Items(z).Name
                    End If
                    z += 1
                End While

                If sDepts <> "" Then
                    sData = sData & IIf(sData = "", "", ControlChars.CrLf) & Format(mdWeekStart.AddDays(y), "dd/MM/yy") & IIf(_comodFiles.GarviDex.FortnightlyTimesheet, IIf(y < 7, " (Wk1)", " (Wk2)"), "") & StringTable.StringTable.GetMessageText(984278) & sDepts & StringTable.StringTable.GetMessageText(16844)
                End If
                y += 1
            End While
        End If

        BuildDepartmentSummary = sData
    End Function

    Private Function LoadTimesheet() As Core.Timesheet
        Return _timesheetSource.GetTimesheet()
    End Function

    ''' <summary>
    ''' booNWD is indexed by day offset and needs at least 7 entries, or 14 when fortnightly, or the
    ''' loop goes out of range. Every day's holiday parts are cleared in both the freshly read copy
    ''' and _timesheet, and flagged days get one part each.
    ''' </summary>
    Private Sub ApplyPublicHolidayParts(dtCellDay As Date, booNWD() As Boolean)
        Dim tsCurrent As Core.Timesheet = Nothing
        Dim wc As Integer
        Dim ceiling As Integer
        Dim dtDay As Date
        Dim PHPHPart As Core.Timesheet.PHPart
        Dim tsTemp As Core.Timesheet

        tsTemp = Nothing
        ' If the read fails, neither timesheet is changed.
        If Not _comodSerialise.ReadSubmitted(Me, Username, mdWeekStart, RosterHelpers.CurrentStaff, tsCurrent, tsTemp, Nothing, False, False, False) Then
            Exit Sub
        End If

        If _comodFiles.GarviDex.FortnightlyTimesheet Then
            ceiling = 13
        Else
            ceiling = 6
        End If

        wc = 0
        While wc <= ceiling
            dtDay = mdWeekStart.AddDays(wc)

            tsTemp.Days(dtDay).PHParts = New List(Of Core.Timesheet.PHPart)
            _timesheet.Days(dtDay).PHParts = New List(Of Core.Timesheet.PHPart)

            If Not booNWD(wc) Then GoTo NextDay

            ' The part runs from midnight of dtDay to midnight of the next day, covering the whole
            ' day; the same instance is added to both timesheets.
            PHPHPart = New Core.Timesheet.PHPart
            PHPHPart.StartDate = dtDay.Date
            PHPHPart.EndDate = dtDay.Date.AddDays(1)

            tsTemp.Days(dtDay).PHParts.Add(PHPHPart)

            _timesheet.Days(dtDay).PHParts.Add(PHPHPart)
NextDay:
            wc += 1
        End While

        ' In read-only mode, _timesheet keeps the new parts in memory but nothing is written.
        If RosterHelpers.IsReadOnly Then
            Exit Sub
        End If

        ' tsCurrent is written as the original and tsTemp, carrying the new parts, as the
        ' timesheet.
        _comodSerialise.WriteSubmitted(Me, Username, mdWeekStart, RosterHelpers.CurrentStaff, Nothing, True, tsCurrent, tsTemp, True, False, True)
    End Sub

End Class

End Namespace
