' Handles end-of-day timesheet edits for one staff strip at a time. When a strip is clicked,
' EditStripShift reads the strip's shift, converts it into a roster row for a time-picker dialog,
' and on OK passes the picker's five returned splits to ApplyPickerToShift, which rebuilds the
' shift's splits and refreshes the form. CheckAcrBalancesForEmployee builds a warning in
' lblAccruals for negative accrual balances that the timesheet draws on. NormaliseSplitDepartments
' drops splits whose department is unknown and flags splits that overlap ones outside the
' department filter. LoadShiftFromStrip resolves a strip's row number and loads its shift.
Imports ObsaTo.Core

Namespace WelroDex
Partial Class frmEndOfDay_API
    Inherits Form


#Region "Properties"

#End Region

#Region "Control Procedures"
    Private Sub EditStripShift(ByVal sender As Object)
        ' If any control on the parent form already has the name taken from the string table, the
        ' method does nothing.
        Dim NoTimePickerOpen As Boolean = True
        For Each ctl As Control In ParentForm.Controls
            If ctl.Name = StringTable.StringTable.GetMessageText(622216) Then
                NoTimePickerOpen = False
                Exit For
            End If
        Next
        If NoTimePickerOpen Then
            'Find control row
            Dim currentControl As RosterStripAPIv2_0 = CType(sender, RosterStripAPIv2_0)
            ' The row number is the text after the first underscore in the strip's name, so
            ' "xxx_3" gives row 3. A name with no underscore or a non-numeric part raises an
            ' exception here.
            Dim Row As Integer = CInt(currentControl.Name.Split("_"c)(1))

            Dim sc As Timesheet.Shift = CType(currentControl.ShiftRef, Timesheet.Shift)
            ' A strip without a cached shift has one loaded by row before its splits are read.
            If sc Is Nothing Then LoadShiftForStrip(Row, sc)

            Dim StaffCode As String = ""
            Dim lPickerRow As clRoster.clRow = Nothing
            StaffCode = sc.StaffCode
            Dim lNewRow As New clRoster.clRow
            ' Only the hour and minute of each split are copied into the picker row, so seconds
            ' and the date part are dropped.
            For lSplitIndex As Integer = 0 To sc.Splits.Count - 1
                Dim lRosterSplit As New clRoster.clSplit
                lRosterSplit.Span.StartTime = New clTime(sc.Splits(lSplitIndex).StartTime.Hour, sc.Splits(lSplitIndex).StartTime.Minute)
                lRosterSplit.Span.EndTime = New clTime(sc.Splits(lSplitIndex).EndTime.Hour, sc.Splits(lSplitIndex).EndTime.Minute)
                lNewRow.Splits.Add(lRosterSplit)
            Next
            lNewRow.StaffCode = StaffCode
            lNewRow.EndOfShiftType = modEnums.enmSplitEnds.NORMAL
            lPickerRow = lNewRow

            ' The date passed to the picker is _selectedDate moved back by miDayIndexBase14 days.
            Dim tpSplitPicker As New frmTimePicker(ParentForm, _selectedDate.AddDays(-miDayIndexBase14), App.RosterHelpers.CurrentStaff, miDayIndexBase14, StaffCode, lPickerRow)
            tpSplitPicker.BringToFront()
            ' Centres the picker on this form. For example, a Width of 800 and a picker width of
            ' 300 gives a Left of 250.
            tpSplitPicker.Left = CInt((Width - tpSplitPicker.Width) / 2)
            tpSplitPicker.Top = CInt((Height - tpSplitPicker.Height) / 2)
            tpSplitPicker.Focus()
            ' Any result other than OK skips the update, but the jump still reaches the Dispose
            ' below, so the picker is released either way.
            If tpSplitPicker.ShowDialog <> Windows.Forms.DialogResult.OK Then GoTo Exit_Routine

            'Put the returned shift into the timesheet
            ApplyPickerToShift(sc, tpSplitPicker.StaffCode, tpSplitPicker.StartTime1, tpSplitPicker.EndTime1, tpSplitPicker.NextDay1, tpSplitPicker.Department1, tpSplitPicker.Role1, tpSplitPicker.StartTime2, tpSplitPicker.EndTime2, tpSplitPicker.NextDay2, tpSplitPicker.Department2, tpSplitPicker.Role2, tpSplitPicker.StartTime3, tpSplitPicker.EndTime3, tpSplitPicker.NextDay3, tpSplitPicker.Department3, tpSplitPicker.Role3, tpSplitPicker.StartTime4, tpSplitPicker.EndTime4, tpSplitPicker.NextDay4, tpSplitPicker.Department4, tpSplitPicker.Role4, tpSplitPicker.StartTime5, tpSplitPicker.EndTime5, tpSplitPicker.NextDay5, tpSplitPicker.Department5, tpSplitPicker.Role5)

Exit_Routine:
            tpSplitPicker.Dispose()
        End If
    End Sub

#End Region

#Region "Subroutines"


    Public Sub CheckAcrBalancesForEmployee(ByVal StaffMember As clStaff.Entry)
        lblAccruals.Text = ""
        ' The pay group is taken at the timesheet start date, and the label is cleared first so
        ' each early exit leaves it empty.
        Dim lAccrualGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(mtTimesheetStartDate)
        If _comodFiles.GarviDex.SiteDoesNotUseAccruals Then Exit Sub
        If Not lAccrualGroup.UsesAccruals() Then Exit Sub

        Dim lRows As clSubmitted.clRows = Nothing
        ' The timesheet is converted to submitted form so that each employee's accrual hours can
        ' be read per row.
        Dim lSubmitted As clSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(mtTimesheetStartDate, mTimesheetAPIv2_0, False, lRows)
        If lAccrualGroup.AccrualsForGroup(StaffMember.PayGroup).Count <= 0 Then Exit Sub

        Dim Balances As modAccruals.EmployeeAccrual = modAccruals.GetAccrualsForIndividualEmployeeOnSpecificDate(_accruals, miDayIndexBase14, StaffMember, lSubmitted, lAccrualGroup, mtTimesheetStartDate)
        If Balances.AccrualValues Is Nothing Then Exit Sub
        ' Only negative balances are reported, and only when the employee's row uses more than
        ' zero hours on at least one linked accrual.
        For Acr As Integer = 0 To Balances.AccrualValues.Count - 1
            If Balances.AccrualValues(Acr) < 0 Then
                Dim EmpRow As Integer = lSubmitted.Rows.IndexOf(StaffMember.Code)
                If EmpRow <> -1 Then
                    Dim lAccrualLinks As List(Of String) = lAccrualGroup.AccrualLink(StaffMember.PayGroup, Balances.AccrualNames(Acr))
                    If lAccrualLinks.Count > 0 Then
                        For yy As Integer = 0 To lAccrualLinks.Count - 1
                            If lSubmitted.Rows(EmpRow).AccrualValueInHours(lAccrualLinks(yy)) > 0 Then
                                ' A separator is placed between entries but not before the first
                                ' one.
                                If lblAccruals.Text <> "" Then lblAccruals.Text = lblAccruals.Text & StringTable.StringTable.GetMessageText(4824)
                                If Not (Balances.AccrualValues(Acr) >= 0) Then
                                    lblAccruals.Text = lblAccruals.Text & Balances.AccrualNames(Acr) & CStr(GetObjectByIndex(25846)) & Format(Balances.AccrualValues(Acr), StringTable.StringTable.GetMessageText(4932))
                                End If
                                ' One matching link is enough, so each negative accrual appears in
                                ' the label at most once.
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Next
        If lblAccruals.Text <> "" Then
            ' After all entries are built, the staff name and then the header text are added in
            ' front, so the header ends up first.
            lblAccruals.Text = StaffMember.FullName(False, True, False, False) & CStr(GetObjectByIndex(72780)) & lblAccruals.Text
            lblAccruals.Text = StringTable.StringTable.GetMessageText(622240) & lblAccruals.Text
        End If
    End Sub

#End Region

    Private Sub ApplyPickerToShift(ByVal sc As Timesheet.Shift, ByVal StaffCode As String, ByVal StartTime1 As Date, ByVal EndTime1 As Date, ByVal NextDay1 As Boolean, ByVal Dept1 As String, ByVal role1 As String, ByVal StartTime2 As Date, ByVal EndTime2 As Date, ByVal NextDay2 As Boolean, ByVal Dept2 As String, ByVal role2 As String, ByVal StartTime3 As Date, ByVal EndTime3 As Date, ByVal NextDay3 As Boolean, ByVal Dept3 As String, ByVal role3 As String, ByVal StartTime4 As Date, ByVal EndTime4 As Date, ByVal NextDay4 As Boolean, ByVal Dept4 As String, ByVal role4 As String, ByVal StartTime5 As Date, ByVal EndTime5 As Date, ByVal NextDay5 As Boolean, ByVal Dept5 As String, ByVal role5 As String)
        Dim lStartTime As Date, lEndTime As Date
        Dim lNextDay As Boolean
        Dim lDept As String, lRole As String
        Dim lsplit As Timesheet.Split
        Dim lChanged As Boolean = False

        ' Each of the five picker splits is handled in turn. The values for split 1 are loaded as
        ' defaults, and the Select Case replaces them for indices 1 to 4, so index 0 keeps split
        ' 1.
        For lSplitIndex As Integer = 0 To 4
            ' Times are rebuilt on _selectedDate from the hour and minute only, with seconds set
            ' to zero.
            lStartTime = New Date(_selectedDate.Year, _selectedDate.Month, _selectedDate.Day, StartTime1.Hour, StartTime1.Minute, 0)
            lEndTime = New Date(_selectedDate.Year, _selectedDate.Month, _selectedDate.Day, EndTime1.Hour, EndTime1.Minute, 0)
            lNextDay = NextDay1
            lDept = Dept1
            lRole = role1

            Select Case lSplitIndex
                Case 1
                    lStartTime = New Date(_selectedDate.Year, _selectedDate.Month, _selectedDate.Day, StartTime2.Hour, StartTime2.Minute, 0)
                    lEndTime = New Date(_selectedDate.Year, _selectedDate.Month, _selectedDate.Day, EndTime2.Hour, EndTime2.Minute, 0)
                    lNextDay = NextDay2
                    lDept = Dept2
                    lRole = role2
                Case 2
                    lStartTime = New Date(_selectedDate.Year, _selectedDate.Month, _selectedDate.Day, StartTime3.Hour, StartTime3.Minute, 0)
                    lEndTime = New Date(_selectedDate.Year, _selectedDate.Month, _selectedDate.Day, EndTime3.Hour, EndTime3.Minute, 0)
                    lNextDay = NextDay3
                    lDept = Dept3
                    lRole = role3
                Case 3
                    lStartTime = New Date(_selectedDate.Year, _selectedDate.Month, _selectedDate.Day, StartTime4.Hour, StartTime4.Minute, 0)
                    lEndTime = New Date(_selectedDate.Year, _selectedDate.Month, _selectedDate.Day, EndTime4.Hour, EndTime4.Minute, 0)
                    lNextDay = NextDay4
                    lDept = Dept4
                    lRole = role4
                Case 4
                    lStartTime = New Date(_selectedDate.Year, _selectedDate.Month, _selectedDate.Day, StartTime5.Hour, StartTime5.Minute, 0)
                    lEndTime = New Date(_selectedDate.Year, _selectedDate.Month, _selectedDate.Day, EndTime5.Hour, EndTime5.Minute, 0)
                    lNextDay = NextDay5
                    lDept = Dept5
                    lRole = role5
            End Select

            ' A split whose start and end have the same hour and minute counts as empty and is
            ' skipped. For example, 22:00 to 22:00 adds nothing. If all five are empty, sc keeps
            ' its splits and no refresh happens.
            If lStartTime.Hour = lEndTime.Hour AndAlso lStartTime.Minute = lEndTime.Minute Then
                'Do Nothing
            Else
                ' Existing splits are cleared before the first non-empty split is added, so the
                ' non-empty splits replace the splits sc already holds.
                If Not lChanged Then sc.Splits.Clear()

                If lStartTime.ToString(CStr(GetObjectByIndex(231084))) = CStr(GetObjectByIndex(231118)) Then
                    If lStartTime.Hour >= 24 AndAlso Not lNextDay Then
                        lStartTime = lStartTime.AddDays(-1)
                    End If
                End If
                If lEndTime.ToString(CStr(GetObjectByIndex(231084))) = CStr(GetObjectByIndex(231118)) AndAlso lEndTime.Hour = 0 AndAlso Not lNextDay Then
                    lEndTime = lEndTime.AddDays(1)
                End If

                ' When _comodMain.WithinMidnightEnd reports a time for the next-day flag, that
                ' time is moved forward one day. Start and end are checked separately.
                If _comodMain.WithinMidnightEnd(lStartTime, lNextDay) Then lStartTime = lStartTime.AddDays(1)
                If _comodMain.WithinMidnightEnd(lEndTime, lNextDay) Then lEndTime = lEndTime.AddDays(1)

                lsplit = New Timesheet.Split
                With lsplit
                    .StartTime = lStartTime
                    .EndTime = lEndTime
                    ' An empty department falls back to the first department that RosterRules2
                    ' returns for the session user and the shift's staff code.
                    .Department = If(lDept = "", RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, sc.StaffCode), lDept)
                    .Role = lRole
                End With
                ' The picker's staff code is written to the shift with each added split, so the
                ' picker can move the shift to another employee.
                sc.StaffCode = StaffCode
                sc.Splits.Add(lsplit)
                lChanged = True
            End If
        Next

        'Refresh this row.
        If lChanged Then
            ' Refreshing and setting mbChanged happen only when at least one split was added.
            RefreshMe(True)
            mbChanged = True
        End If
    End Sub

    Private Sub NormaliseSplitDepartments(ByRef currentControl As RosterStripAPIv2_0)
        If _comodFiles.GarviDex.EndOfDayByDepartment Then
            Dim departments As List(Of String) = _comodFiles.GarviDex.GetAllDepartmentNames()

            Dim sc1 As Timesheet.Shift = CType(currentControl.ShiftRef, Timesheet.Shift)

            ' Splits are walked from last to first so that RemoveAt does not shift the indices
            ' still to be visited.
            Dim first As Integer = sc1.Splits.Count - 1
            Dim last As Integer

            While first >= 0
                ' A split whose department is not among all known department names is removed.
                If Not departments.Contains(sc1.Splits(first).Department) Then
                    sc1.Splits.RemoveAt(first)
                ElseIf Not msDepartmentFilter.Contains(sc1.Splits(first).Department) Then
                    ' Every split index gets its Invalid text rewritten for a split outside
                    ' msDepartmentFilter: empty where there are zero overlap minutes, otherwise a
                    ' message naming the filtered-out department. Because later passes overwrite
                    ' earlier ones, the lowest-index such split decides the final text.
                    last = sc1.Splits.Count - 1
                    While last >= 0
                        If TimesheetUtilsv2_0._Split.modAPISplit.OverlapMinutes(sc1.Splits(first), sc1.Splits(last)) = 0 Then
                            currentControl.Invalid(last) = ("")
                        Else
                            currentControl.Invalid(last) = (CStr(GetObjectByIndex(622306)) & sc1.Splits(first).Department & StringTable.StringTable.GetMessageText(622348))
                        End If
                        last -= 1
                    End While
                End If

                first -= 1
            End While
        End If
    End Sub

    Private Sub LoadShiftFromStrip(ByVal sender As Object, ByRef sc2 As Timesheet.Shift)
        ' The row is parsed from the strip name in the same way as in EditStripShift, and sc2 is
        ' filled by LoadShiftForStrip.
        Dim Row As Integer = CInt(CType(sender, RosterStripAPIv2_0).Name.Split("_"c)(1))
        LoadShiftForStrip(Row, sc2)
    End Sub

End Class
End Namespace
