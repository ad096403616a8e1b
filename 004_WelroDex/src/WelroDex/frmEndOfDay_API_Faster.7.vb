' Lets a user edit a staff member's shift on an end-of-day roster strip through a time-picker
' dialog, then writes the picked times back into the shift's splits. EditStaffShift copies the
' strip's shift into a roster row for the picker and hands the dialog's five
' start/end/next-day/department/role slots to UpdateShiftObjFromForm. That method rebuilds the
' splits on RosterDate, then refreshes the form and sets mbChanged. CheckAcrBalancesForEmployee
' fills lblAccruals with negative accrual balances. ValidateSplitDepartments prunes or flags
' splits by department when end of day is done by department.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns without opening the picker while any direct child control is named "txtShadow". The
    ''' day index comes from the strip name's second underscore-separated part, so a strip named
    ''' "strip_3" gives day 3.
    ''' </summary>
    Private Sub EditStaffShift(ByVal strip As Object)
        Dim bNoShadow As Boolean = True

        For Each c As Control In Me.Controls
            If c.Name = "txtShadow" Then
                bNoShadow = False
                Exit For
            End If
        Next

        If Not bNoShadow Then Exit Sub

        Dim rstrip As RosterStripAPIv2_0 = CType(strip, RosterStripAPIv2_0)
        Dim iDay As Integer = CInt(rstrip.Name.Split("_"c)(1))
        Dim obj As ObsaTo.Core.Timesheet.Shift

        obj = CType(rstrip.ShiftRef, ObsaTo.Core.Timesheet.Shift)

        ' When the strip holds no shift reference yet, BuildShifts is asked to supply one for that
        ' day.
        If obj Is Nothing Then
            BuildShifts(iDay, obj)
        End If

        Dim staffcode As String = ""
        Dim clrow As clRoster.clRow = Nothing
        staffcode = obj.StaffCode

        Dim rRow As clRoster.clRow
        Dim split As clRoster.clSplit
        Dim iLastSplit As Integer
        ' Copies only each split's hour and minute into a new roster row, which the picker
        ' receives as the current shift. Dates, departments and roles are not carried over.
        rRow = New clRoster.clRow
        iLastSplit = obj.Splits.Count - 1
        For iSplit As Integer = 0 To iLastSplit
            split = New clRoster.clSplit
            split.Span.StartTime = New clTime(obj.Splits(iSplit).StartTime.Hour, obj.Splits(iSplit).StartTime.Minute)
            split.Span.EndTime = New clTime(obj.Splits(iSplit).EndTime.Hour, obj.Splits(iSplit).EndTime.Minute)
            rRow.Splits.Add(split)
        Next
        rRow.StaffCode = staffcode
        rRow.EndOfShiftType = modEnums.enmSplitEnds.NORMAL
        clrow = rRow

        Using frmA As New frmTimePicker(CType(Me, Form), RosterDate.AddDays(-miDayIndexBase14), Global.App.RosterHelpers.CurrentStaff, miDayIndexBase14, staffcode, clrow)
            With frmA
                frmA.BringToFront()
                ' Centres the dialog against this form's size. For example, a 1000-wide form and a
                ' 400-wide dialog give Left = 300.
                .Left = CInt((Me.Width - .Width) / 2)
                .Top = CInt((Me.Height - .Height) / 2)
                FocusControl(frmA)
                ' Any result other than OK leaves the shift untouched.
                If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

                UpdateShiftObjFromForm(obj, .StaffCode, .StartTime1, .EndTime1, .NextDay1, .Department1, .Role1, .StartTime2, .EndTime2, .NextDay2, .Department2, .Role2, .StartTime3, .EndTime3, .NextDay3, .Department3, .Role3, .StartTime4, .EndTime4, .NextDay4, .Department4, .Role4, .StartTime5, .EndTime5, .NextDay5, .Department5, .Role5)
            End With
        End Using
    End Sub

    Private Sub UpdateShiftObjFromForm(ByVal shift As ObsaTo.Core.Timesheet.Shift, ByVal staffCode As String, _
                                       ByVal startTime1 As Date, ByVal endTime1 As Date, ByVal nextDay1 As Boolean, ByVal department1 As String, ByVal role1 As String, _
                                       ByVal startTime2 As Date, ByVal endTime2 As Date, ByVal nextDay2 As Boolean, ByVal department2 As String, ByVal role2 As String, _
                                       ByVal startTime3 As Date, ByVal endTime3 As Date, ByVal nextDay3 As Boolean, ByVal department3 As String, ByVal role3 As String, _
                                       ByVal startTime4 As Date, ByVal endTime4 As Date, ByVal nextDay4 As Boolean, ByVal department4 As String, ByVal role4 As String, _
                                       ByVal startTime5 As Date, ByVal endTime5 As Date, ByVal nextDay5 As Boolean, ByVal department5 As String, ByVal role5 As String)
        Dim bSplitAdded As Boolean = False
        Dim i As Integer
        Dim tStart As Date
        Dim tEnd As Date
        Dim bNextDay As Boolean
        Dim sDepartment As String
        Dim sRole As String
        Dim split As ObsaTo.Core.Timesheet.Split

        ' Each pass first loads slot 1's values, and the Select then overrides them for slots 2 to
        ' 5. Slot 1 is therefore used only when i is 0.
        For i = 0 To 4
            ' Only hour and minute are kept from the picker, placed on RosterDate with zero
            ' seconds, so the picker's own date part is dropped.
            tStart = New Date(RosterDate.Year, RosterDate.Month, RosterDate.Day, startTime1.Hour, startTime1.Minute, 0)
            tEnd = New Date(RosterDate.Year, RosterDate.Month, RosterDate.Day, endTime1.Hour, endTime1.Minute, 0)
            bNextDay = nextDay1
            sDepartment = department1
            sRole = role1

            Select Case i
                Case 1
                    tStart = New Date(RosterDate.Year, RosterDate.Month, RosterDate.Day, startTime2.Hour, startTime2.Minute, 0)
                    tEnd = New Date(RosterDate.Year, RosterDate.Month, RosterDate.Day, endTime2.Hour, endTime2.Minute, 0)
                    bNextDay = nextDay2
                    sDepartment = department2
                    sRole = role2
                Case 2
                    tStart = New Date(RosterDate.Year, RosterDate.Month, RosterDate.Day, startTime3.Hour, startTime3.Minute, 0)
                    tEnd = New Date(RosterDate.Year, RosterDate.Month, RosterDate.Day, endTime3.Hour, endTime3.Minute, 0)
                    bNextDay = nextDay3
                    sDepartment = department3
                    sRole = role3
                Case 3
                    tStart = New Date(RosterDate.Year, RosterDate.Month, RosterDate.Day, startTime4.Hour, startTime4.Minute, 0)
                    tEnd = New Date(RosterDate.Year, RosterDate.Month, RosterDate.Day, endTime4.Hour, endTime4.Minute, 0)
                    bNextDay = nextDay4
                    sDepartment = department4
                    sRole = role4
                Case 4
                    tStart = New Date(RosterDate.Year, RosterDate.Month, RosterDate.Day, startTime5.Hour, startTime5.Minute, 0)
                    tEnd = New Date(RosterDate.Year, RosterDate.Month, RosterDate.Day, endTime5.Hour, endTime5.Minute, 0)
                    bNextDay = nextDay5
                    sDepartment = department5
                    sRole = role5
            End Select

            ' A slot whose start and end share hour and minute counts as empty and is skipped. For
            ' example, 00:00 to 00:00 adds no split.
            If tStart.Hour = tEnd.Hour AndAlso tStart.Minute = tEnd.Minute Then Continue For

            ' Existing splits are cleared before the first non-empty split is added, so the
            ' non-empty splits replace the shift's current ones.
            If Not bSplitAdded Then
                shift.Splits.Clear()
            End If

            If tStart.ToString(CStr(LookupById(231084))) = CStr(LookupById(231118)) Then
                If tStart.Hour >= 24 Then
                    If Not bNextDay Then
                        tStart = tStart.AddDays(-1)
                    End If
                End If
            End If

            If tEnd.ToString(CStr(LookupById(231084))) = CStr(LookupById(231118)) Then
                ' When the formatted-text test above matches, an end hour of 0 without the
                ' next-day flag is moved forward one day. This puts 00:00 after the start instead
                ' of before it.
                If tEnd.Hour = 0 Then
                    If Not bNextDay Then
                        tEnd = tEnd.AddDays(1)
                    End If
                End If
            End If

            ' When WithinMidnightEnd reports true for the time and the next-day flag, the start
            ' (and below, the end) is moved one day forward.
            If _comodMain.WithinMidnightEnd(tStart, bNextDay) Then
                tStart = tStart.AddDays(1)
            End If

            If _comodMain.WithinMidnightEnd(tEnd, bNextDay) Then
                tEnd = tEnd.AddDays(1)
            End If

            split = New ObsaTo.Core.Timesheet.Split
            split.StartTime = tStart
            split.EndTime = tEnd
            ' An empty department falls back to the first department of the staff member chosen in
            ' the picker.
            split.Department = If(sDepartment = "", Global.RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, staffCode), sDepartment)
            split.Role = sRole
            ' Every added split sets the shift's staff code to the picker's staff code, so
            ' reassigning staff in the picker moves the whole shift.
            shift.StaffCode = staffCode
            shift.Splits.Add(split)
            bSplitAdded = True
        Next

        ' If every slot was empty, the old splits stay, and there is no refresh and no change
        ' flag.
        If bSplitAdded Then
            RefreshMe(True)
            mbChanged = True
        End If
    End Sub

    Public Sub CheckAcrBalancesForEmployee(ByVal StaffMember As clStaff.Entry)
        Dim pGroup As clGroups.clPayGroup
        Dim staffmembers As clSubmitted
        Dim empAccrual As modAccruals.EmployeeAccrual
        Dim iAccrualIDIndex As Integer, iEndOfAccrualsArray As Integer
        Dim sAcrName As List(Of String)
        Dim j As Integer, iRowIndex As Integer

        ' The label is cleared first, so each early exit below leaves no stale accrual text
        ' showing.
        lblAccruals.Text = ""

        pGroup = CType(_comodFiles.Groups.GetPayGroupAt(mtTimesheetStartDate), clGroups.clPayGroup)
        If _comodFiles.GarviDex.SiteDoesNotUseAccruals Then Exit Sub
        If Not pGroup.UsesAccruals() Then Exit Sub

        ' The current API timesheet is converted into submitted rows, so the employee's hours per
        ' accrual can be read from them.
        staffmembers = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(mtTimesheetStartDate, mTimesheetAPIv2_0, False, Nothing)

        If pGroup.AccrualsForGroup(StaffMember.PayGroup).Count <= 0 Then Exit Sub

        empAccrual = CType(modAccruals.GetAccrualsForIndividualEmployeeOnSpecificDate(AccrualStore, miDayIndexBase14, StaffMember, staffmembers, pGroup, mtTimesheetStartDate), modAccruals.EmployeeAccrual)
        If empAccrual.AccrualValues Is Nothing Then Exit Sub

        iEndOfAccrualsArray = empAccrual.AccrualValues.Count - 1
        For iAccrualIDIndex = 0 To iEndOfAccrualsArray
            ' Only accruals whose balance is below zero are considered.
            If Not (empAccrual.AccrualValues(iAccrualIDIndex) < 0) Then Continue For

            iRowIndex = staffmembers.Rows.IndexOf(StaffMember.Code)
            If iRowIndex = -1 Then Continue For

            ' The accrual name maps through the pay group to one or more linked names. The balance
            ' is reported only if the employee's row has positive hours against at least one of
            ' them.
            sAcrName = pGroup.AccrualLink(StaffMember.PayGroup, empAccrual.AccrualNames(iAccrualIDIndex))
            If sAcrName.Count <= 0 Then Continue For
            For j = 0 To sAcrName.Count - 1
                If Not (staffmembers.Rows(iRowIndex).AccrualValueInHours(sAcrName.Item(j)) > 0) Then Continue For

                If lblAccruals.Text <> "" Then
                    lblAccruals.Text &= CStr(LookupById(4824))
                End If

                If empAccrual.AccrualValues(iAccrualIDIndex) < 0 Then
                    lblAccruals.Text &= empAccrual.AccrualNames(iAccrualIDIndex) & " is " & Format(empAccrual.AccrualValues(iAccrualIDIndex), CStr(LookupById(4932)))
                End If
                ' Exit For stops the inner loop after the first matching link, so each negative
                ' accrual appears at most once.
                Exit For
            Next
        Next

        ' Once anything is listed, it is prefixed with the staff member's name, a header line and
        ' another looked-up leading text.
        If lblAccruals.Text <> "" Then
            lblAccruals.Text = StaffMember.FullName(False, True, False, False) & "'s Accrual Balance(s) are negative (may not be accurate) from: " & vbCrLf & lblAccruals.Text
            lblAccruals.Text = CStr(LookupById(622240)) & lblAccruals.Text
        End If

    End Sub

    Private Sub ValidateSplitDepartments(ByRef strip As RosterStripAPIv2_0)
        Dim shift As ObsaTo.Core.Timesheet.Shift
        Dim iSplit As Integer, iOther As Integer

        ' Does nothing unless end of day is done by department.
        If _comodFiles.GarviDex.EndOfDayByDepartment Then
            Dim departments As List(Of String) = _comodFiles.GarviDex.GetAllDepartmentNames()
            shift = CType(strip.ShiftRef, ObsaTo.Core.Timesheet.Shift)

            ' Walks backwards, so RemoveAt does not shift the indexes of splits still to be
            ' visited.
            For iSplit = shift.Splits.Count - 1 To 0 Step -1
                ' A split whose department is not among the site's departments is removed
                ' outright.
                If Not departments.Contains(shift.Splits(iSplit).Department) Then
                    shift.Splits.RemoveAt(iSplit)
                ElseIf Not msDepartmentFilter.Contains(shift.Splits(iSplit).Department) Then
                    For iOther = shift.Splits.Count - 1 To 0 Step -1
                        If TimesheetUtilsv2_0._Split.modAPISplit.OverlapMinutes(shift.Splits(iSplit), shift.Splits(iOther)) <> 0 Then
                            strip.Invalid(iOther) = (CStr(LookupById(622306)) & shift.Splits(iSplit).Department & CStr(LookupById(622348)))
                        Else
                            strip.Invalid(iOther) = ("")
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The day index is parsed from the strip name in the same way as in EditStaffShift, and
    ''' building the shift is left to BuildShifts.
    ''' </summary>
    Private Sub LoadShiftFromStrip(ByVal strip As Object, ByRef shift As ObsaTo.Core.Timesheet.Shift)
        Dim iDay As Integer = CInt(CType(strip, RosterStripAPIv2_0).Name.Split("_"c)(1))
        BuildShifts(iDay, shift)
    End Sub
End Class
End Namespace
