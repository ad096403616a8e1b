' Builds a fourteen-day management roster, one list of staff rows per day, from either a budget
' submission or a timesheet, and gives per-day totals from it. Each fill method replaces all
' fourteen day lists and walks every shift's merged splits. It drops zero-length and unwanted
' splits, can cut a long split in two around an automatic break, and appends a clRow holding the
' resulting clSplit entries. Once filling ends, each day's rows are sorted by the start of their
' first split, so Days is only in order after a fill method returns. LongPrintedSplits and
' LongPrintedSplitCount join same-department splits separated by a short gap, and the day totals
' sum clRow.TotalMinutes.
Namespace WelroDex
Public Class clMgmtRoster

    ''' <summary>
    ''' A day's rows; Add creates and appends a row for a staff code and returns it, so the caller
    ''' fills that row's splits in place.
    ''' </summary>
    Public Class clRows
        Inherits List(Of clMgmtRoster.clRow)

        ''' <summary>
        ''' Shadows hides List.Sort() only for calls made through a clRows reference; a call through
        ''' a List(Of clRow) reference still reaches the base List.Sort. List.Sort is not stable, so
        ''' rows whose first splits start at the same time can come out in either order.
        ''' </summary>
        Public Shadows Sub Sort()
            MyBase.Sort(New RowStartComparer)
        End Sub
        ''' <summary>
        ''' The staff code may be empty; the fill methods use an empty code for unassigned shifts.
        ''' </summary>
        Public Function Add(StaffCode As String) As clMgmtRoster.clRow
            Dim tmpAdd As New clMgmtRoster.clRow
            With tmpAdd
                .StaffCode = StaffCode
            End With
            MyBase.Add(tmpAdd)
            Return tmpAdd
        End Function
        ''' <summary>
        ''' Orders rows by the StartTime of their first split, ascending, and puts rows with no
        ''' splits after all others; two rows without splits compare equal. Only Splits(0) is
        ''' consulted, so later splits never affect the order.
        ''' </summary>
        Private Class RowStartComparer
            Implements IComparer(Of clRow)
            Public Function Compare(x As clRow, y As clRow) As Integer Implements IComparer(Of clRow).Compare
                If x.Splits IsNot Nothing AndAlso x.Splits.Count > 0 Then
                    If y.Splits Is Nothing OrElse y.Splits.Count = 0 Then Return -1
                    Return x.Splits(0).Span.StartTime.CompareTo(y.Splits(0).Span.StartTime)
                Else
                    If y.Splits Is Nothing OrElse y.Splits.Count = 0 Then Return 0
                    Return 1
                End If
            End Function
        End Class
    End Class
    ''' <summary>
    ''' One staff member's line for one day; the constructor makes Splits non-Nothing, and splits
    ''' keep the order in which the fill method added them.
    ''' </summary>
    Public Class clRow
        Public StaffCode As String
        Public Splits As clSplits
        Public Sub New()
            Splits = New clSplits
        End Sub

        ''' <summary>
        ''' Returns an empty string for a row with no splits, and also for the placeholder split
        ''' given to fixed-hours staff.
        ''' </summary>
        Public Function DepartmentForFirstRosteredSplit() As String
            If Splits.Count > 0 Then Return Splits(0).Department Else Return ""
        End Function
        'THIS FUNCTION WILL COMBINE IDENTICAL ADJACENT DEPARTMENTS
        'SO THIS IS AFTER CHECKING FOR BREAKS
        Public Function LongPrintedSplitCount() As Integer
            ' Starts at 1 and adds one for each later split unless it has the same department as
            ' the split before it and starts no more than SplitBreakDifferential after that split
            ' ends. The join test matches the one in the parameterless LongPrintedSplits and
            ' compares the same end times, so the result equals that method's Count. Example: A
            ' 09:00–12:00, A 12:30–17:00, B 17:00–18:00, with a differential covering 30 minutes:
            ' the second split adds nothing and the third adds one, giving 2.
            If Splits.Count = 0 Then Return 0
            Dim Count As Integer = 1
            For Pass As Integer = 1 To Splits.Count - 1
                If Splits(Pass).Department = Splits(Pass - 1).Department AndAlso _
                   Splits(Pass).Span.StartTime - Splits(Pass - 1).Span.EndTime <= GarviDex.SplitBreakDifferential Then Continue For
                Count += 1
            Next
            Return Count
        End Function
        'THIS FUNCTION WILL COMBINE IDENTICAL ADJACENT DEPARTMENTS
        'SO THIS IS AFTER CHECKING FOR BREAKS
        Public Function LongPrintedSplits() As clSplits
            Dim tmp As New clSplits
            ' The merge rewrites spans in tmpSplits, the list returned by Clone(Splits), while
            ' reading it; the result is built separately in tmp from new clPeriod objects.
            Dim tmpSplits As clSplits = Clone(Splits)
            Dim Use As clSplit = Nothing
            'FIRST COMBINE NEARBY DEPARTMENTS
            For Pass As Integer = 0 To tmpSplits.Count - 1
                ' A split whose successor shares its department and starts within the differential
                ' of its end is not written out. Instead the successor's span is widened back to
                ' this split's start, so a run of joined splits is carried forward and written
                ' once, by its last member, from the first member's start to the last member's
                ' end. Example: A 09:00–12:00 and A 12:20–17:00, with a differential covering 20
                ' minutes, become one A 09:00–17:00. The final split always reaches the last
                ' branch and is written.
                Use = tmpSplits(Pass)
                If Pass + 1 < tmpSplits.Count Then
                    If Use.Department = tmpSplits(Pass + 1).Department Then
                        If tmpSplits(Pass + 1).Span.StartTime - Use.Span.EndTime <= GarviDex.SplitBreakDifferential Then
                            tmpSplits(Pass + 1).Span = New clPeriod(Use.Span.StartTime, tmpSplits(Pass + 1).Span.EndTime)
                        Else
                            tmp.Add(Use.Department, New clPeriod(Use.Span))
                        End If
                    Else
                        tmp.Add(Use.Department, New clPeriod(Use.Span))
                    End If
                Else
                    tmp.Add(Use.Department, New clPeriod(Use.Span))
                End If
                Use = Nothing
            Next
            Return tmp
        End Function
        ''' <summary>
        ''' Same joining as the parameterless overload, but the differential comes from the given
        ''' site settings instead of GarviDex.
        ''' </summary>
        Public Function LongPrintedSplits(SiteGarviDex As ObsaTo.Core.GarviDexSettings) As clSplits
            ' Identical to the parameterless overload apart from the gap limit, so
            ' LongPrintedSplitCount only matches this overload's count when SplitBrkDifferential
            ' equals GarviDex.SplitBreakDifferential.
            Dim tmp As New clSplits
            Dim tmpSplits As clSplits = Clone(Splits)
            Dim Use As clSplit = Nothing
            'FIRST COMBINE NEARBY DEPARTMENTS
            For Pass As Integer = 0 To tmpSplits.Count - 1
                Use = tmpSplits(Pass)
                If Pass + 1 < tmpSplits.Count Then
                    If Use.Department = tmpSplits(Pass + 1).Department Then
                        If tmpSplits(Pass + 1).Span.StartTime - Use.Span.EndTime <= SiteGarviDex.SplitBrkDifferential Then
                            tmpSplits(Pass + 1).Span = New clPeriod(Use.Span.StartTime, tmpSplits(Pass + 1).Span.EndTime)
                        Else
                            tmp.Add(Use.Department, New clPeriod(Use.Span))
                        End If
                    Else
                        tmp.Add(Use.Department, New clPeriod(Use.Span))
                    End If
                Else
                    tmp.Add(Use.Department, New clPeriod(Use.Span))
                End If
                Use = Nothing
            Next
            Return tmp
        End Function
        ''' <summary>
        ''' Sums Span.Minutes across the splits; a row whose Splits is Nothing or empty gives 0, and
        ''' DailyRosteredStaff then leaves that row uncounted.
        ''' </summary>
        Public ReadOnly Property TotalMinutes As Integer
            Get
                Dim tmp As Integer = 0
                If Splits IsNot Nothing Then
                    For Row As Integer = 0 To Splits.Count - 1
                        tmp += Splits(Row).Span.Minutes
                    Next
                End If
                Return tmp
            End Get
        End Property
    End Class

    <Serializable>
    Public Class clSplits
        Inherits List(Of clMgmtRoster.clSplit)

        ''' <summary>
        ''' The stored span is a new clPeriod object built from Span, not the caller's instance.
        ''' </summary>
        Public Function Add(Department As String, Span As clPeriod) As clMgmtRoster.clSplit
            Dim tmpAdd As New clMgmtRoster.clSplit
            With tmpAdd
                .Department = Department
                .Span = New clPeriod(Span)
            End With
            MyBase.Add(tmpAdd)
            Return tmpAdd
        End Function
    End Class
    <Serializable>
    Public Class clSplit
        Public Department As String
        Public Span As clPeriod
    End Class
    ''' <summary>
    ''' Fourteen day slots, indexes 0 to 13; every fill method replaces all of them, and a DayIndex
    ''' outside that range makes the totals throw IndexOutOfRangeException.
    ''' </summary>
    Public Days() As clRows

    Public Sub New()
        ReDim Days(13)
        For Pass As Integer = 0 To 13
            Days(Pass) = New clRows
        Next
    End Sub

    ''' <summary>
    ''' For each submitted row and each of its fourteen days, takes the merged paid splits and adds
    ''' a roster row when the staff member passes InDepartment or the staff code is empty, and the
    ''' day still has hours after the filters below. Staff not found in stfUse (idxStaff -1) skip
    ''' the fixed-hours check and the role lookup, so all of their duties count as worked.
    ''' </summary>
    Public Sub FillFromBudget(grpUse As clGroups.clPayGroup, stfUse As clStaff, subFill As clSubmitted, DepartmentFilter As List(Of String), DoNotPrintUnassignedShiftsOnRoster As Boolean)
        'ONLY SHOW SELECTED DEPARTMENTS
        For Pass As Integer = 0 To 13
            ' The lists are replaced rather than appended to, so repeated fills never carry rows
            ' over.
            Days(Pass) = New clRows
        Next

        For Pass As Integer = 0 To subFill.Rows.Count - 1
            Dim idxStaff As Integer = stfUse.IndexOf(subFill.Rows(Pass).StaffCode, False)
            'LOOK UP EACH DAY IN THE FILL WEEK INDEX GIVEN AND TURN ON THE WORKED HOURS FOR THIS MGMT ROSTER DAY
            For Day As Integer = 0 To 13
                Dim Merged As List(Of clSubmitted.clPaidSplit) = subFill.Rows(Pass).Days(Day).GetMergedSplits(subFill.Columns)
                'REMOVE ANY ZERO TIME SPLITS
                For Row As Integer = Merged.Count - 1 To 0 Step -1
                    ' The loop runs backwards so that RemoveAt does not shift items still to be
                    ' visited; a split whose start and end fall on the same minute of the day
                    ' counts as zero time and is dropped.
                    If Merged(Row).Span.StartTime.MinutesSinceMidnight = Merged(Row).Span.EndTime.MinutesSinceMidnight Then Merged.RemoveAt(Row)
                Next

                ' boolNoHours decides whether the day gets a row at all; it starts True when no
                ' split survived the zero-time pass.
                Dim boolNoHours As Boolean = Merged.Count = 0
                'SHIFT FROM OUTSIDE THE PAY PERIOD OR ZERO HOURS
                Dim boolFromOutsidePayPeriod As Boolean = False
                'IF IT IS NO HOUR SHIFT PICK UP, THEN MAKE SURE IT IS SHOWN
                If idxStaff <> -1 Then
                    ' Staff whose pay group uses fixed hours by employee still get a row on a day
                    ' with no hours. boolFromOutsidePayPeriod then makes that row a single
                    ' placeholder split with an empty department and a default clPeriod, instead
                    ' of real splits.
                    Dim idxGroup As Integer = grpUse.IndexOfGroup(stfUse(idxStaff).PayGroup)
                    If idxGroup <> -1 AndAlso grpUse.Groups(idxGroup).UsesFixedHoursByEmployee Then
                        If boolNoHours Then
                            boolFromOutsidePayPeriod = True
                            'ON THE DAY
                            boolNoHours = False
                        End If
                    End If
                End If
                ' These rules run after the fixed-hours override and can switch it back off:
                ' unassigned shifts are hidden when the option is set, and so is a day with no
                ' split in any filtered department. With a non-empty filter, a fixed-hours day
                ' with no splits fails SplitsInDepartment, so the placeholder row only appears
                ' when DepartmentFilter is empty.
                If DoNotPrintUnassignedShiftsOnRoster AndAlso subFill.Rows(Pass).StaffCode = "" Then boolNoHours = True
                If Not SplitsInDepartment(Merged, DepartmentFilter) Then boolNoHours = True

                If InDepartment(subFill.Rows(Pass).StaffCode, DepartmentFilter) OrElse subFill.Rows(Pass).StaffCode = "" Then
                    If Not boolNoHours Then

                        ' The row is appended before the per-split filters run, so if IsWorked or
                        ' the department test drops every split, the row remains with no splits;
                        ' the comparer then sorts it last and its TotalMinutes is 0.
                        Dim tmp As clRow = Days(Day).Add(subFill.Rows(Pass).StaffCode)
                        tmp.Splits.Clear()
                        If boolFromOutsidePayPeriod Then
                            tmp.Splits.Add("", New clPeriod)
                        Else
                            For idxSplit As Integer = 0 To Merged.Count - 1
                                Dim tmpSplit As clSubmitted.clPaidSplit = Merged(idxSplit)

                                Dim IncludeDuty As Boolean = True
                                ' Roles are only looked up for known staff on splits with a role
                                ' type; a role that is not found leaves the duty included,
                                ' otherwise the role's IsWorked decides.
                                If Not tmpSplit.RoleType = "" AndAlso Not idxStaff = -1 Then
                                    Dim idxRole As Integer = grpUse.IndexOfRole(tmpSplit.RoleType, stfUse(idxStaff).PayGroup)
                                    If Not idxRole = -1 Then
                                        IncludeDuty = grpUse.Roles(idxRole).IsWorked
                                    End If
                                End If
                                If IncludeDuty Then
                                    ' A split in an unlisted department is dropped here, even
                                    ' though the day passed the earlier check that any split
                                    ' matches.
                                    If DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(tmpSplit.Department) Then
                                        Dim Start As clTime = tmpSplit.Span.StartTime
                                        Dim Finish As clTime = tmpSplit.Span.EndTime
                                        'AUTO BREAK INSERTION
                                        If Not SiteSettings.Breaks.Use OrElse Finish - Start <= SiteSettings.Breaks.InsertWhenLongerThan Then
                                            tmp.Splits.Add(tmpSplit.Department, tmpSplit.Span)
                                        Else
                                            Dim Mins As Integer = (Finish - Start - SiteSettings.Breaks.InsertMinutes) / 2
                                            Dim BreakStart As clTime = Start + Mins
                                            ' Rounding BreakStart to AutoAdjustMinutes can move it
                                            ' off the exact centre, so the two parts may differ in
                                            ' length while the break itself stays InsertMinutes
                                            ' long.
                                            BreakStart = NearestMinutes(BreakStart, SiteSettings.AutoAdjustMinutes)
                                            tmp.Splits.Add(tmpSplit.Department, New clPeriod(Start, BreakStart))
                                            tmp.Splits.Add(tmpSplit.Department, New clPeriod(BreakStart + SiteSettings.Breaks.InsertMinutes, Finish))
                                        End If
                                    End If
                                End If

                                tmpSplit = Nothing
                            Next
                        End If
                    End If
                End If
            Next
        Next
        ' Sorting waits until all rows exist, because a row's first split is only final once its
        ' split loop has finished.
        For Pass As Integer = 0 To 13
            Days(Pass).Sort()
        Next
    End Sub
    ''' <summary>
    ''' Applies the same filtering and break rules as FillFromBudget, but reads shifts from a
    ''' timesheet keyed by date for fourteen consecutive days from TS.StartDate. Departments are
    ''' checked per staff member with IsInDepartment against the site's user settings, and the break
    ''' and rounding settings come from SiteUserSettings.
    ''' </summary>
    Public Sub FillFromTimesheet(SiteCode As String, SiteUserSettings As ObsaTo.Core.UserSettings, PayUse As ObsaTo.Core.PayGroup, SiteStaffList As ObsaTo.Core.StaffList, SiteTimeSheet As ObsaTo.Core.Timesheet, lstDepts As List(Of String), DoNotPrintUnassignedShiftsOnRoster As Boolean)
        'KEEP USING THE SAME TIMESHEET
        Dim TS As ObsaTo.Core.Timesheet
        ' TS comes either from APIClone or from a JSON serialise-then-deserialise round trip of
        ' SiteTimeSheet, chosen by FASTER; everything below reads only TS.
        If ObsaTo.Core.FASTER Then TS = ObsaTo.Core.APIClone(SiteTimeSheet) Else TS = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(ObsaTo.Core.JSONSerialise(SiteTimeSheet))

        Dim StartDate As Date = TS.StartDate

        'ONLY SHOW SELECTED DEPARTMENTS
        For Pass As Integer = 0 To 13
            Days(Pass) = New clRows
        Next
        For Pass As Integer = 0 To 13
            ' Day index Pass maps to StartDate plus Pass days, and both the shift lookup and each
            ' split's clPeriod use that date.
            Dim Use As Date = StartDate.AddDays(Pass)

            For Shift As Integer = 0 To TS.Days(Use).Shifts.Count - 1


                Dim StaffCode As String = TS.Days(Use).Shifts(Shift).StaffCode
                Dim Splits As List(Of ObsaTo.Core.Timesheet.Split) = WelroDex.TimesheetUtilsv2_0._Shift.modAPIShift.GetMergedSplits(TS.Days(Use).Shifts(Shift), TS.PayGroups.Columns)
                'REMOVE ANY ZERO TIME SPLITS
                For Row As Integer = Splits.Count - 1 To 0 Step -1
                    ' The zero-time test compares clock minutes only (hour times 60 plus minute),
                    ' so the date and seconds play no part.
                    If Splits(Row).StartTime.Hour * 60 + Splits(Row).StartTime.Minute =
                       Splits(Row).EndTime.Hour * 60 + Splits(Row).EndTime.Minute Then Splits.RemoveAt(Row)
                Next

                Dim boolNoHours As Boolean = Splits.Count = 0
                'USUALLY SHOW UNASSIGNED SHIFTS - BUT ONLY IF CHECK BOX IS TICKED
                Dim boolFromOutsidePayPeriod As Boolean = False
                ' boolDepartmentOK stays False for staff codes missing from SiteStaffList, so
                ' their shifts are shown only when the code is empty.
                Dim boolDepartmentOK As Boolean = False
                Dim idxStaff As Integer = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(SiteStaffList, StaffCode, False)
                If idxStaff <> -1 Then
                    Dim idxGroup As Integer = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfGroup(PayUse, SiteStaffList.Items(idxStaff).PayGroup)
                    If idxGroup <> -1 AndAlso WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.UsesFixedHours(PayUse.Groups(idxGroup)) Then
                        If boolNoHours Then
                            boolFromOutsidePayPeriod = True
                            boolNoHours = False
                        End If
                    End If
                    boolDepartmentOK = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsInDepartment(SiteStaffList.Items(idxStaff), SiteCode, lstDepts, SiteUserSettings.Departments)
                End If

                If DoNotPrintUnassignedShiftsOnRoster AndAlso StaffCode = "" Then boolNoHours = True
                If Not SplitsInDepartment(Splits, lstDepts) Then boolNoHours = True

                ' Unlike FillFromBudget, the hours test comes before the department test here, but
                ' the combined condition is the same.
                If Not boolNoHours Then

                    If boolDepartmentOK OrElse StaffCode = "" Then
                        Dim tmp As clRow = Days(Pass).Add(StaffCode)

                        tmp.Splits.Clear()
                        If boolFromOutsidePayPeriod Then
                            tmp.Splits.Add("", New clPeriod)
                        Else
                            For idxSplit As Integer = 0 To Splits.Count - 1
                                Dim tmpSplit As ObsaTo.Core.Timesheet.Split = Splits(idxSplit)

                                Dim IncludeDuty As Boolean = True
                                If Not tmpSplit.Role = "" AndAlso idxStaff <> -1 Then

                                    Dim idxRole As Integer = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(PayUse, tmpSplit.Role, SiteStaffList.Items(idxStaff).PayGroup)
                                    If Not idxRole = -1 Then
                                        IncludeDuty = PayUse.Roles(idxRole).IsWorked
                                    End If
                                End If
                                If IncludeDuty Then
                                    If lstDepts.Count = 0 OrElse lstDepts.Contains(tmpSplit.Department) Then
                                        ' The span is built on date Use from the split's start and
                                        ' end times, before any break cutting.
                                        Dim tmpSpan As New clPeriod(Use, tmpSplit.StartTime, tmpSplit.EndTime)
                                        'AUTO BREAK INSERTION
                                        If Not SiteUserSettings.Breaks.Use OrElse tmpSpan.EndTime - tmpSpan.StartTime <= SiteUserSettings.Breaks.InsertWhenLongerThan Then
                                            tmp.Splits.Add(tmpSplit.Department, tmpSpan)
                                        Else
                                            Dim Mins As Integer = (tmpSpan.EndTime - tmpSpan.StartTime - SiteUserSettings.Breaks.InsertMins) / 2
                                            Dim BreakStart As clTime = tmpSpan.StartTime + Mins
                                            BreakStart = NearestMinutes(BreakStart, SiteUserSettings.AutoAdjustMins)
                                            tmp.Splits.Add(tmpSplit.Department, New clPeriod(tmpSpan.StartTime, BreakStart))
                                            tmp.Splits.Add(tmpSplit.Department, New clPeriod(BreakStart + SiteUserSettings.Breaks.InsertMins, tmpSpan.EndTime))
                                        End If
                                    End If
                                End If

                                tmpSplit = Nothing
                            Next
                        End If
                    End If
                End If
            Next
        Next
        For Pass As Integer = 0 To 13
            Days(Pass).Sort()
        Next
    End Sub
    ''' <summary>
    ''' Same as the StaffList overload, except that staff are looked up by key in a SortedList.
    ''' </summary>
    Public Sub FillFromTimesheet(SiteCode As String, SiteUserSettings As ObsaTo.Core.UserSettings, PayUse As ObsaTo.Core.PayGroup, SiteStaffList As SortedList(Of String, ObsaTo.Core.StaffListItem), SiteTimeSheet As ObsaTo.Core.Timesheet, lstDepts As List(Of String), DoNotPrintUnassignedShiftsOnRoster As Boolean)
        'KEEP USING THE SAME TIMESHEET
        Dim TS As ObsaTo.Core.Timesheet
        If ObsaTo.Core.FASTER Then TS = ObsaTo.Core.APIClone(SiteTimeSheet) Else TS = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(ObsaTo.Core.JSONSerialise(SiteTimeSheet))

        Dim StartDate As Date = TS.StartDate

        'ONLY SHOW SELECTED DEPARTMENTS
        For Pass As Integer = 0 To 13
            Days(Pass) = New clRows
        Next
        For Pass As Integer = 0 To 13
            Dim Use As Date = StartDate.AddDays(Pass)

            For Shift As Integer = 0 To TS.Days(Use).Shifts.Count - 1


                Dim StaffCode As String = TS.Days(Use).Shifts(Shift).StaffCode
                Dim Splits As List(Of ObsaTo.Core.Timesheet.Split) = WelroDex.TimesheetUtilsv2_0._Shift.modAPIShift.GetMergedSplits(TS.Days(Use).Shifts(Shift), TS.PayGroups.Columns)
                'REMOVE ANY ZERO TIME SPLITS
                For Row As Integer = Splits.Count - 1 To 0 Step -1
                    If Splits(Row).StartTime.Hour * 60 + Splits(Row).StartTime.Minute =
                       Splits(Row).EndTime.Hour * 60 + Splits(Row).EndTime.Minute Then Splits.RemoveAt(Row)
                Next

                Dim boolNoHours As Boolean = Splits.Count = 0
                'USUALLY SHOW UNASSIGNED SHIFTS - BUT ONLY IF CHECK BOX IS TICKED
                Dim boolFromOutsidePayPeriod As Boolean = False
                Dim boolDepartmentOK As Boolean = False
                ' CInt of a Boolean gives -1 for True and 0 for False, so idxStaff is -1 when
                ' StaffCode is a key and 0 when it is not. The tests below therefore use idxStaff
                ' <> 0 to mean found, unlike the -1 convention in the other fill methods.
                ' ContainsKey throws ArgumentNullException if StaffCode is Nothing.
                Dim idxStaff As Integer = CInt(SiteStaffList.ContainsKey(StaffCode))
                If idxStaff <> 0 Then
                    Dim idxGroup As Integer = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfGroup(PayUse, SiteStaffList.Item(StaffCode).PayGroup)
                    If idxGroup <> -1 AndAlso WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.UsesFixedHours(PayUse.Groups(idxGroup)) Then
                        If boolNoHours Then
                            boolFromOutsidePayPeriod = True
                            boolNoHours = False
                        End If
                    End If
                    boolDepartmentOK = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsInDepartment(SiteStaffList.Item(StaffCode), SiteCode, lstDepts, SiteUserSettings.Departments)
                End If

                If DoNotPrintUnassignedShiftsOnRoster AndAlso StaffCode = "" Then boolNoHours = True
                If Not SplitsInDepartment(Splits, lstDepts) Then boolNoHours = True

                If Not boolNoHours Then

                    If boolDepartmentOK OrElse StaffCode = "" Then
                        Dim tmp As clRow = Days(Pass).Add(StaffCode)

                        tmp.Splits.Clear()
                        If boolFromOutsidePayPeriod Then
                            tmp.Splits.Add("", New clPeriod)
                        Else
                            For idxSplit As Integer = 0 To Splits.Count - 1
                                Dim tmpSplit As ObsaTo.Core.Timesheet.Split = Splits(idxSplit)

                                Dim IncludeDuty As Boolean = True
                                If Not tmpSplit.Role = "" AndAlso idxStaff <> 0 Then

                                    Dim idxRole As Integer = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(PayUse, tmpSplit.Role, SiteStaffList.Item(StaffCode).PayGroup)
                                    If Not idxRole = -1 Then
                                        IncludeDuty = PayUse.Roles(idxRole).IsWorked
                                    End If
                                End If
                                If IncludeDuty Then
                                    If lstDepts.Count = 0 OrElse lstDepts.Contains(tmpSplit.Department) Then
                                        Dim tmpSpan As New clPeriod(Use, tmpSplit.StartTime, tmpSplit.EndTime)
                                        'AUTO BREAK INSERTION
                                        If Not SiteUserSettings.Breaks.Use OrElse tmpSpan.EndTime - tmpSpan.StartTime <= SiteUserSettings.Breaks.InsertWhenLongerThan Then
                                            tmp.Splits.Add(tmpSplit.Department, tmpSpan)
                                        Else
                                            Dim Mins As Integer = (tmpSpan.EndTime - tmpSpan.StartTime - SiteUserSettings.Breaks.InsertMins) / 2
                                            Dim BreakStart As clTime = tmpSpan.StartTime + Mins
                                            BreakStart = NearestMinutes(BreakStart, SiteUserSettings.AutoAdjustMins)
                                            tmp.Splits.Add(tmpSplit.Department, New clPeriod(tmpSpan.StartTime, BreakStart))
                                            tmp.Splits.Add(tmpSplit.Department, New clPeriod(BreakStart + SiteUserSettings.Breaks.InsertMins, tmpSpan.EndTime))
                                        End If
                                    End If
                                End If

                                tmpSplit = Nothing
                            Next
                        End If
                    End If
                End If
            Next
        Next
        For Pass As Integer = 0 To 13
            Days(Pass).Sort()
        Next
    End Sub

    ''' <summary>
    ''' Adds the TotalMinutes of every row on the day; rows with no splits add 0.
    ''' </summary>
    Public Function DayRosteredMinutes(DayIndex As Integer) As Integer
        Dim tmp As Integer = 0
        For Row As Integer = 0 To Days(DayIndex).Count - 1
            tmp += Days(DayIndex)(Row).TotalMinutes
        Next
        Return tmp
    End Function

    ''' <summary>
    ''' Counts rows with positive TotalMinutes, so rows without splits are skipped. Each shift or
    ''' submitted row gets its own roster row, so a staff member with two of them on one day is
    ''' counted twice.
    ''' </summary>
    Public Function DailyRosteredStaff(DayIndex As Integer) As Integer
        Dim tmp As Integer = 0
        For Row As Integer = 0 To Days(DayIndex).Count - 1
            If Days(DayIndex)(Row).TotalMinutes > 0 Then tmp += 1
        Next
        Return tmp
    End Function

    ''' <summary>
    ''' Rounds to the nearest multiple of SetMinutes within the hour, measured by the minute field.
    ''' Example with 15: minute 36 leaves 6, which is below 15 \ 2 = 7, so it rounds down to :30;
    ''' minute 37 leaves 7, which is not below 7, so it rounds up by 8 to :45. An exact half with an
    ''' even step, such as 5 of 10, rounds up. A SetMinutes of zero makes Mod throw
    ''' DivideByZeroException.
    ''' </summary>
    Private Function NearestMinutes(SomeTime As clTime, SetMinutes As Integer) As clTime
        Dim Mins As Integer = SomeTime.Minute Mod SetMinutes
        Dim Go As Integer = Mins
        Dim tmp As clTime
        If Go = 0 Then
            tmp = SomeTime
        ElseIf Go < SetMinutes \ 2 Then
            tmp = SomeTime - Go
        Else
            tmp = SomeTime + SetMinutes - Mins
        End If
        Return tmp
    End Function
    ''' <summary>
    ''' In every overload, an empty filter ("" or an empty list) accepts any split list, even an
    ''' empty one. Otherwise the result is True as soon as one split's department matches, so an
    ''' empty split list fails a non-empty filter.
    ''' </summary>
    Private Function SplitsInDepartment(MyList As List(Of clRoster.clSplit), DepartmentFilter As String) As Boolean
        If DepartmentFilter = "" Then Return True
        For Row As Integer = 0 To MyList.Count - 1
            If MyList(Row).Department = DepartmentFilter Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' List form for roster splits: any department in the list matches.
    ''' </summary>
    Private Function SplitsInDepartment(MyList As List(Of clRoster.clSplit), DepartmentFilter As List(Of String)) As Boolean
        If DepartmentFilter.Count = 0 Then Return True
        For Row As Integer = 0 To MyList.Count - 1
            If DepartmentFilter.Contains(MyList(Row).Department) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Single-department form for submitted paid splits; the comparison is an exact string
    ''' equality.
    ''' </summary>
    Private Function SplitsInDepartment(MyList As List(Of clSubmitted.clPaidSplit), DepartmentFilter As String) As Boolean
        If DepartmentFilter = "" Then Return True
        For Row As Integer = 0 To MyList.Count - 1
            If MyList(Row).Department = DepartmentFilter Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' FillFromBudget calls this form with the merged paid splits after zero-time splits are
    ''' removed.
    ''' </summary>
    Private Function SplitsInDepartment(MyList As List(Of clSubmitted.clPaidSplit), DepartmentFilter As List(Of String)) As Boolean
        If DepartmentFilter.Count = 0 Then Return True
        For Row As Integer = 0 To MyList.Count - 1
            If DepartmentFilter.Contains(MyList(Row).Department) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Both FillFromTimesheet overloads call this form with the merged timesheet splits.
    ''' </summary>
    Private Function SplitsInDepartment(MyList As List(Of ObsaTo.Core.Timesheet.Split), DepartmentFilter As List(Of String)) As Boolean
        If DepartmentFilter.Count = 0 Then Return True
        For Row As Integer = 0 To MyList.Count - 1
            If DepartmentFilter.Contains(MyList(Row).Department) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Single-department form for pay splits, with the same empty-filter rule as the others.
    ''' </summary>
    Private Function SplitsInDepartment(MyList As List(Of clPays.clSplit), DepartmentFilter As String) As Boolean
        If DepartmentFilter = "" Then Return True
        For Row As Integer = 0 To MyList.Count - 1
            If MyList(Row).Department = DepartmentFilter Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' List form for pay splits; matching uses List.Contains, so department names must match
    ''' exactly, including case.
    ''' </summary>
    Private Function SplitsInDepartment(MyList As List(Of clPays.clSplit), DepartmentFilter As List(Of String)) As Boolean
        If DepartmentFilter.Count = 0 Then Return True
        For Row As Integer = 0 To MyList.Count - 1
            If DepartmentFilter.Contains(MyList(Row).Department) Then Return True
        Next
        Return False
    End Function
End Class
End Namespace
