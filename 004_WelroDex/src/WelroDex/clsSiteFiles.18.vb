' Converts a version-0 submitted timesheet (clSubmitted) into a Core Timesheet covering StartDate
' to EndDate. It walks each v0 row to copy adjustments and to build one shift per staff row per
' day from that day's paid splits, scaling money and minutes into integer units. It then copies
' daily sales and the per-day confirmations, notes, bookmarks, flags and public holiday parts.
' Finally it copies legacy columns into the input's pay groups when they have none, converts the
' pay groups, and resolves staff through the old-to-new staff code mapping.
Namespace WelroDex
Partial Public Class clsSiteFiles

    ''' <summary>
    ''' Passed with the v0 staff to _ConvertV0StafflistToV2; this file only reads it.
    ''' </summary>
    Dim MySite_clStaff As clStaffExt

    ''' <summary>
    ''' Each v0 row's Days, GetDayPHParts, DayIsConfirmed, DayIsLocked and DayNotes are indexed by
    ''' day offset from StartDate up to DayCount - 1, so they need at least that many entries.
    ''' </summary>
    Public Function _ConvertV0TimeSheetsToV2(v0Submitted As clSubmitted, StartDate As Date, EndDate As Date, StaffList As ObsaTo.Core.StaffList) As ObsaTo.Core.Timesheet

        Dim newTS As ObsaTo.Core.Timesheet
        newTS = New ObsaTo.Core.Timesheet(StartDate, EndDate)

        ' Assigned before filling so the Exit Function in the staff fallback still returns the
        ' populated timesheet.
        _ConvertV0TimeSheetsToV2 = newTS

        'assign values that do not need to be converted
        newTS.AccrualsProcessed = v0Submitted.AccrualsProcessed
        newTS.IsSubmitted = v0Submitted.IsSubmitted
        newTS.AllowancesSavedAtLeastOnce = v0Submitted.AllowancesSavedAtLeastOnce
        newTS.AllReallocatedToAnotherStore = v0Submitted.AllReallocatedToAnotherStore

        'count days
        Dim DayCount As Integer = CInt(EndDate.Subtract(StartDate).TotalDays + 1)
        ' Each entry starts at 1 and gains one for every shift added on that day.
        Dim MinsWorkedOnEachDay(DayCount - 1) As Long
        For i As Integer = 0 To DayCount - 1 Step +1
            MinsWorkedOnEachDay(i) = 1
        Next

        'do rows
        For i As Integer = 0 To v0Submitted.Rows.Count - 1 Step +1

            'adjustments
            For adjIndex As Integer = 0 To v0Submitted.Rows(i).rawAdjustments.Count - 1 Step +1
                Dim adjValue As Single = v0Submitted.Rows(i).rawAdjustments(adjIndex)
                If adjValue <> 0 Then
                    Dim newAdj As New ObsaTo.Core.Timesheet.Adjustment
                    newAdj.Adjust = adjValue
                    newAdj.Index = adjIndex
                    ' Adjustments are keyed by the converted staff id, and adjIndex keeps each
                    ' value's position in the row; zero values are skipped entirely.
                    Dim adjStaffCode As String = GetStaffIDFromOldCode(v0Submitted.Rows(i).StaffCode)
                    newTS.Adjustments(adjStaffCode).Add(newAdj)
                End If
            Next

            'shifts
            For j As Integer = 0 To DayCount - 1 Step +1

                Dim dayDate As Date = StartDate.AddDays(j)
                ' Looked up by date, so all day-level data for offset j lands on StartDate plus j
                ' days.
                Dim tsDay As ObsaTo.Core.Timesheet.Day = newTS.Days(dayDate)

                ' Days with no paid splits produce no shift for this row.
                If v0Submitted.Rows(i).Days(j).PaidSplits.Count > 0 Then

                    Dim shift_ids As Long = 1 'iterator
                    Dim newShift As New ObsaTo.Core.Timesheet.Shift
                    ' A single shift per row per day holds every paid split of that day.
                    newShift.StaffCode = GetStaffIDFromOldCode(v0Submitted.Rows(i).StaffCode)

                    For k As Integer = 0 To v0Submitted.Rows(i).Days(j).PaidSplits.Count - 1 Step +1

                        Dim newSplit As New ObsaTo.Core.Timesheet.Split

                        With v0Submitted.Rows(i).Days(j).PaidSplits(k)
                            newSplit.Job = .AllowanceName
                            newSplit.Department = .Department
                            ' Times are turned into full dates anchored on the day being
                            ' converted.
                            newSplit.EndTime = .Span.EndTime.ToDate(dayDate, False)
                            newSplit.IsOT = .IsOT
                            newSplit.IsPH = .IsPH
                            newSplit.ReallocatedFrom = .ReallocatedFrom
                            newSplit.Role = .RoleType
                            ' When the v0 split has a job but no role type, the allowance name
                            ' doubles as the role.
                            If newSplit.Role = "" AndAlso newSplit.Job <> "" Then
                                newSplit.Role = .AllowanceName
                            End If
                            newSplit.StartTime = .Span.StartTime.ToDate(dayDate, False)

                            For l As Integer = 0 To .rawTSColumns.Count - 1 Step +1

                                Dim tsCol As clSubmitted.clTSCol
                                tsCol = .rawTSColumns(l)

                                ' Only columns carrying some value or span are written; the rest
                                ' keep the new split's defaults, and index l keeps columns aligned
                                ' with the v0 order.
                                If tsCol.rawBeforeBonus <> 0 OrElse tsCol.rawBonus <> 0 OrElse tsCol.rawMinsNoSpan <> 0 OrElse tsCol.rawMinutes <> 0 OrElse (tsCol.rawSpans IsNot Nothing AndAlso tsCol.rawSpans.Count > 0) Then

                                    ' Dollar amounts become thousandths of a cent: 12.34 times
                                    ' 100000 gives 1234000, which is 1234 cents times 1000.
                                    newSplit.TSColumns(l).BeforeBonusCentsTimes1000 = CLng(tsCol.rawBeforeBonus * 100000)
                                    newSplit.TSColumns(l).BonusCentsTimes1000 = CLng(tsCol.rawBonus * 100000)
                                    ' Minutes with and without spans are merged into one count in
                                    ' thousandths: 30 plus 7.5 gives 37500.
                                    newSplit.TSColumns(l).MinsNoSpanTimes1000 = CLng((tsCol.rawMinsNoSpan + tsCol.rawMinutes) * 1000)

                                    If tsCol.rawSpans IsNot Nothing Then
                                        For n As Integer = 0 To tsCol.rawSpans.Count - 1 Step +1
                                            Dim specCol As ObsaTo.Core.Timesheet.Column.Span
                                            specCol = New ObsaTo.Core.Timesheet.Column.Span
                                            specCol.StartTime = tsCol.rawSpans(n).StartTime.ToDate(dayDate, False)
                                            specCol.EndTime = tsCol.rawSpans(n).EndTime.ToDate(dayDate, False)
                                            newSplit.TSColumns(l).Spans.Add(specCol)
                                        Next
                                    End If

                                End If

                            Next
                        End With

                        shift_ids += 1
                        newShift.Splits.Add(newSplit)

                    Next

                    ' Each paid split adds one split, so a day reaching here always has at least
                    ' one.
                    If newShift.Splits.Count > 0 Then
                        MinsWorkedOnEachDay(j) += 1
                        tsDay.Shifts.Add(newShift)
                    End If

                End If

            Next

        Next

        'daily sales
        For i As Integer = 0 To v0Submitted.rawDailySales.Count - 1 Step +1
            ' The sales entry's Day is an offset from StartDate, so Day 2 maps to StartDate plus
            ' two days.
            Dim salesDate As Date = StartDate.AddDays(v0Submitted.rawDailySales(i).Day)
            newTS.Days(salesDate).DepartmentInfo(v0Submitted.rawDailySales(i).Department).ActualSales = v0Submitted.rawDailySales(i).ActualSales
        Next

        'do days
        Dim getMinsPerDay As List(Of List(Of clPeriod)) = v0Submitted.GetDayPHParts
        ' getMinsPerDay is indexed by day offset, one list of public holiday periods per day.
        For i As Integer = 0 To DayCount - 1 Step +1

            Dim dayDate As Date = StartDate.AddDays(i)
            Dim tsDay As ObsaTo.Core.Timesheet.Day = newTS.Days(dayDate)

            'department confirmations
            If v0Submitted.rawDeptsConfirmed IsNot Nothing AndAlso v0Submitted.rawDeptsConfirmed.Count > i Then
                ' The guard above skips days beyond the end of the list, leaving those departments
                ' unconfirmed; notes and bookmarks below follow the same rule.
                For d As Integer = 0 To v0Submitted.rawDeptsConfirmed(i).Count - 1 Step +1
                    tsDay.DepartmentInfo(v0Submitted.rawDeptsConfirmed(i)(d)).IsConfirmed = True
                Next
            End If

            'department notes
            If v0Submitted.rawDeptNotes IsNot Nothing AndAlso v0Submitted.rawDeptNotes.Count > i Then
                For d As Integer = 0 To v0Submitted.rawDeptNotes(i).Count - 1 Step +1
                    tsDay.DepartmentInfo(v0Submitted.rawDeptNotes(i)(d).Department).Notes = v0Submitted.rawDeptNotes(i)(d).Notes
                Next
            End If

            'bookmarks
            If v0Submitted.rawBookmarks IsNot Nothing AndAlso v0Submitted.rawBookmarks.Count > i Then
                For bm As Integer = 0 To v0Submitted.rawBookmarks(i).Count - 1 Step +1
                    tsDay.DepartmentInfo(v0Submitted.rawBookmarks(i)(bm).Department).Bookmark.StaffCode = v0Submitted.rawBookmarks(i)(bm).StaffCode
                Next
            End If

            tsDay.IsConfirmed = v0Submitted.DayIsConfirmed(i)
            tsDay.IsLocked = v0Submitted.DayIsLocked(i)
            ' The department key "" holds the notes for the whole day rather than one department.
            tsDay.DepartmentInfo("").Notes = v0Submitted.DayNotes(i)

            'public holiday parts
            For p As Integer = 0 To getMinsPerDay(i).Count - 1 Step +1
                Dim newPart As New ObsaTo.Core.Timesheet.PHPart
                newPart.StartDate = getMinsPerDay(i)(p).StartTime.ToDate(dayDate, False)
                newPart.EndDate = getMinsPerDay(i)(p).EndTime.ToDate(dayDate, False)
                tsDay.PHParts.Add(newPart)
            Next

        Next

        ' Overrides the IsSubmitted value copied from the v0 timesheet earlier, so every converted
        ' timesheet ends up submitted.
        newTS.IsSubmitted = True

        'do columns
        If v0Submitted.PayGroups.Columns.Count = 0 Then
            ' Legacy columns are copied only when the pay groups have none, renaming fields such
            ' as UseInBudgetCalcs to InBudget and Multiplier to Mult.
            If v0Submitted.Columns.Count <> 0 Then
                For i As Integer = 0 To v0Submitted.Columns.Count - 1 Step 1
                    Dim newCol As New clGroups.clColumn
                    With v0Submitted.Columns(i)
                        newCol.AddPCToCol = .AddPCToCol
                        newCol.Alias = .Alias
                        newCol.ExclFromHrsPaid = .ExclFromHrsPaid
                        newCol.InBudget = .UseInBudgetCalcs
                        newCol.InclInHrsTot = .InclInHrsTot
                        newCol.IsLeave = .isLeave
                        newCol.IsManual = .IsManual
                        newCol.IsOpt = .IsOpt
                        newCol.LMFixRate = .LMFixRate
                        newCol.MaxHrs = .MaxHrs
                        newCol.MaxIsPerPay = .MaxIsPerPay
                        newCol.MinHrs = .MinHrs
                        newCol.MinIsPerPay = .MinIsPerPay
                        newCol.Mult = .Multiplier
                        newCol.Name = .Name
                        newCol.NegForPayroll = .NegateForPayroll
                        newCol.NoCasLoad = .NoCasLoad
                        newCol.PayrollCode = .PayrollCode
                        newCol.PCToAdd = .PCToAdd
                        newCol.WLPayrollOnly = .WLPayrollOnly
                        newCol.RoundUp = .RoundUp
                        newCol.UseAltRate = .UseAltRate
                        newCol.AltBaseRate = .AltBaseRate
                    End With
                    ' Adds to the input's own pay groups, so the caller's object changes and a
                    ' later call finds columns present; this must precede the pay-group conversion
                    ' so the copied columns reach newTS.PayGroups.
                    v0Submitted.PayGroups.Columns.Add(newCol)
                Next
            End If
        End If

        'get information about pay groups
        newTS.PayGroups = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(v0Submitted.PayGroups) 'uses same basic classes...
        newTS.CustomisedAward = v0Submitted.CustomisedAward
        newTS.SoftwareVersion = v0Submitted.SoftwareVersion

        'do staff
        Dim convStaffList As ObsaTo.Core.StaffList
        convStaffList = _ConvertV0StafflistToV2(v0Submitted.Staff, MySite_clStaff)
        ' When no staff convert, every member of the site staff list is added and the function
        ' returns at once.
        If convStaffList.Items.Count = 0 Then
            convStaffList = Site_Stafflist()
            For i As Integer = 0 To convStaffList.Items.Count - 1 Step +1
                newTS.Staff.Add(convStaffList.Items(i))
            Next
            Exit Function
        End If

        ' Otherwise only v0 staff with a non-empty code and a match on the converted code are
        ' added, in v0 order; if several converted items match, the last one wins.
        For i As Integer = 0 To v0Submitted.Staff.Count - 1 Step +1
            If v0Submitted.Staff(i).Code <> "" Then
                Dim foundItem As ObsaTo.Core.StaffListItem = Nothing
                For j As Integer = 0 To convStaffList.Items.Count - 1 Step +1
                    If convStaffList.Items(j).Code = GetStaffIDFromOldCode(v0Submitted.Staff(i).Code) Then
                        foundItem = convStaffList.Items(j)
                    End If
                Next
                If foundItem IsNot Nothing Then
                    newTS.Staff.Add(foundItem)
                End If
            End If
        Next

    End Function

End Class
End Namespace
