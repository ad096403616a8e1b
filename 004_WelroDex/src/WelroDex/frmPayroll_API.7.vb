' Copies one staff member's paid splits from a source timesheet into a new timesheet across a
' 14-day span. Each copied split is tagged with the source day group ID so a later run can strip
' it again, and the staff member's shift is removed from the source day. BuildPayrollSummary
' temporarily changes the starting week day index and the loaded pay groups, then restores both
' before returning. Once the splits are in place it clears and re-allocates the pay minutes for
' the collated row. The remaining helpers repaint progress and load one staff record.
Imports ObsaTo


Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

#Region "Payroll_API Form Events and Functions"
#Region "Form Events and Functions"

    ''' <summary>
    ''' Returns one looked-up message plus the formatted date for every overlapping pair of source
    ''' and target splits, or an empty string when none overlap. iRow selects the source row in
    ''' listAPICollated, and dicAPICollated is updated in place when a target row has to be created.
    ''' </summary>
    Private Function BuildPayrollSummary(ByVal objStaffList As Core.StaffList, ByVal dateCanonicalDate As Date, ByVal dayGroupID As String, ByRef objTS As Core.Timesheet, ByRef listAPICollated As List(Of AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow), ByVal iRow As Integer, ByVal sTS_CreatedForMonthOf As String, ByRef objNewTS As Core.Timesheet, ByRef dicAPICollated As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow), ByVal month As String, ByVal EmployeeName As String, ByVal SiteName As String, ByVal DepartmentName As String, ByVal blUseCalculatedMinutes As Boolean, ByVal StartWkDayIndex As Integer) As String

        Dim returnCal As String
        returnCal = ""
        Dim PayGroupObj As Core.PayGroup
        Dim staffCodeOnRow As String
        Dim dateCal As Date
        Dim CollatedTimesheetRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = Nothing
        Dim listAPISplitsMerged As List(Of Core.Timesheet.Split)
        Dim listAPISplitsMerged2 As List(Of Core.Timesheet.Split)
        Dim splitIdx As Integer
        Dim iSplit As Integer
        Dim splitIdx2 As Integer
        Dim collationSplitIdx As Integer
        Dim newSplit As Core.Timesheet.Split
        Dim newShift As Core.Timesheet.Shift
        Dim newDayShift As Core.Timesheet.Shift
        Dim dayShift As Core.Timesheet.Shift
        Dim newStaffCodeDay As Integer
        Dim iCol As Integer
        Dim iColCount As Integer
        Dim index As Integer
        Dim x As Integer
        Dim splitDuration As TimeSpan

        Dim objDefaultStartWkDayIndex As Integer

        ' The current index is saved so it can be put back at the end. StartWkDayIndex is
        ' one-based, so 3 sets index 2, and 0 or less leaves the setting unchanged.
        objDefaultStartWkDayIndex = _comodFiles.GarviDex.StartingWeekDayIndex
        If StartWkDayIndex > 0 Then
            _comodFiles.GarviDex.StartingWeekDayIndex = StartWkDayIndex - 1
        End If
        _comodSerialise.CentralisedReadPayGroups(DepartmentName)
        PayGroupObj = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(_comodFiles.Groups.GetPayGroupAt(dateCanonicalDate))

        staffCodeOnRow = listAPICollated(iRow).StaffCode
        objNewTS.PayGroups = _comodMain.Clone(Of Core.PayGroup)(PayGroupObj)

        CollatedTimesheetRow = Nothing
        ' TryGetValue leaves CollatedTimesheetRow as Nothing when the staff code has no target row
        ' yet.
        dicAPICollated.TryGetValue(staffCodeOnRow, CollatedTimesheetRow)
        If CollatedTimesheetRow IsNot Nothing Then
            ' Strips splits copied by an earlier run for the same dayGroupID, so repeating the
            ' call does not duplicate them.
            Call RemoveReallocatedSplits(dayGroupID, CollatedTimesheetRow)
        End If

        '##########################################################################################
        'BEGIN PAID SHIFTS
        '##########################################################################################
        For iDayIndex As Integer = 0 To 13

            dateCal = dateCanonicalDate.AddDays(iDayIndex)
            ' Source splits are merged against objTS's columns and target splits against
            ' objNewTS's columns, because the two timesheets may hold different pay groups.
            listAPISplitsMerged = listAPICollated(iRow).Days(iDayIndex).GetMergedSplits(objTS.PayGroups.Columns)
            listAPISplitsMerged2 = New List(Of Core.Timesheet.Split)
            If CollatedTimesheetRow IsNot Nothing Then
                listAPISplitsMerged2 = CollatedTimesheetRow.Days(iDayIndex).GetMergedSplits(objNewTS.PayGroups.Columns)
            End If

            splitIdx = listAPISplitsMerged.Count - 1
            For iSplit = 0 To splitIdx

                splitIdx2 = listAPISplitsMerged2.Count - 1
                For collationSplitIdx = 0 To splitIdx2
                    ' Any positive overlap adds a message but does not stop the copy, so the
                    ' overlapping split is still added below.
                    If TimesheetUtilsv2_0._Split.modAPISplit.OverlapMinutes(listAPISplitsMerged2(collationSplitIdx), listAPISplitsMerged(iSplit)) > 0 Then
                        returnCal = returnCal & CStr(LookupString(4824)) & Format(dateCanonicalDate.AddDays(iDayIndex), CStr(LookupString(22826)))
                    End If
                Next

                newSplit = _comodMain.Clone(Of Core.Timesheet.Split)(listAPISplitsMerged(iSplit))
                ' This tag is what RemoveReallocatedSplits matches on.
                newSplit.ReallocatedFrom = dayGroupID

                ' The first split for a staff member with no target row creates a shift, builds
                ' the collated row from objNewTS and stores it in the dictionary. Every later
                ' split then goes through one of the other two branches.
                If CollatedTimesheetRow Is Nothing Then
                    newShift = New Core.Timesheet.Shift
                    newShift.StaffCode = staffCodeOnRow
                    newShift.Splits.Add(newSplit)
                    objNewTS.Days(dateCal).Shifts.Add(newShift)
                    CollatedTimesheetRow = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRow(objNewTS, staffCodeOnRow)
                    dicAPICollated(staffCodeOnRow) = CollatedTimesheetRow
                ElseIf CollatedTimesheetRow.Days(iDayIndex).Shift IsNot Nothing Then
                    CollatedTimesheetRow.Days(iDayIndex).Shift.Splits.Add(newSplit)
                Else
                    ' The row exists but has no shift on this day, so a new shift is linked into
                    ' both the timesheet day and the row.
                    newDayShift = New Core.Timesheet.Shift
                    newDayShift.StaffCode = staffCodeOnRow
                    newDayShift.Splits.Add(newSplit)
                    objNewTS.Days(dateCal).Shifts.Add(newDayShift)
                    CollatedTimesheetRow.Days(iDayIndex).Shift = newDayShift
                End If
            Next

            ' After the day's splits are copied, the staff member's shift is removed from the
            ' source day. A result of -1 means there is no shift to remove.
            newStaffCodeDay = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(objTS.Days(dateCal), staffCodeOnRow)
            If newStaffCodeDay <> -1 Then
                objTS.Days(dateCal).Shifts.RemoveAt(newStaffCodeDay)
            End If
        Next

        If CollatedTimesheetRow IsNot Nothing Then
            ' Pay minutes are only re-allocated when the staff code is found in objStaffList.
            If GetStaffIndex(objStaffList, staffCodeOnRow, True) <> -1 Then

                iColCount = objNewTS.PayGroups.Columns.Count - 1
                For iCol = 0 To iColCount
                    ' Manual columns keep their entered minutes, and calculated columns are
                    ' cleared so the allocation below starts from zero.
                    If Not objNewTS.PayGroups.Columns(iCol).IsManual Then
                        CollatedTimesheetRow.ClearPayMinutes(iCol, -1, False, False)
                    End If
                Next

                ' remove empty splits
                For index = 0 To 13
                    dayShift = CollatedTimesheetRow.Days(index).Shift
                    If dayShift IsNot Nothing Then
                        ' The loop runs backwards so that RemoveAt does not shift the splits still
                        ' to be checked.
                        For x = dayShift.Splits.Count - 1 To 0 Step -1
                            splitDuration = dayShift.Splits(x).EndTime - dayShift.Splits(x).StartTime
                            If splitDuration.TotalMinutes = 0 Then
                                ' A split is dropped only when it has both zero duration and zero
                                ' column minutes.
                                If TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(dayShift.Splits(x)) = 0.0F Then
                                    dayShift.Splits.RemoveAt(x)
                                End If
                            End If
                        Next
                    End If
                    dayShift = Nothing
                Next

                Dim objInterpreter As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(objNewTS)
                ' True when calculated minutes are requested or the location is not set to
                ' fortnightly timesheets. The value is passed both to the base-timesheet lookup
                ' and to the allocation.
                Dim blFortnightly As Boolean = blUseCalculatedMinutes OrElse Not _comodFiles.GarviDex.FortnightlyTimesheet
                Dim objBaseTS As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS
                Dim objCustomisedAward As Core.CustomisedAward

                Call TimesheetUtilsv2_0.modAPITimesheetv2_0.GetLastTimesheet(_comodMain.BridaToAPIv2_0, sTS_CreatedForMonthOf, dateCanonicalDate, Not blFortnightly, "")
                ' Builds the base timesheet for this staff member only, spanning dateCanonicalDate
                ' to the new timesheet's end date.
                objBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, dateCanonicalDate, objNewTS.EndDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, sTS_CreatedForMonthOf, blFortnightly, objNewTS.PayGroups, "", staffCodeOnRow)
                objCustomisedAward = CType(ApplyCustomisedAward(objNewTS, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), Core.CustomisedAward)
                ' Allocates the row's paid shifts into pay minutes using the base timesheet and
                ' the customised award applied to objNewTS.
                objInterpreter.AllocatePaidShiftsToPayMinutesForRow(Me, sTS_CreatedForMonthOf, objStaffList, CollatedTimesheetRow, dateCanonicalDate, True, Nothing, Nothing, objBaseTS, blFortnightly, objCustomisedAward, True, False)
            End If
        End If

        _comodSerialise.CentralisedReadPayGroups("")
        ' Restores the index saved at the start, so later callers see the original setting.
        _comodFiles.GarviDex.StartingWeekDayIndex = objDefaultStartWkDayIndex

        Return returnCal

    End Function

    ''' <summary>
    ''' Walks all 14 days and removes, newest index first, every split whose ReallocatedFrom equals
    ''' the given ID. Days without a shift are skipped.
    ''' </summary>
    Private Sub RemoveReallocatedSplits(ByVal sReallocatedFrom As String, ByRef objCollatedRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)

        Dim iDay As Integer
        Dim iSplit As Integer

        For iDay = 0 To 13
            If objCollatedRow.Days(iDay).Shift IsNot Nothing Then
                For iSplit = objCollatedRow.Days(iDay).Shift.Splits.Count - 1 To 0 Step -1
                    If objCollatedRow.Days(iDay).Shift.Splits(iSplit).ReallocatedFrom = sReallocatedFrom Then
                        objCollatedRow.Days(iDay).Shift.Splits.RemoveAt(iSplit)
                    End If
                Next
            End If
        Next

    End Sub

    Private Sub UpdateProgress(ByVal sMessage As String, ByVal iValue As Integer)

        ' The label text wraps the message between two looked-up strings.
        CType(GetLblProcess(Me), Label).Text = CStr(LookupString(362406)) & sMessage & CStr(LookupString(24932))
        ' ProgressBar.Value throws if iValue lies outside the bar's Minimum to Maximum range.
        pbrProgress.Value = iValue
        CType(GetLblProcess(Me), Label).Refresh()
        pbrProgress.Refresh()
        ' The explicit refreshes repaint the form at once while a long operation holds the UI
        ' thread.
        Me.Refresh()

    End Sub

#End Region

#End Region


    Private Sub ReadStaffMember(ByVal StaffCode As String, ByRef cTSRow As clStaff, ByRef objStaffList As Core.StaffList, Optional ByVal ShowDebug As Boolean = False)

        ' Reads the staff record into objStaffList, and the next line replaces cTSRow with the
        ' printing conversion of that list.
        Call _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, StaffCode, cTSRow, Nothing, objStaffList, False, False, False, False, True, False, True, Nothing, ShowDebug)
        cTSRow = CType(ConvertStaffForPrinting(objStaffList), clStaff)

    End Sub
End Class
End Namespace
