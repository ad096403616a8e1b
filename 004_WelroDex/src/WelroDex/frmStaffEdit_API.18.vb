' Edits weekly shift templates for the leave tab by moving them between the stored template list
' and a row of roster strips, one per displayed day. PopulateRosterStrips reads the template whose
' week number is parsed from the selected combo text. It dates the strips from the first timesheet
' start date, fills their splits and hour totals, and records each strip's template day key in its
' Tag. BuildStandardShifts later reads the strips back, uses those Tags to place each day, and
' then adds or replaces the template for that week. FindShiftIndexForWeek links both directions by
' week number, and the tab and combo handlers rebuild and repopulate only while the leave tab is
' showing.
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Strips are indexed by display position; PopulateRosterStrips stores the template day key in
    ''' each Tag so BuildStandardShifts can map a strip back to its template day.
    ''' </summary>
    Private mRosters() As RosterStripAPIv2_0

    Private Sub BuildStandardShifts()

        Dim shift As ShiftTemplate
        Dim shift_id As Integer
        Dim day_idx As Integer
        Dim shift_day As ShiftTemplate.Day
        Dim new_split As ShiftTemplate.Split

        ' Gets the shifts from the roster strips and writes them into the
        ' list of shifts to be remembered...

        shift = New ShiftTemplate
        ' The week number is whatever follows "Week " (IndexOf plus five characters), so "Week 3"
        ' gives 3; CInt throws if no number follows.
        shift.Week = CInt(cbTemplateName.Text.Substring(cbTemplateName.Text.IndexOf("Week") + 5, cbTemplateName.Text.Length - (cbTemplateName.Text.IndexOf("Week") + 5)))

        ' Every day slot a strip could fill starts as an empty day, so slots that no strip's Tag
        ' points at still hold a day rather than Nothing.
        For x As Integer = 0 To _stripCount - 1
            shift.Days(x) = New ShiftTemplate.Day
        Next

        ' The lookup runs before the days are filled; -1 means the week is new and gets appended
        ' below, otherwise the stored template at that index is replaced whole.
        shift_id = FindShiftIndexForWeek(shift.Week)

        For x As Integer = 0 To _stripCount - 1

            ' This depends on PopulateRosterStrips having set the Tag first, because strip order
            ' follows the display order, which can start on a different weekday than the
            ' template's day keys.
            day_idx = CInt(mRosters(x).Tag)
            shift_day = New ShiftTemplate.Day

            For y As Integer = 0 To mRosters(x).SplitCount - 1

                new_split = New ShiftTemplate.Split
                new_split.Department = mRosters(x).Department(y)
                new_split.Role = mRosters(x).RoleType(y)
                ' Only hour and minute are copied, so the strip split's date part is dropped and
                ' the template stays date-free.
                new_split.Span.StartTime.Hour = CInt(mRosters(x).ShiftRef.Splits(y).StartTime.Hour)
                new_split.Span.StartTime.Minute = CInt(mRosters(x).ShiftRef.Splits(y).StartTime.Minute)
                new_split.Span.EndTime.Hour = CInt(mRosters(x).ShiftRef.Splits(y).EndTime.Hour)
                new_split.Span.EndTime.Minute = CInt(mRosters(x).ShiftRef.Splits(y).EndTime.Minute)

                shift_day.Splits.Add(new_split)

            Next

            shift.Days(day_idx) = shift_day

        Next

        ' Add this to the collection...
        If shift_id = -1 Then
            mStandardShifts.Add(shift)
        Else
            mStandardShifts(shift_id) = shift
        End If

    End Sub

    Private Sub PopulateRosterStrips()

        ' Display the roster with the currently selected template in it

        Dim day_names As List(Of String)
        Dim week_no As Integer
        Dim start_date As Date
        Dim shift_id As Integer
        Dim display_days As clUnSortedList(Of Integer, ShiftTemplate.Day)
        Dim last_day As Integer
        Dim day_idx As Integer
        Dim total_hours As Double
        Dim display_day As ShiftTemplate.Day
        Dim start_time As clTime, end_time As clTime
        Dim roster_split As Roster.Split

        day_names = New List(Of String)
        week_no = CInt(cbTemplateName.Text.Substring(cbTemplateName.Text.IndexOf("Week") + 5, cbTemplateName.Text.Length - (cbTemplateName.Text.IndexOf("Week") + 5)))

        ' Starting a week early and then walking to the first timesheet start date lands on that
        ' date while keeping the picker's time of day.
        start_date = dtpStartTemplateFrom.Value.AddDays(-7)

        ' Dates are compared as formatted strings so the time of day is ignored. This walks back or
        ' forward a day at a time to the first timesheet start date.
        Do Until start_date.ToString("dd/MM/yyyy") = _comodFiles.SiteSettings.StartDateOfFirstTimesheet.ToString("dd/MM/yyyy")
            start_date = start_date.AddDays(If(start_date < _comodFiles.SiteSettings.StartDateOfFirstTimesheet, 1, -1))
        Loop

        ' Each template week adds seven days: if the first timesheet starts on day D, Week 1
        ' starts at D plus 7 and Week 2 at D plus 14.
        For week As Integer = 0 To week_no - 1
            start_date = start_date.AddDays(7)
        Next

        For disp_day As Integer = 0 To 6
            ' Each label joins the dd/MM/yyyy date with resource strings and a second,
            ' resource-formatted rendering of the same date.
            day_names.Add(start_date.AddDays(disp_day).ToString("dd/MM/yyyy") & StringResources2.StringTable.GetMessageText(429584) & start_date.AddDays(disp_day).ToString(StringResources2.StringTable.GetMessageText(16782)) & StringResources2.StringTable.GetMessageText(16844))
        Next

        shift_id = FindShiftIndexForWeek(week_no)

        If shift_id <> -1 Then

            ' Template days come back reordered by the site's starting weekday index; each key is
            ' a template day index, while x is the display position.
            display_days = StandardShiftDisplayDays(mStandardShifts(shift_id), _comodFiles.GarviDex.StartingWeekDayIndex)
            last_day = CInt(display_days.Count - 1)

            For x As Integer = 0 To last_day

                TimeLabels(x).Text = day_names(x)

                day_idx = display_days.Keys(x)
                ' This is saved for BuildStandardShifts, which writes this strip back to template
                ' day day_idx.
                mRosters(x).Tag = day_idx
                mRosters(x).UpdateInitDate(start_date.AddDays(x))
                mRosters(x).ShiftRef = New Roster.Shift

                display_day = display_days(day_idx)

                ' When the day has no split list, the strip is not cleared and keeps whatever it
                ' showed before.
                If display_day.Splits IsNot Nothing Then

                    mRosters(x).Clear(New List(Of Timesheet.PHPart), False, False)

                    ' OK now populate with splits
                    For i As Integer = 0 To display_day.Splits.Count - 1

                        start_time = New clTime(display_day.Splits(i).Span.StartTime.Hour, display_day.Splits(i).Span.StartTime.Minute)
                        end_time = New clTime(display_day.Splits(i).Span.EndTime.Hour, display_day.Splits(i).Span.EndTime.Minute)

                        roster_split = New Roster.Split
                        ' Template times are anchored to this strip's own date, which is
                        ' start_date plus x days.
                        roster_split.StartTime = start_time.ToDate(start_date.AddDays(x), False)
                        roster_split.EndTime = end_time.ToDate(start_date.AddDays(x), False)
                        roster_split.Department = display_days(day_idx).Splits(i).Department
                        roster_split.Role = display_days(day_idx).Splits(i).Role

                        mRosters(x).AddSplit(New List(Of Timesheet.PHPart), roster_split, "", True, False, "")

                    Next

                End If

                display_day = Nothing

                ' hours totals here
                total_hours = mRosters(x).GetTotalMinutes() / 60

                ' Total minutes are turned into hours, so 450 minutes gives 7.5, shown in the
                ' resource format; a zero total leaves the label blank.
                If total_hours = 0 Then
                    _totalLabels(x).Text = ""
                Else
                    _totalLabels(x).Text = Format(total_hours, StringResources2.StringTable.GetMessageText(17134))
                End If

            Next

        End If

        Me.Refresh()

    End Sub

    Private Function FindShiftIndexForWeek(ByVal templateWeek As Integer) As Integer

        ' Finds the index of the standard shift that holds the given
        ' template week

        For shiftTmpltWeekBounds As Integer = 0 To mStandardShifts.Count - 1

            ' A week of 0 is treated as week 1 and stored that way, but only for templates visited
            ' before the first match.
            If mStandardShifts(shiftTmpltWeekBounds).Week = 0 Then mStandardShifts(shiftTmpltWeekBounds).Week = 1

            ' The first matching template wins, so a later template with the same week number is
            ' never found.
            If mStandardShifts(shiftTmpltWeekBounds).Week = templateWeek Then
                FindShiftIndexForWeek = shiftTmpltWeekBounds
                Exit Function
            End If

        Next

        FindShiftIndexForWeek = -1

    End Function

    ''' <summary>
    ''' The strips are rebuilt and then filled, but only when the leave tab is the selected one.
    ''' </summary>
    Private Sub OnLeaveTabEnter(ByVal sender As Object, ByVal e As EventArgs)

        If LeaveTabIsSelected() Then
            BuildRoster()
            PopulateRosterStrips()
        End If

    End Sub

    Private Sub OnAddTemplateClick(ByVal sender As Object, ByVal e As EventArgs)

        Dim shift As ShiftTemplate

        ' The new name is numbered from the current item count, so two items give "Week 3", which
        ' is then parsed back to week 3 for the new empty template.
        cbTemplateName.Items.Add("Week " & CStr(cbTemplateName.Items.Count + 1))
        cbTemplateName.SelectedIndex = cbTemplateName.Items.Count - 1

        shift = New ShiftTemplate
        shift.Week = CInt(cbTemplateName.Text.Substring(cbTemplateName.Text.IndexOf("Week") + 5, cbTemplateName.Text.Length - (cbTemplateName.Text.IndexOf("Week") + 5)))

        ' The template is appended before repopulating so that FindShiftIndexForWeek can find it.
        mStandardShifts.Add(shift)

        PopulateRosterStrips()

    End Sub

    Private Sub OnTemplateSelected(ByVal sender As Object, ByVal e As EventArgs)

        If LeaveTabIsSelected() Then

            ' User has selected a template from the list.
            ' Populate the roster control with the appropriate days.
            If cbTemplateName.SelectedIndex <> -1 Then
                ' A SelectedIndex of -1 means nothing is selected, so nothing is rebuilt.
                BuildRoster()
                PopulateRosterStrips()
            End If

            ' The first template gets a different delete button caption from the rest; with no
            ' selection the caption is left unchanged.
            If cbTemplateName.SelectedIndex = 0 Then
                btnDeleteLeaveTemplate.Text = StringResources2.StringTable.GetMessageText(429600)
            ElseIf cbTemplateName.SelectedIndex <> -1 Then
                btnDeleteLeaveTemplate.Text = StringResources2.StringTable.GetMessageText(417416)
            End If

        End If

    End Sub

    Protected Overridable Function LeaveTabIsSelected() As Boolean
        ' The check matches the tab's visible caption, so renaming the tab changes this result.
        Return tbcMain.SelectedTab.Text = "Accrual and Entitlement"
    End Function

End Class

End Namespace
