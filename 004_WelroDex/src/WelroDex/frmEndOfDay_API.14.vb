' Manages the end-of-day screen's view filter, its day reset and its daily hours printout, all
' working from the shared timesheet, the day index miDayIndexBase14 and the department filter
' msDepartmentFilter. Each filter radio handler reads the stored local options, records its own
' choice, writes them back, then resets scrolling and the selected staff before refreshing. The
' reset strips the day's shifts for the affected departments and then asks the fill routine to
' rebuild that day. The print routine collates each staff member's hours for the day into a
' two-column section and opens the print options dialog.
Imports ObsaTo
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits Form

    Private Sub LoadEndOfDayOptions(sender As Object, e As EventArgs)
        ' IsLocked makes the handler do nothing, so no options are saved and no refresh happens.
        If IsLocked Then Return
        ' CheckedChanged also fires on the radio being unchecked, so only the newly checked option
        ' does any work.
        If Not Me.radOnlyShowExceptions.Checked Then Return

        ' Options are read first so that writing them back changes only the end-of-day choice.
        ReadLocOpts(Me, "", "")
        LocOpts.Time.LastSelectedEndOfDayOption = enmEndOfDayOpts.HIDE_MATCH_ROSTER

        WriteLocOpts(Me)
        ResetScroll()
        UpdateSelectedStaffIndex()

        ' RefreshMe gets True only when the roster bridge is not supported for the signed-in user.
        RefreshMe(Not RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username))
    End Sub

    Private Sub HandleHideNoPay(sender As Object, e As EventArgs) Handles radHideNoPay.CheckedChanged
        If IsLocked Then Return
        If Not Me.radHideNoPay.Checked Then Return

        ReadLocOpts(Me, "", "")
        LocOpts.Time.LastSelectedEndOfDayOption = enmEndOfDayOpts.HIDE_NO_PAY

        _comodSerialise.WriteLocOpts(Me)
        ResetScroll()
        UpdateSelectedStaffIndex()

        RefreshMe(Not RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username))
    End Sub

    Private Sub HandleShowAll(sender As Object, e As EventArgs)
        If IsLocked Then Return
        If Not GetShowAllStaffRadio(Me).Checked Then Return

        ReadLocOpts(Me, "", "")
        LocOpts.Time.LastSelectedEndOfDayOption = enmEndOfDayOpts.SHOW_ALL

        _comodSerialise.WriteLocOpts(Me)
        ResetScroll()
        UpdateSelectedStaffIndex()

        RefreshMe(Not RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username))
    End Sub

    Protected Sub btnReset_Click(sender As Object, e As EventArgs)
        Dim tDate As Date
        Dim selectedDept As String = Nothing
        Dim deptStrings As List(Of String)
        Dim shift As Core.Timesheet.Shift = Nothing

        ' Anything but OK cancels, and DefaultButton2 makes Cancel the default.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, String.Format("Are you sure you want to reset the day?{0}This will revert your changes back to the Timesheet's state.", vbCrLf), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.OK Then Exit Sub

        ' The date being reset is the timesheet start plus the day index, e.g. start Monday with
        ' index 2 gives Wednesday.
        tDate = mTimesheetAPIv2_0.StartDate.AddDays(miDayIndexBase14)

        deptStrings = New List(Of String)
        ' Builds a list without duplicates of the filtered departments that are not yet confirmed
        ' for this day.
        For lngX As Integer = 0 To msDepartmentFilter.Count - 1
            selectedDept = msDepartmentFilter.Item(lngX)
            If Not DayIsConfirmedForDepartment(miDayIndexBase14, selectedDept) Then
                If Not deptStrings.Contains(selectedDept) Then
                    deptStrings.Add(selectedDept)
                End If
            End If
        Next

        ' In by-department mode, a day whose filtered departments are all confirmed is left
        ' untouched.
        If GarviDex.EndOfDayByDepartment Then
            If deptStrings.Count = 0 Then
                Exit Sub
            End If
        End If

        ' Otherwise an empty list means every shift on the day is cleared.
        If deptStrings.Count = 0 Then
            mTimesheetAPIv2_0.Days(tDate).Shifts.Clear()
        Else
            'clear all shifts for the selected departments
            For lngShiftIndex As Integer = mTimesheetAPIv2_0.Days(tDate).Shifts.Count - 1 To 0 Step -1
                shift = mTimesheetAPIv2_0.Days(tDate).Shifts(lngShiftIndex)
                For lngSplitIndex As Integer = shift.Splits.Count - 1 To 0 Step -1
                    If deptStrings.Contains(shift.Splits(lngSplitIndex).Department) Then
                        shift.Splits.RemoveAt(lngSplitIndex)
                    End If
                Next
                If shift.Splits.Count = 0 Then
                    mTimesheetAPIv2_0.Days(tDate).Shifts.RemoveAt(lngShiftIndex)
                End If
                shift = Nothing
            Next
        End If

        ' UpdateDay receives the same department list along with the roster and the default and
        ' actual clock times for this day index.
        TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(mTimesheetAPIv2_0, Cloud.Session.modSession.Username, StaffAPI, deptStrings, mtTimesheetStartDate, miDayIndexBase14, _roster, _defaultClockTimes, _clockTimes, True, False, _currentDay, GarviDex, SiteSettings, Groups.GetPayGroupAt(mtTimesheetStartDate), Nothing)

        ' Overlapping shifts on the reset date are removed after the rebuild.
        RemoveOverlappingShifts(mTimesheetAPIv2_0, tDate)

        ResetScroll()
        UpdateSelectedStaffIndex()
        RefreshMe(True)

        ' Resetting the first day also clears AllowancesSavedAtLeastOnce, and mbChanged marks the
        ' timesheet as changed.
        If miDayIndexBase14 = 0 Then
            mTimesheetAPIv2_0.AllowancesSavedAtLeastOnce = False
        End If
        mbChanged = True
    End Sub

    Private Sub ResetRosterFlags(sender As Object, e As EventArgs)
        ' Hides the no-double-click panel and stops its hide timer.
        SetControlVisible(GetNoDoubleClickPanel(Me), False)
        SetTimerEnabled(GetHidePanelTimer(Me), False)
    End Sub

    Private Sub PrintWeeklyTimesheet(sender As Object, e As EventArgs)
        Dim tDay As Date
        Dim printData As clPrintData
        Dim section As clPrintData.SectionDetail
        Dim headingRow As clPrintData.HeadingRowDetail
        Dim roles As List(Of String)
        Dim totalHours As Single
        Dim collatedRows As Dictionary(Of String, CollatedTimesheetRow)
        Dim lastRowIndex As Integer
        Dim collatedRow As CollatedTimesheetRow
        Dim row As clPrintData.RowDetail
        Dim hours As Single
        Dim matchedRole As String
        Dim lastRoleIndex As Integer
        Dim sTitle As String

        ' The title date uses BaseDate and _currentDayIndex, while the hours below come from
        ' miDayIndexBase14.
        tDay = BaseDate.AddDays(_currentDayIndex)
        sTitle = CStr(GetObjectByIndex(521348)) & Format(tDay, StringTable.StringTable.GetMessageText(12760))

        printData = New clPrintData()
        section = New clPrintData.SectionDetail(CStr(GetObjectByIndex(624314) & Format(tDay, CStr(GetObjectByIndex(22826)))), 50, 28, 100, False)

        headingRow = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        headingRow.Cells.AddText(StringTable.StringTable.GetMessageText(29224), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
        headingRow.Cells.AddText(CStr(GetObjectByIndex(217854)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
        section.HeadingRows.Add(headingRow)

        ' Only these roles count toward the printed hours and the role label.
        roles = _comodMain.GetRolesCountedInWorkedHours(_payGroup, False, True)
        totalHours = 0

        collatedRows = GetCollatedTimesheetRows(mTimesheetAPIv2_0)
        lastRowIndex = collatedRows.Keys.Count - 1
        For rowIndex As Integer = 0 To lastRowIndex
            ' Rows are taken in the dictionary's key order.
            collatedRow = collatedRows(collatedRows.Keys.ElementAtOrDefault(rowIndex))
            row = New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            row.Cells.AddText(_comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, True, collatedRow.StaffCode, False, False, "", False), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)

            ' Total minutes for the counted roles and filtered departments become hours rounded to
            ' two places, e.g. 450 minutes gives 7.5.
            hours = CSng(Math.Round(collatedRow.Days(miDayIndexBase14).TotalMinutes(roles, msDepartmentFilter, True) / 60.0, 2))

            matchedRole = ""
            lastRoleIndex = roles.Count - 1
            ' The first role whose own rounded hours equal the total is chosen, so a label appears
            ' only when a single role makes up all the hours, e.g. 7.5 total with 7.5 in one role.
            For roleIndex As Integer = 0 To lastRoleIndex
                If CSng(Math.Round(collatedRow.Days(miDayIndexBase14).RoleMinutes(roles(roleIndex), False) / 60.0, 2)) = hours Then
                    matchedRole = roles(roleIndex)
                    Exit For
                End If
            Next

            ' A staff member with zero hours still gets a row, but the hours cell is left blank.
            If hours <> 0 Then
                row.Cells.AddText(CStr(Format(hours, StringTable.StringTable.GetMessageText(134282)) & IIf(matchedRole = "", "", GetObjectByIndex(44902) & matchedRole & StringTable.StringTable.GetMessageText(16844))), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            Else
                row.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            End If

            section.Rows.Add(row)
            ' The total adds up the rounded per-row values.
            totalHours += hours
        Next

        Dim totalRow As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        totalRow.Cells.AddText(CStr(GetObjectByIndex(217838)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
        totalRow.Cells.AddText(Format(totalHours, CStr(GetObjectByIndex(134282))), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
        section.Rows.Add(totalRow)

        ' Names are left-aligned in column 0, and hours are centred in column 1.
        section.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.NotSet)
        section.ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.NotSet)
        printData.Sections.Add(section)

        Dim frmPrint As New DepartmentPrinting.PrintOptionsForm(CStr(GetObjectByIndex(624350)), CStr(GetObjectByIndex(624380)), sTitle, printData, New Core.CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
        ' The dialog is modal and owned by this form.
        frmPrint.ShowDialog(Me)
    End Sub
End Class
End Namespace
