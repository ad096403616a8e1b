' Prepares collated timesheet rows for award calculation inside the Interpreter class, working on
' the shared _timesheet and _optAllowances state. RecalculateShiftSplits folds each shift's
' back-to-back splits that share department, job and role into one split, carrying over allowance
' inputs and manual column minutes. BuildCollatedRows gathers one row per staff code and fills a
' pay spread from the roster. For each eligible staff member it clears the pay minutes, fixes
' departments and calls PrepareShiftColumns, then clamps adjustments. When asked, it also runs
' ProcessCollatedRow and ApplyCalcRows, reporting progress through _progressChangedHandler.
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0._Adjustment

Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0

    Partial Public Class Interpreter

        ''' <summary>
        ''' Progress callback given a whole percentage from 0 to 100 while BuildCollatedRows runs;
        ''' when it is Nothing, no progress is reported.
        ''' </summary>
        Private _progressChangedHandler As ProgressChangedEventHandler

        ''' <summary>
        ''' Merging happens in place on _timesheet. An empty staffCode handles every staff member's
        ''' shifts. When teamWork is True, only splits with the same ReallocatedFrom are joined.
        ''' </summary>
        Private Sub RecalculateShiftSplits(ByVal teamWork As Boolean, Optional ByVal staffCode As String = "")
            Dim currentShift As Timesheet.Shift = Nothing

            For i As Integer = 0 To _timesheet.Days.Count - 1
                ' Days is looked up by date, so Days.Count is taken as the number of consecutive
                ' dates starting at StartDate.
                For j As Integer = 0 To _timesheet.Days(_timesheet.StartDate.AddDays(i)).Shifts.Count - 1
                    currentShift = _timesheet.Days(_timesheet.StartDate.AddDays(i)).Shifts(j)
                    If staffCode = "" OrElse staffCode = currentShift.StaffCode Then
                        ' Walking from the last split down to index 1 lets RemoveAt(r) drop a
                        ' split without shifting any index still to be visited. A chain also
                        ' collapses fully: 9-10, 10-11 and 11-12 first become 9-10 and 10-12, then
                        ' a single 9-12 split.
                        For r As Integer = currentShift.Splits.Count - 1 To 1 Step -1
                            ' IsOT and IsPH are reset on every split that is visited, whether or
                            ' not it is merged, so later award steps can set them again.
                            currentShift.Splits(r).IsOT = False
                            currentShift.Splits(r).IsPH = False
                            If Not teamWork OrElse currentShift.Splits(r - 1).ReallocatedFrom = currentShift.Splits(r).ReallocatedFrom Then
                                ' Splits are joined only when they touch exactly, with the earlier
                                ' split's EndTime equal to the later one's StartTime, and all
                                ' three assignment fields match.
                                If currentShift.Splits(r - 1).EndTime = currentShift.Splits(r).StartTime AndAlso
                                   currentShift.Splits(r - 1).Department = currentShift.Splits(r).Department AndAlso
                                   currentShift.Splits(r - 1).Job = currentShift.Splits(r).Job AndAlso
                                   currentShift.Splits(r - 1).Role = currentShift.Splits(r).Role Then

                                    Dim prevInputs As List(Of OptAllowance.Input) = currentShift.Splits(r - 1).Opt
                                    If prevInputs IsNot Nothing Then
                                        For k As Integer = 0 To prevInputs.Count - 1
                                            Dim optId As Long = prevInputs(k).OptId
                                            If _optAllowances.ContainsKey(optId) Then
                                                If _optAllowances(optId).Ptype = 0 Then
                                                    ' Val of a blank or non-numeric text gives 0, so an
                                                    ' unset input of a Ptype 0 allowance is filled with
                                                    ' its own split's length in minutes. For example, a
                                                    ' 9:00-10:00 split gets "60".
                                                    If Val(prevInputs(k).Val) = 0 Then
                                                        ' This runs before EndTime is extended at the next
                                                        ' step, so each input records the length of its
                                                        ' original split and not the merged one.
                                                        prevInputs(k).Val = CStr((currentShift.Splits(r - 1).EndTime - currentShift.Splits(r - 1).StartTime).TotalMinutes)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If

                                    ' The later split's blank Ptype 0 inputs get its own duration
                                    ' the same way. A 10:00-12:00 split would get "120".
                                    Dim nextInputs As List(Of OptAllowance.Input) = currentShift.Splits(r).Opt
                                    If nextInputs IsNot Nothing Then
                                        For k As Integer = 0 To nextInputs.Count - 1
                                            Dim optId As Long = nextInputs(k).OptId
                                            If _optAllowances.ContainsKey(optId) Then
                                                If _optAllowances(optId).Ptype = 0 Then
                                                    If Val(nextInputs(k).Val) = 0 Then
                                                        nextInputs(k).Val = CStr((currentShift.Splits(r).EndTime - currentShift.Splits(r).StartTime).TotalMinutes)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If

                                    ' The combined inputs are then stored on the surviving earlier
                                    ' split.
                                    AllowanceHelpers.AllowanceUtils.MergeInputs(prevInputs, nextInputs)
                                    currentShift.Splits(r - 1).Opt = prevInputs
                                    ' An empty input list is stored as Nothing, so a merged split
                                    ' with no allowances matches one that never had any.
                                    If currentShift.Splits(r - 1).Opt IsNot Nothing Then
                                        If currentShift.Splits(r - 1).Opt.Count = 0 Then
                                            currentShift.Splits(r - 1).Opt = Nothing
                                        End If
                                    End If

                                    ' The earlier split now spans both time ranges, and the later
                                    ' split is removed below.
                                    currentShift.Splits(r - 1).EndTime = currentShift.Splits(r).EndTime
                                    ' Only manual columns carry their minutes over. Calculated
                                    ' columns are left alone, since they are worked out again
                                    ' later. Nothing is added when the earlier split has no column
                                    ' entries.
                                    For col As Integer = 0 To _timesheet.PayGroups.Columns.Count - 1
                                        If _timesheet.PayGroups.Columns(col).IsManual Then
                                            If currentShift.Splits(r - 1).TSColumns.Count > 0 Then
                                                currentShift.Splits(r - 1).TSColumns(col).MinsNoSpanTimes1000 += currentShift.Splits(r).TSColumns(col).MinsNoSpanTimes1000
                                            End If
                                        End If
                                    Next
                                    currentShift.Splits.RemoveAt(r)
                                End If
                            End If
                        Next
                        ' The loop above stops at index 1, so the first split's flags are cleared
                        ' here. This also covers a shift that has only one split.
                        If currentShift.Splits.Count > 0 Then
                            currentShift.Splits(0).IsOT = False
                            currentShift.Splits(0).IsPH = False
                        End If
                    End If
                    currentShift = Nothing
                Next
            Next
        End Sub

        ''' <summary>
        ''' Returns True as soon as any adjustment for the staff code has a non-zero Adjust. It
        ''' returns False when the code has no entry or every adjustment is zero.
        ''' </summary>
        Private Function HasNonZeroAdjustments(ByVal staffCode As String) As Boolean
            Dim breaktheloop As Boolean

            If _timesheet.Adjustments.ContainsKey(staffCode) Then
                For j As Integer = 0 To _timesheet.Adjustments(staffCode).Count - 1
                    If _timesheet.Adjustments(staffCode)(j).Adjust <> 0 Then
                        breaktheloop = True
                        Exit For
                    End If
                Next
            End If
            Return breaktheloop
        End Function

        ''' <summary>
        ''' Returns the collated rows keyed by staff code. With an empty staffCode it covers the
        ''' whole timesheet; otherwise it covers only that staff member.
        ''' </summary>
        Private Function BuildCollatedRows(ByVal frm As Form, ByVal spreadMode As String, ByVal startDate As Date, ByVal sourceTimesheet As Timesheet, ByVal rosterData As Roster, ByVal applyAward As Boolean, ByVal eightFourTwoWeek As EightFourTwoWeekBaseTS, ByVal firstOption As Boolean, ByVal secondOption As Boolean, ByVal award As CustomisedAward, Optional ByVal staffCode As String = "") As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
            Dim rows As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
            Dim dept As String
            Dim spread As modAPIAwardPaySpreadv2_0.PaySpread

            If staffCode = "" Then
                rows = modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(_timesheet)
                For i As Integer = 0 To _timesheet.Staff.Count - 1
                    ' Staff with no row of their own are added as empty rows so they can still be
                    ' paid. This needs three things: they were not terminated before startDate,
                    ' they have a pay group, and that group uses fixed hours or they have a
                    ' non-zero adjustment.
                    If Not rows.ContainsKey(_timesheet.Staff(i).Code) AndAlso Not modAPIStaffListItem.WasTerminatedBefore(_timesheet.Staff(i), startDate) Then
                        Dim staffGroup As Group = modAPIStaffListItem.GetPayGroup(_timesheet.Staff(i), _timesheet.PayGroups)
                        If staffGroup IsNot Nothing Then
                            If modAPIPayGroupv2_0.UsesFixedHours(staffGroup) OrElse HasNonZeroAdjustments(_timesheet.Staff(i).Code) Then
                                Dim newRow As New modAPIAwardCollatedRowv2_0.CollatedTimesheetRow(Nothing)
                                newRow.StaffCode = _timesheet.Staff(i).Code
                                rows(_timesheet.Staff(i).Code) = newRow
                            End If
                        End If
                    End If
                Next
            Else
                ' With a staff code given, the result holds exactly one entry, built only for that
                ' staff member.
                rows = New Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)()
                rows(staffCode) = modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRow(_timesheet, staffCode)
            End If

            dept = ""
            spread = New modAPIAwardPaySpreadv2_0.PaySpread()
            ' The two message-text modes use the general Fill. Every other spread mode uses
            ' FillForNoEndOfDayByDept. Both are limited to staffCode when it is given.
            If (New List(Of String) From {WelroDex.StringResources2.StringTable.GetMessageText(1013386), WelroDex.StringResources2.StringTable.GetMessageText(1013406)}).Contains(spreadMode) Then
                spread.Fill(GetGarviDexSettings(), spreadMode, startDate, rosterData, _timesheet, _timesheet.Staff, staffCode)
            Else
                spread.FillForNoEndOfDayByDept(GetGarviDexSettings(), startDate, rosterData, _timesheet, staffCode)
            End If

            ' Only the rows are changed inside this loop, never the dictionary itself, so looking
            ' up keys by position stays stable.
            For i As Integer = 0 To rows.Keys.Count - 1
                Dim row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = rows(rows.Keys.ElementAtOrDefault(i))
                Dim payGroup As Group = Nothing
                Dim staffIndex As Integer = modAPIStaffv2_0.IndexOf(_timesheet.Staff, row.StaffCode, True)
                Dim adjustments As List(Of Timesheet.Adjustment)
                Dim percent As Integer
                Dim staff As StaffListItem

                ' A staff code that is not found in _timesheet.Staff skips department and award
                ' processing. It still goes through adjustment clamping and progress reporting.
                If staffIndex <> -1 Then
                    staff = _timesheet.Staff(staffIndex)
                    payGroup = modAPIStaffListItem.GetPayGroup(staff, _timesheet.PayGroups)
                    dept = modAPIStaffListItem.GetDefaultDepartment(staff, spreadMode, GetGarviDexSettings())
                    If Not modAPIStaffListItem.WasTerminatedBefore(staff, startDate) Then
                        ' Pay columns are rebuilt only for staff with at least one paid split or a
                        ' fixed-hours pay group. The order matters: clear, fix departments, then
                        ' prepare the columns.
                        If row.HasAtLeastOnePaidSplit() OrElse (payGroup IsNot Nothing AndAlso modAPIPayGroupv2_0.UsesFixedHours(payGroup)) Then
                            For col As Integer = 0 To _timesheet.PayGroups.Columns.Count - 1
                                row.ClearPayMinutes(col, -1, True, _timesheet.PayGroups.Columns(col).IsManual)
                            Next
                            row.FixInvalidDepartments(GetGarviDexSettings(), staff, spreadMode, _isPayroll)
                            PrepareShiftColumns(frm, spreadMode, staff, payGroup, row, startDate, sourceTimesheet, spread, eightFourTwoWeek, firstOption, secondOption, dept)
                        End If
                    End If
                End If

                ' The list holds the timesheet's own adjustments when the staff member has any;
                ' otherwise it is an empty list.
                adjustments = New List(Of Timesheet.Adjustment)()
                If _timesheet.Adjustments.ContainsKey(row.StaffCode) Then
                    adjustments = _timesheet.Adjustments(row.StaffCode)
                End If

                ' The adjustment hours are zeroed in any column where they would push that
                ' column's total below zero. For example, 120 split minutes with an adjustment
                ' worth -180 resets the adjustment to 0.
                For col As Integer = 0 To _timesheet.PayGroups.Columns.Count - 1
                    If row.GetSplitColumnMinutes(col) + modAPIAdjustment.Hours(adjustments, col) < 0 Then
                        modAPIAdjustment.Hours(adjustments, col) = 0
                    End If
                Next

                ' With applyAward, the first report covers 0-50 percent and the second 50-100. For
                ' example, with 4 rows the first row reports CInt(12.5), which is 12, and then
                ' CInt(62.5), which is 62. With no rows, the loop never runs, so there is no
                ' division by zero.
                percent = CInt((i + 1) / (rows.Count * If(applyAward, 2, 1)) * 100)
                If percent > 100 Then
                    percent = 100
                End If
                ' The field is copied to a local first, so the null check and the call use the
                ' same delegate even if the field is changed in between.
                Dim handler As ProgressChangedEventHandler = _progressChangedHandler
                If handler IsNot Nothing Then
                    handler.Invoke(percent)
                End If

                ' Award processing runs only for staff found in the staff list. ProcessCollatedRow
                ' always runs before ApplyCalcRows for the same row.
                If applyAward Then
                    If staffIndex <> -1 Then
                        ProcessCollatedRow(_timesheet.Staff(staffIndex), payGroup, adjustments, startDate, row, dept, award)
                        ApplyCalcRows(_timesheet.Staff(staffIndex), payGroup, row, award)
                    End If
                    percent = CInt((rows.Count + i + 1) / (rows.Count * 2) * 100)
                    If percent > 100 Then
                        percent = 100
                    End If
                    Dim secondHandler As ProgressChangedEventHandler = _progressChangedHandler
                    If secondHandler IsNot Nothing Then
                        secondHandler.Invoke(percent)
                    End If
                End If
            Next

            Return rows
        End Function

        ''' <summary>
        ''' Fills award results into the row's pay columns, then blanks any optional columns the
        ''' staff member is not allowed.
        ''' </summary>
        Private Sub PrepareShiftColumns(ByVal frm As Form, ByVal spreadMode As String, ByVal staff As StaffListItem, ByVal payGroup As Group, ByRef row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal startDate As Date, ByVal sourceTimesheet As Timesheet, ByVal spread As modAPIAwardPaySpreadv2_0.PaySpread, ByVal eightFourTwoWeek As EightFourTwoWeekBaseTS, ByVal firstOption As Boolean, ByVal secondOption As Boolean, ByVal dept As String)
            If payGroup IsNot Nothing Then
                ' Builds one PHParts list per day for the 14 days from startDate, each passed
                ' through _comodMain.Clone, and hands them to ProcessAwardRows. Every one of those
                ' 14 dates must exist in _timesheet.Days.
                Dim phParts As New List(Of List(Of Timesheet.PHPart))()
                For d As Integer = 0 To 13
                    phParts.Add(_comodMain.Clone(Of List(Of Timesheet.PHPart))(_timesheet.Days(startDate.AddDays(d)).PHParts))
                Next
                ProcessAwardRows(frm, spreadMode, staff, row, payGroup, startDate, phParts, dept, sourceTimesheet, spread, eightFourTwoWeek, firstOption, secondOption)
            End If

            ' This runs even without a pay group. Any optional column whose name is in
            ' staff.NotAllowed is replaced with a new empty Column on every split of each of the
            ' row's 14 days that has a shift.
            For col As Integer = 0 To _timesheet.PayGroups.Columns.Count - 1
                If _timesheet.PayGroups.Columns(col).IsOpt Then
                    If staff.NotAllowed.Contains(_timesheet.PayGroups.Columns(col).Name) Then
                        For d As Integer = 0 To 13
                            If row.Days(d).Shift IsNot Nothing Then
                                For s As Integer = 0 To row.Days(d).Shift.Splits.Count - 1
                                    row.Days(d).Shift.Splits(s).TSColumns(col) = New Timesheet.Column()
                                Next
                            End If
                        Next
                    End If
                End If
            Next
        End Sub

    End Class

End Module
End Namespace
