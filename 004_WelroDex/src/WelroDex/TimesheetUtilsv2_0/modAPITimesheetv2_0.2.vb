' Flattens a core timesheet object into the clSubmitted structure used for printing. Staff, pay
' groups, columns and flags are copied first, then fourteen dates from the start date are walked.
' For each date it fills the per-day confirmation, lock, public-holiday parts, department sales
' and notes, and turns every shift split into a paid split on that staff member's row. Staff are
' then checked for terminations inside the period and for wage and alternate rates, and
' adjustments are merged onto rows. Non-payroll rows may then be moved out, and bookmarks are
' copied last. Rows are reached through AddIfNew by staff code from both the shift loop and the
' adjustment loop.
Imports ObsaTo
Imports ObsaTo.Common
Imports WelroDex.StaffUtilsv1_0.modAPIStaffv1_0

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetv2_0

#Region "Upload code"
    ''' <summary>
    ''' StartDate anchors every day index and every clPeriod built below. outStrippedNonPayrollRows
    ''' is only assigned when StripNonPayrollRows is True; otherwise the caller's value is left
    ''' untouched.
    ''' </summary>
    Public Function ConvertToclSubmittedForPrinting(StartDate As Date, Timesheet As ObsaTo.Core.Timesheet, _
                                                    Optional StripNonPayrollRows As Boolean = False, _
                                                    Optional ByRef outStrippedNonPayrollRows As clSubmitted.clRows = Nothing) As clSubmitted

        Dim OneTimesheet As New clSubmitted
        OneTimesheet.Staff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(Timesheet.Staff)
        OneTimesheet.PayGroups = ToOldPayGroupFormat(Timesheet.PayGroups)
        OneTimesheet.Columns = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldColumnFormat(Timesheet.PayGroups)
        OneTimesheet.AccrualsProcessed = Timesheet.AccrualsProcessed
        OneTimesheet.CustomisedAward = Timesheet.CustomisedAward
        OneTimesheet.TimeSheetStartDate = StartDate
        OneTimesheet.IsSubmitted = Timesheet.IsSubmitted
        OneTimesheet.OptAllow = AllowanceHelpers.AllowanceUtils.ToRecordsFromDictionary(Timesheet.OptAllow)

        ' Fourteen dates are always read, each looked up in Days by its exact date. DayCount
        ' doubles as the index into the per-day arrays and into each row's Days.
        For DayCount = 0 To 13
            ' This day's PH part list is appended before it is indexed by DayCount below, so it
            ' must stay in step with the loop.
            OneTimesheet.rawDayPHParts.Add(New List(Of clPeriod))
            Dim Day As ObsaTo.Core.Timesheet.Day = Timesheet.Days.Item(StartDate.AddDays(DayCount))
            OneTimesheet.DayIsConfirmed(DayCount) = Day.IsConfirmed
            OneTimesheet.DayIsLocked(DayCount) = Day.IsLocked
            For i = 0 To Day.PHParts.Count - 1
                OneTimesheet.rawDayPHParts(DayCount).Add(New clPeriod(StartDate.AddDays(DayCount), Day.PHParts(i).StartDate, Day.PHParts(i).EndDate))
            Next

            For DeptCount = 0 To Day.DepartmentInfo.Count - 1
                Dim DeptKey As String = Day.DepartmentInfo.Keys(DeptCount)
                SetActualSales(OneTimesheet, DayCount, DeptKey, Day.DepartmentInfo.Item(DeptKey).ActualSales)
                ' An empty department key carries the notes for the whole day rather than for one
                ' department, while sales and confirmation are still recorded under that key.
                If DeptKey <> "" Then
                    SetDepartmentNotes(OneTimesheet, DayCount, DeptKey, Day.DepartmentInfo.Item(DeptKey).Notes)
                Else
                    OneTimesheet.DayNotes(DayCount) = Day.DepartmentInfo.Item(DeptKey).Notes
                End If
                SetDayConfirmed(OneTimesheet, DayCount, DeptKey, Day.DepartmentInfo.Item(DeptKey).IsConfirmed)
            Next

            'Do the splits
            For ShiftCount = 0 To Day.Shifts.Count - 1
                Dim IsNonPayroll As Boolean = False
                Dim StaffPayGroup As String = ""
                ' This is a linear lookup of the shift's staff member. With no match, the row is
                ' created as payroll with an empty pay group.
                For StaffNum = 0 To Timesheet.Staff.Count - 1
                    If Timesheet.Staff(StaffNum).Code = Day.Shifts(ShiftCount).StaffCode Then
                        IsNonPayroll = Timesheet.Staff(StaffNum).IsNonPayroll
                        StaffPayGroup = Timesheet.Staff(StaffNum).PayGroup
                        Exit For
                    End If
                Next
                Dim AddRow As clSubmitted.clRow = OneTimesheet.Rows.AddIfNew(Day.Shifts(ShiftCount).StaffCode, IsNonPayroll)
                AddRow.PayGroup = StaffPayGroup

                For SplitCount = 0 To Day.Shifts(ShiftCount).Splits.Count - 1
                    Dim RawSplit As ObsaTo.Core.Timesheet.Split = Day.Shifts(ShiftCount).Splits(SplitCount)
                    Dim PaidSplit As New clSubmitted.clPaidSplit
                    PaidSplit.AllowanceName = RawSplit.Job
                    PaidSplit.Department = RawSplit.Department
                    PaidSplit.IsOT = RawSplit.IsOT
                    PaidSplit.IsPH = RawSplit.IsPH
                    PaidSplit.optAllow = _comodMain.Clone(Of List(Of ObsaTo.Core.OptAllowance.Input))(RawSplit.Opt)
                    For ColCount = 0 To RawSplit.TSColumns.Count - 1
                        Dim ColNum As Integer = RawSplit.TSColumns.Keys(ColCount)
                        ' Columns are stored by their key as a list index, so the list is padded
                        ' with empty columns first. Keys 0 and 3 give four entries, with 1 and 2
                        ' left blank.
                        Do While ColNum >= PaidSplit.rawTSColumns.Count
                            PaidSplit.rawTSColumns.Add(New clSubmitted.clTSCol)
                        Loop

                        ' Money is held as cents times 1000, so dividing by 100000 gives dollars:
                        ' 1250000 becomes 12.5. Minutes are held times 1000, so 450000 becomes
                        ' 450. CSng narrows the results to single precision.
                        PaidSplit.rawTSColumns(ColNum).rawBeforeBonus = CSng(RawSplit.TSColumns(ColNum).BeforeBonusCentsTimes1000 / 100000.0#)
                        PaidSplit.rawTSColumns(ColNum).rawBonus = CSng(RawSplit.TSColumns(ColNum).BonusCentsTimes1000 / 100000.0#)
                        PaidSplit.rawTSColumns(ColNum).rawMinsNoSpan = CSng(RawSplit.TSColumns(ColNum).MinsNoSpanTimes1000 / 1000.0#)

                        For SpanNum = 0 To RawSplit.TSColumns(ColNum).Spans.Count - 1
                            ' Spans, like the split itself and the PH parts, are anchored to this
                            ' day's date with the raw start and end times.
                            PaidSplit.rawTSColumns(ColNum).rawSpans.Add(New clPeriod(StartDate.AddDays(DayCount), RawSplit.TSColumns(ColNum).Spans(SpanNum).StartTime, RawSplit.TSColumns(ColNum).Spans(SpanNum).EndTime))
                        Next
                    Next
                    PaidSplit.ReallocatedFrom = RawSplit.ReallocatedFrom
                    PaidSplit.RoleType = RawSplit.Role
                    PaidSplit.Span = New clPeriod(StartDate.AddDays(DayCount), RawSplit.StartTime, RawSplit.EndTime)
                    AddRow.Days(DayCount).PaidSplits.Add(PaidSplit)
                    RawSplit = Nothing
                Next
            Next

            Day = Nothing
        Next

        For StaffNum = 0 To Timesheet.Staff.Count - 1
            'Do the terminations now
            If Timesheet.Staff(StaffNum).TerminationDate.Set = True Then
                ' Passing the value through ToShortDateString and back to Date drops the time of
                ' day, so the comparisons below are by calendar date.
                Dim TerminationDate As Date = Timesheet.Staff(StaffNum).TerminationDate.Value.ToShortDateString()
                Dim DateofMonday As Date = StartDate.ToShortDateString
                ' The window is 14 days when the fortnightly setting is on and 7 days otherwise.
                ' With a weekly sheet starting on the 1st, a termination on the 7th is recorded
                ' and one on the 8th is not.
                Dim DateofLastDay As Date = DateofMonday.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))
                If TerminationDate >= DateofMonday Then
                    If TerminationDate <= DateofLastDay Then
                        Dim Term As New clSubmitted.clTerm
                        Term.StaffCode = Timesheet.Staff(StaffNum).Code
                        Term.TermDate = Timesheet.Staff(StaffNum).TerminationDate.Value
                        OneTimesheet.Terminations.Add(Term)
                    End If
                End If
            End If
                'Do the award rates now
                Dim listAltRate As New List(Of clStaff.clAltRate)()
                ' Alternate rates are copied for every staff member, terminated or not, keyed by
                ' their column name.
                For i = 0 To Timesheet.Staff.Item(StaffNum).AltRates.Count - 1
                    Dim RateKey As String = Timesheet.Staff.Item(StaffNum).AltRates.Keys(i)
                    Dim Altrate As New clStaff.clAltRate
                    Altrate.Column = RateKey
                    Altrate.PayrollCode = Timesheet.Staff.Item(StaffNum).AltRates.Item(RateKey).PayrollCode
                    Altrate.ParallelPayrollCode = Timesheet.Staff.Item(StaffNum).AltRates.Item(RateKey).ParallelPayrollCode
                    Altrate.Rate = Timesheet.Staff.Item(StaffNum).AltRates.Item(RateKey).Rate
                    listAltRate.Add(Altrate)
                Next
                ' The two flags mark whether the base hourly rate differs from RateLastTS and
                ' whether the email differs from EmailLastTS.
                OneTimesheet.AddWageRate(Timesheet.Staff(StaffNum).Code, Timesheet.Staff(StaffNum).BaseHourlyRate, _
                                    Not Timesheet.Staff(StaffNum).BaseHourlyRate = Timesheet.Staff(StaffNum).RateLastTS, listAltRate, _
                                    Timesheet.Staff(StaffNum).Email, Timesheet.Staff(StaffNum).Email <> Timesheet.Staff(StaffNum).EmailLastTS)
        Next

        'Do the adjustments
        For AdjustCount = 0 To Timesheet.Adjustments.Count - 1
            Dim AdjustKey As String = Timesheet.Adjustments.Keys(AdjustCount)
            ' Adjustments are grouped by staff code. Each one is written at its Index on the row,
            ' so two adjustments with the same Index leave the later value.
            Dim MatchingAdjustments As List(Of ObsaTo.Core.Timesheet.Adjustment) = Timesheet.Adjustments.Values(AdjustCount)
            Dim StaffNonPayroll As Boolean = False
            Dim StaffPayGroup As String = ""
            For StaffNum = 0 To Timesheet.Staff.Count - 1
                If Timesheet.Staff(StaffNum).Code = AdjustKey Then
                    StaffNonPayroll = Timesheet.Staff.Item(StaffNum).IsNonPayroll
                    StaffPayGroup = Timesheet.Staff.Item(StaffNum).PayGroup
                    Exit For
                End If
            Next
            Dim AddRow As clSubmitted.clRow = OneTimesheet.Rows.AddIfNew(AdjustKey, StaffNonPayroll)
            AddRow.PayGroup = StaffPayGroup
            For i = 0 To MatchingAdjustments.Count - 1
                AddRow.Adjustments(MatchingAdjustments(i).Index) = MatchingAdjustments(i).Adjust
            Next
        Next

        If StripNonPayrollRows Then
            outStrippedNonPayrollRows = New clSubmitted.clRows
            ' Walking backwards keeps the indices still to be visited valid after RemoveAt. As a
            ' result, the stripped clones end up in reverse row order.
            For RowNum = OneTimesheet.Rows.Count - 1 To 0 Step -1
                If OneTimesheet.Rows(RowNum).IsNonPayrollEntry Then
                    outStrippedNonPayrollRows.Add(_comodMain.Clone(Of clSubmitted.clRow)(OneTimesheet.Rows(RowNum)))
                    OneTimesheet.Rows.RemoveAt(RowNum)
                End If
            Next
        End If

        ' Bookmarks are copied as they are, after stripping, and are not filtered to the rows that
        ' remain.
        For BookmarkNum = 0 To Timesheet.BookmarkStaffCode.Count - 1
            Dim BookmarkKey As String = Timesheet.BookmarkStaffCode.Keys(BookmarkNum)
            OneTimesheet.BookmarkStaffCode(BookmarkKey) = Timesheet.BookmarkStaffCode(BookmarkKey)
        Next

        Return OneTimesheet

    End Function


#End Region


End Module
End Namespace
