' Builds a staff-by-day hours roster in Rows from one of two sources: an API timesheet, or a
' clPays object holding paid and rostered splits. It then reports daily totals over that roster.
' Every fill method first replaces Rows with an empty collection and walks the source day by day.
' For each entry it finds or adds the staff member's row through IndexOf and copies the
' department-filtered splits into that row's day. It sorts the rows at the end, so call a fill
' before DayRosteredMinutes or DailyRosteredStaff. The pays fills also copy each day's
' DayIsConfirmed flag, and the Filter helpers decide whether a source entry produces a row at all.
Namespace WelroDex
Partial Public Class clHoursRoster

    ''' <summary>
    ''' Fills Rows from a submitted API timesheet, one day index per date counted from
    ''' subFill.StartDate. A Nothing timesheet leaves Rows and everything else untouched. A staff
    ''' member gets a row as soon as they have a shift, even when none of its merged splits passes
    ''' the department filter.
    ''' </summary>
    Public Sub FillFromSubmittedAPI2_0(SiteCode As String, stfUse As ObsaTo.Core.StaffList, subFill As ObsaTo.Core.Timesheet, DepartmentFilter As List(Of String), SortOption As enmRosterSortOptions)

        Dim intStfIdx As Integer
        Dim i As Integer
        Dim intMax As Integer
        Dim dt As Date
        Dim j As Integer
        Dim intR As Integer
        Dim rowCurr As clRow
        Dim Splits As List(Of ObsaTo.Core.Timesheet.Split)
        Dim shCurr As ObsaTo.Core.Timesheet.Shift

        If subFill IsNot Nothing Then
            Rows = New clHoursRoster.clRows

            ' Day indexes run 0..6 for a weekly roster, or 0..13 when the fortnightly setting is
            ' on. Days(dt) is looked up for every one of those dates.
            intMax = 6
            If Me.GetGarviDexSettings.FortnightlyRoster = True Then
                intMax = 13
            End If

            For i = 0 To intMax

                dt = subFill.StartDate.AddDays(i)

                For intR = 0 To subFill.Days(dt).Shifts.Count - 1

                    ' The sort is done in place on the caller's timesheet shift, so subFill's
                    ' split order is changed as a side effect. The merge that follows reads the
                    ' sorted list.
                    subFill.Days(dt).Shifts(intR).Splits.Sort(AddressOf SortComparers.Instance.CompareTimesheetSplitsByStart)
                    Splits = TimesheetUtilsv2_0._Shift.modAPIShift.GetMergedSplits(subFill.Days(dt).Shifts(intR), subFill.PayGroups.Columns)
                    shCurr = subFill.Days(dt).Shifts(intR)

                    ' IndexOf scans Rows linearly. -1 means this staff code has not been seen on
                    ' any earlier day or shift of this fill, so a new row is added; otherwise the
                    ' existing row collects this day too.
                    intStfIdx = IndexOf(shCurr.StaffCode)
                    If intStfIdx = -1 Then
                        rowCurr = Rows.Add(shCurr.StaffCode)
                    Else
                        rowCurr = Rows(intStfIdx)
                    End If

                    ' Set before any split is tested, so a day whose splits are all filtered out
                    ' still has its end type reset.
                    rowCurr.Days(i).EndTimeType = enmSplitEnds.NORMAL

                    For j = 0 To Splits.Count - 1

                        With Splits(j)

                            ' An empty filter list admits every department; otherwise only listed
                            ' departments are copied.
                            If DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(.Department) = True Then
                                ' Each merged split becomes a period on date dt. The fourth
                                ' argument is True only for the final merged split: with 3 splits,
                                ' only j = 2 passes True. It is measured against the unfiltered
                                ' count, so if that last split is filtered out, no added split
                                ' carries True.
                                rowCurr.Days(i).PaidSplits.Add(.Department, New clPeriod(dt, .StartTime, .EndTime), .Role, j = Splits.Count - 1, False, enmSplitEnds.NORMAL)
                            End If

                        End With

                    Next

                    shCurr = Nothing

                Next

            Next

            ' An empty list is passed where the pays fills pass payFill.StaffCodeOrderFromRoster,
            ' so no roster ordering is supplied here.
            Rows.SortAPI2(SiteCode, stfUse, SortOption, New List(Of String), Me.GetGarviDexSettings, SortAscending)

        End If

    End Sub

    ''' <summary>
    ''' Fills Rows from a pays object using a single department name, where "" means no filter. Paid
    ''' and rostered splits are handled independently, so a staff member can appear through either
    ''' one alone.
    ''' </summary>
    Public Sub FillFromPays(stfUse As clStaff, payFill As clPays, DepartmentFilter As String, SortOption As enmRosterSortOptions)

        Dim intDayMax As Integer
        Dim intStfIdx As Integer
        Dim rowCurr As clRow
        Dim intRowMax As Integer
        Dim intRowTotalMax As Integer
        Dim rowPayCheck As clPays.clRow
        Dim intSplitMax As Integer
        Dim intSplitIdx As Integer
        Dim intRSplitMax As Integer
        Dim intRSplitIdx As Integer
        Dim intR As Integer

        If payFill IsNot Nothing Then
            Rows = New clHoursRoster.clRows

            ' 7 * 2 - 1 = 13, so indexes 0..13 (14 days) are always read, with no fortnightly
            ' check as in the timesheet fill.
            intDayMax = 7 * 2 - 1

            For intR = 0 To intDayMax

                ' The confirmation flag is copied for every day, whether or not that day
                ' contributes any rows.
                DayIsConfirmed(intR) = payFill.DayIsConfirmed(intR)

                intRowMax = payFill.Days(intR).Rows.Count - 1
                For intRowTotalMax = 0 To intRowMax

                    rowPayCheck = payFill.Days(intR).Rows(intRowTotalMax)

                    ' A row is only found or created when at least one paid split is in the
                    ' filtered department. FilterPaySplits returns True for "" so every non-empty
                    ' list qualifies then.
                    If rowPayCheck.PaidSplits IsNot Nothing AndAlso rowPayCheck.PaidSplits.Count > 0 AndAlso FilterPaySplits(rowPayCheck.PaidSplits, DepartmentFilter) Then

                        intStfIdx = IndexOf(payFill.Days(intR).Rows(intRowTotalMax).StaffCode)
                        If intStfIdx = -1 Then
                            rowCurr = Rows.Add(payFill.Days(intR).Rows(intRowTotalMax).StaffCode)
                        Else
                            rowCurr = Rows(intStfIdx)
                        End If

                        ' The wage is assigned, not added. If the same staff code appears in two
                        ' pay rows on one day, the later row's wage and splits replace the earlier
                        ' ones, because PaidSplits is cleared just below.
                        rowCurr.Days(intR).TotalDayWage = payFill.Days(intR).Rows(intRowTotalMax).GetTotalDayWage(DepartmentFilter)
                        rowCurr.Days(intR).EndTimeType = enmSplitEnds.NORMAL
                        rowCurr.Days(intR).PaidSplits.Clear()

                        intSplitMax = rowPayCheck.PaidSplits.Count - 1
                        For intSplitIdx = 0 To intSplitMax

                            If DepartmentFilter = "" OrElse rowPayCheck.PaidSplits(intSplitIdx).Department = DepartmentFilter Then
                                ' Only matching splits are copied. The last-split flag is again
                                ' measured against the unfiltered count: with 4 splits, only index
                                ' 3 passes True.
                                rowCurr.Days(intR).PaidSplits.Add(rowPayCheck.PaidSplits(intSplitIdx).Department, rowPayCheck.PaidSplits(intSplitIdx).Span, rowPayCheck.PaidSplits(intSplitIdx).RoleType, intSplitIdx = rowPayCheck.PaidSplits.Count - 1, False, enmSplitEnds.NORMAL)
                            End If

                        Next

                    End If

                    ' Rostered splits go through the same find-or-add step separately. This branch
                    ' never sets TotalDayWage and only clears RosterSplits, leaving any paid
                    ' splits copied above in place.
                    If rowPayCheck.RosteredSplits IsNot Nothing AndAlso rowPayCheck.RosteredSplits.Count > 0 AndAlso FilterPaySplits(rowPayCheck.RosteredSplits, DepartmentFilter) Then

                        intStfIdx = IndexOf(payFill.Days(intR).Rows(intRowTotalMax).StaffCode)
                        If intStfIdx = -1 Then
                            rowCurr = Rows.Add(payFill.Days(intR).Rows(intRowTotalMax).StaffCode)
                        Else
                            rowCurr = Rows(intStfIdx)
                        End If

                        rowCurr.Days(intR).EndTimeType = enmSplitEnds.NORMAL
                        rowCurr.Days(intR).RosterSplits.Clear()

                        intRSplitMax = rowPayCheck.RosteredSplits.Count - 1
                        For intRSplitIdx = 0 To intRSplitMax

                            If DepartmentFilter = "" OrElse rowPayCheck.RosteredSplits(intRSplitIdx).Department = DepartmentFilter Then
                                rowCurr.Days(intR).RosterSplits.Add(rowPayCheck.RosteredSplits(intRSplitIdx).Department, rowPayCheck.RosteredSplits(intRSplitIdx).Span, rowPayCheck.RosteredSplits(intRSplitIdx).RoleType, intRSplitIdx = rowPayCheck.RosteredSplits.Count - 1, False, enmSplitEnds.NORMAL)
                            End If

                        Next

                    End If

                    rowPayCheck = Nothing

                Next

            Next

            ' Sorting uses the pays object's roster staff order together with the chosen sort
            ' option and direction.
            Rows.Sort(stfUse, SortOption, payFill.StaffCodeOrderFromRoster, Me.GetGarviDexSettings, SortAscending)

        End If

    End Sub

    ''' <summary>
    ''' Same as the single-department overload, but it accepts a list of departments. Paid splits
    ''' with a blank department are given the staff member's first department name for this site
    ''' before filtering.
    ''' </summary>
    Public Sub FillFromPays(SiteCode As String, stfUse As clStaff, payFill As clPays, DepartmentFilter As List(Of String), SortOption As enmRosterSortOptions)

        Dim intDayIdx As Integer
        Dim intDayMax As Integer
        Dim intStfIdx As Integer
        Dim rowCurr As clRow
        Dim intRowMax As Integer
        Dim intRowTotalMax As Integer
        Dim rowPayCheck As clPays.clRow
        Dim intSplitMax As Integer
        Dim intSplitIdx As Integer
        Dim intRSplitMax As Integer
        Dim intRSplitIdx As Integer

        If payFill IsNot Nothing Then
            Rows = New clHoursRoster.clRows

            intDayIdx = 0
            intDayMax = 7 * 2 - 1

            ' A Do While counter covers the same 14 days, 0..13, as the For loop in the other
            ' overload.
            Do While intDayIdx <= intDayMax

                DayIsConfirmed(intDayIdx) = payFill.DayIsConfirmed(intDayIdx)

                intRowMax = payFill.Days(intDayIdx).Rows.Count - 1
                For intRowTotalMax = 0 To intRowMax

                    rowPayCheck = payFill.Days(intDayIdx).Rows(intRowTotalMax)

                    ' This test runs before blank departments are filled in below. A pay row whose
                    ' paid splits all have blank departments only passes if "" is itself in the
                    ' filter list.
                    If rowPayCheck.PaidSplits IsNot Nothing AndAlso rowPayCheck.PaidSplits.Count > 0 AndAlso FilterPaySplits(rowPayCheck.PaidSplits, DepartmentFilter) Then

                        intStfIdx = IndexOf(payFill.Days(intDayIdx).Rows(intRowTotalMax).StaffCode)
                        If intStfIdx = -1 Then
                            rowCurr = Rows.Add(payFill.Days(intDayIdx).Rows(intRowTotalMax).StaffCode)
                        Else
                            rowCurr = Rows(intStfIdx)
                        End If

                        rowCurr.Days(intDayIdx).TotalDayWage = payFill.Days(intDayIdx).Rows(intRowTotalMax).GetTotalDayWage(DepartmentFilter)
                        rowCurr.Days(intDayIdx).EndTimeType = enmSplitEnds.NORMAL
                        rowCurr.Days(intDayIdx).PaidSplits.Clear()

                        intSplitMax = rowPayCheck.PaidSplits.Count - 1

                        For intSplitIdx = 0 To intSplitMax

                            ' The looked-up department is written back into the source pay split,
                            ' so payFill is changed for later readers. It only happens when a
                            ' filter is active.
                            If DepartmentFilter.Count > 0 AndAlso rowPayCheck.PaidSplits(intSplitIdx).Department = "" Then
                                rowPayCheck.PaidSplits(intSplitIdx).Department = Global.RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(SiteCode, rowPayCheck.StaffCode)
                            End If

                            ' After defaulting, a formerly blank split is copied if its looked-up
                            ' department is in the filter list.
                            If DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(rowPayCheck.PaidSplits(intSplitIdx).Department) = True Then
                                rowCurr.Days(intDayIdx).PaidSplits.Add(rowPayCheck.PaidSplits(intSplitIdx).Department, rowPayCheck.PaidSplits(intSplitIdx).Span, rowPayCheck.PaidSplits(intSplitIdx).RoleType, intSplitIdx = rowPayCheck.PaidSplits.Count - 1, False, enmSplitEnds.NORMAL)
                            End If

                        Next

                    End If


                    If rowPayCheck.RosteredSplits IsNot Nothing AndAlso rowPayCheck.RosteredSplits.Count > 0 AndAlso FilterPaySplits(rowPayCheck.RosteredSplits, DepartmentFilter) Then

                        intStfIdx = IndexOf(payFill.Days(intDayIdx).Rows(intRowTotalMax).StaffCode)
                        If intStfIdx = -1 Then
                            rowCurr = Rows.Add(payFill.Days(intDayIdx).Rows(intRowTotalMax).StaffCode)
                        Else
                            rowCurr = Rows(intStfIdx)
                        End If

                        rowCurr.Days(intDayIdx).EndTimeType = enmSplitEnds.NORMAL
                        rowCurr.Days(intDayIdx).RosterSplits.Clear()

                        intRSplitMax = rowPayCheck.RosteredSplits.Count - 1
                        For intRSplitIdx = 0 To intRSplitMax
                            ' Rostered splits get no department defaulting, so blank-department
                            ' rostered splits are only copied when the filter is Nothing or empty.
                            If DepartmentFilter Is Nothing OrElse DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(rowPayCheck.RosteredSplits(intRSplitIdx).Department) Then
                                rowCurr.Days(intDayIdx).RosterSplits.Add(rowPayCheck.RosteredSplits(intRSplitIdx).Department, rowPayCheck.RosteredSplits(intRSplitIdx).Span, rowPayCheck.RosteredSplits(intRSplitIdx).RoleType, intRSplitIdx = rowPayCheck.RosteredSplits.Count - 1, False, enmSplitEnds.NORMAL)
                            End If
                        Next

                    End If

                    rowPayCheck = Nothing

                Next

                intDayIdx = intDayIdx + 1

            Loop

            Rows.Sort(stfUse, SortOption, payFill.StaffCodeOrderFromRoster, Me.GetGarviDexSettings, SortAscending)

        End If

    End Sub

    ''' <summary>
    ''' API version of the list-filter pays fill. The default department comes from the staff list
    ''' item in stfUse instead of a site lookup. Both split lists are sorted by start before
    ''' copying, and the staff index is found once per pay row.
    ''' </summary>
    Public Sub FillFromPaysAPI2_0(SiteCode As String, stfUse As ObsaTo.Core.StaffList, payFill As clPays, DepartmentFilter As List(Of String), SortOption As enmRosterSortOptions)


        Dim intDayIdx As Integer
        Dim intDayMax As Integer
        Dim intStfIdx As Integer
        Dim rowCurr As clRow
        Dim intRowMax As Integer
        Dim intRowTotalMax As Integer
        Dim rowPayCheck As clPays.clRow
        Dim intSplitMax As Integer
        Dim intSplitIdx As Integer
        Dim intRSplitMax As Integer
        Dim intRSplitIdx As Integer
        ' Reset to "" for each qualifying pay row. A staff code missing from stfUse therefore
        ' fills blank departments with "", which then matches only a filter containing "".
        Dim strDefaultDepartment As String = ""
        Dim intStfIdx2 As Integer

        If payFill IsNot Nothing Then
            Rows = New clHoursRoster.clRows

            intDayIdx = 0
            intDayMax = 7 * 2 - 1

            Do While intDayIdx <= intDayMax

                DayIsConfirmed(intDayIdx) = payFill.DayIsConfirmed(intDayIdx)

                intRowMax = payFill.Days(intDayIdx).Rows.Count - 1
                For intRowTotalMax = 0 To intRowMax

                    rowPayCheck = payFill.Days(intDayIdx).Rows(intRowTotalMax)
                    ' Looked up once here and reused by both the paid and rostered blocks below.
                    intStfIdx = IndexOf(rowPayCheck.StaffCode)

                    If rowPayCheck.PaidSplits IsNot Nothing AndAlso rowPayCheck.PaidSplits.Count > 0 Then

                        ' The in-place sort reorders payFill's own list, so the last-split flag
                        ' below marks the latest-starting split.
                        rowPayCheck.PaidSplits.Sort(AddressOf SortComparers.Instance.ComparePaySplitsByStart)

                        If FilterPaySplits(rowPayCheck.PaidSplits, DepartmentFilter) Then

                            If intStfIdx = -1 Then
                                rowCurr = Rows.Add(rowPayCheck.StaffCode)
                                ' The new row is taken to be at Rows.Count - 1, so the rostered
                                ' block for this same pay row reuses it instead of adding a
                                ' duplicate.
                                intStfIdx = Rows.Count - 1
                            Else
                                rowCurr = Rows(intStfIdx)
                            End If

                            rowCurr.Days(intDayIdx).TotalDayWage = payFill.Days(intDayIdx).Rows(intRowTotalMax).GetTotalDayWage(DepartmentFilter)
                            rowCurr.Days(intDayIdx).EndTimeType = enmSplitEnds.NORMAL
                            rowCurr.Days(intDayIdx).PaidSplits.Clear()
                            strDefaultDepartment = ""

                            ' The staff list lookup and default department are resolved once per
                            ' pay row, not once per split.
                            intStfIdx2 = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stfUse, rowPayCheck.StaffCode, True)
                            If intStfIdx2 <> -1 Then
                                strDefaultDepartment = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(stfUse.Items(intStfIdx2), SiteCode, Me.GetGarviDexSettings)
                            End If

                            intSplitMax = rowPayCheck.PaidSplits.Count - 1
                            For intSplitIdx = 0 To intSplitMax

                                ' Blank departments are only defaulted while a filter is active,
                                ' and the change is written into payFill.
                                If DepartmentFilter.Count > 0 AndAlso rowPayCheck.PaidSplits(intSplitIdx).Department = "" Then
                                    rowPayCheck.PaidSplits(intSplitIdx).Department = strDefaultDepartment
                                End If

                                If DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(rowPayCheck.PaidSplits(intSplitIdx).Department) = True Then
                                    rowCurr.Days(intDayIdx).PaidSplits.Add(rowPayCheck.PaidSplits(intSplitIdx).Department, rowPayCheck.PaidSplits(intSplitIdx).Span, rowPayCheck.PaidSplits(intSplitIdx).RoleType, intSplitIdx = rowPayCheck.PaidSplits.Count - 1, False, enmSplitEnds.NORMAL)
                                End If

                            Next

                        End If

                    End If


                    If rowPayCheck.RosteredSplits IsNot Nothing AndAlso rowPayCheck.RosteredSplits.Count > 0 Then

                        ' Rostered splits use a different comparer (ComparePaySplitsByStartTime)
                        ' from paid splits. The sort also mutates payFill.
                        rowPayCheck.RosteredSplits.Sort(AddressOf SortComparers.Instance.ComparePaySplitsByStartTime)

                        If FilterPaySplits(rowPayCheck.RosteredSplits, DepartmentFilter) Then

                            If intStfIdx = -1 Then
                                rowCurr = Rows.Add(rowPayCheck.StaffCode)
                                intStfIdx = Rows.Count - 1
                            Else
                                rowCurr = Rows(intStfIdx)
                            End If

                            rowCurr.Days(intDayIdx).EndTimeType = enmSplitEnds.NORMAL
                            rowCurr.Days(intDayIdx).RosterSplits.Clear()

                            intRSplitMax = rowPayCheck.RosteredSplits.Count - 1
                            For intRSplitIdx = 0 To intRSplitMax
                                If DepartmentFilter Is Nothing OrElse DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(rowPayCheck.RosteredSplits(intRSplitIdx).Department) Then
                                    rowCurr.Days(intDayIdx).RosterSplits.Add(rowPayCheck.RosteredSplits(intRSplitIdx).Department, rowPayCheck.RosteredSplits(intRSplitIdx).Span, rowPayCheck.RosteredSplits(intRSplitIdx).RoleType, intRSplitIdx = rowPayCheck.RosteredSplits.Count - 1, False, enmSplitEnds.NORMAL)
                                End If
                            Next

                        End If

                    End If

                    rowPayCheck = Nothing

                Next

                intDayIdx = intDayIdx + 1

            Loop

            ' Sorted with the API staff list and site code, using the pays object's roster staff
            ' order.
            Rows.SortAPI2(SiteCode, stfUse, SortOption, payFill.StaffCodeOrderFromRoster, Me.GetGarviDexSettings, SortAscending)

        End If
    End Sub

    ''' <summary>
    ''' Adds up each row's GetTotal for one day index, restricted to the given roles. For example,
    ''' rows totalling 240, 0 and 90 give 330. With no rows it returns 0.
    ''' </summary>
    Public Function DayRosteredMinutes(DayIndex As Integer, RolesToInclude As List(Of String)) As Integer

        Dim intDayMins As Integer
        Dim intR As Integer

        intDayMins = 0

        For intR = 0 To Rows.Count - 1
            intDayMins = intDayMins + Rows(intR).Days(DayIndex).GetTotal(RolesToInclude)
        Next

        Return intDayMins

    End Function

    ''' <summary>
    ''' Counts rows whose GetTotal for the day is above zero. For the same rows (240, 0, 90) it
    ''' returns 2; rows with a zero total are not counted.
    ''' </summary>
    Public Function DailyRosteredStaff(DayIndex As Integer, RolesToInclude As List(Of String)) As Integer

        Dim intDayStaff As Integer
        Dim intR As Integer

        intDayStaff = 0

        For intR = 0 To Rows.Count - 1
            If Rows(intR).Days(DayIndex).GetTotal(RolesToInclude) > 0 Then intDayStaff = intDayStaff + 1
        Next

        Return intDayStaff

    End Function

    ''' <summary>
    ''' Rounds a time to the nearest multiple of sts.AutoAdjustMinutes. With 15: minute 36 leaves 6
    ''' and 6 &lt; 15 \ 2 = 7, so it drops to :30. Minute 37 leaves 7, which is not below 7, so it
    ''' goes +15 then -7 to :45. An exact halfway remainder therefore rounds up.
    ''' </summary>
    Private Function GetFullPeriod(sts As clSiteSettings, orig As clTime) As clTime

        Dim newt As clTime
        Dim mins As Integer

        mins = orig.Minute Mod sts.AutoAdjustMinutes
        Select Case mins
            Case 0
                newt = orig
            Case Is < sts.AutoAdjustMinutes \ 2
                newt = CType(SubtractMinutes(orig, mins), clTime)
            Case Else
                newt = CType(SubtractMinutes(AddMinutes(orig, sts.AutoAdjustMinutes), mins), clTime)
        End Select

        Return newt

    End Function

    ''' <summary>
    ''' Returns True when no department is given (""), otherwise True as soon as any roster split's
    ''' department equals the filter. An empty split list with a filter returns False.
    ''' </summary>
    Private Function FilterRoster(splits As List(Of clRoster.clSplit), DepartmentFilter As String) As Boolean
        If DepartmentFilter = "" Then
            Return True
        Else
            For intS = 0 To splits.Count - 1
                If splits(intS).Department = DepartmentFilter Then Return True
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' List form: Nothing or an empty list admits everything; otherwise any split whose department
    ''' is in the list is enough.
    ''' </summary>
    Private Function FilterRoster(splits As List(Of clRoster.clSplit), DepartmentFilter As List(Of String)) As Boolean
        If DepartmentFilter Is Nothing OrElse DepartmentFilter.Count = 0 Then
            Return True
        Else
            For intS = 0 To splits.Count - 1
                If DepartmentFilter.Contains(splits(intS).Department) = True Then Return True
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same rule as the single-department roster filter, applied to submitted paid splits.
    ''' </summary>
    Private Function FilterSubmitted(splits As List(Of clSubmitted.clPaidSplit), DepartmentFilter As String) As Boolean
        If DepartmentFilter = "" Then
            Return True
        Else
            For intS = 0 To splits.Count - 1
                If splits(intS).Department = DepartmentFilter Then Return True
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Used by the single-department pays fill to decide whether a pay row produces a roster row at
    ''' all. It checks for at least one match, not all.
    ''' </summary>
    Private Function FilterPaySplits(splits As List(Of clPays.clSplit), DepartmentFilter As String) As Boolean
        If DepartmentFilter = "" Then
            Return True
        Else
            For intS = 0 To splits.Count - 1
                If splits(intS).Department = DepartmentFilter Then Return True
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' List form used by both list-filter pays fills. Nothing or empty admits all, otherwise at
    ''' least one split's department must be listed.
    ''' </summary>
    Private Function FilterPaySplits(splits As List(Of clPays.clSplit), DepartmentFilter As List(Of String)) As Boolean
        If DepartmentFilter Is Nothing OrElse DepartmentFilter.Count = 0 Then
            Return True
        Else
            For intS = 0 To splits.Count - 1
                If DepartmentFilter.Contains(splits(intS).Department) = True Then Return True
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same list rule applied to API roster splits.
    ''' </summary>
    Private Function FilterTimesheets(splits As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split), DepartmentFilter As List(Of String)) As Boolean
        If DepartmentFilter Is Nothing OrElse DepartmentFilter.Count = 0 Then
            Return True
        Else
            For intS = 0 To splits.Count - 1
                If DepartmentFilter.Contains(splits(intS).Department) = True Then Return True
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the position of the first row whose staff code equals StaffCode, or -1 if there is
    ''' none. The search is linear, so each fill does one scan per source entry.
    ''' </summary>
    Public Function IndexOf(StaffCode As String) As Integer
        Dim intMax As Integer
        Dim intR As Integer
        intMax = Rows.Count - 1
        For intR = 0 To intMax
            If Rows(intR).StaffCode = StaffCode Then
                Return intR
            End If
        Next
        Return -1
    End Function

End Class
End Namespace
