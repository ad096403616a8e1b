' Holds a two-week staff roster as fourteen clDay objects, each a list of staff rows whose splits
' are timed pieces of a shift tagged with a department and a role, and answers totals over them.
' Roster-level queries loop over the days and call the matching clDay total, which in turn sums
' the clRow totals, where each split is filtered and the site's break deduction is applied; a
' filter rule changed at row level therefore changes every total above it. clRows and clSplits
' stamp a running API ID on items added through their own Add and Insert overloads, while the
' AddIfNew helpers go to the base list and leave IDs as they are. Editing helpers trim, clear,
' validate roles against pay groups and public holidays, and swap the two weeks; all of them
' change the roster in place except GetWeek2, which works on a clone.
Namespace WelroDex
<Serializable()> Public Class clRoster
    Public SoftwareVersion As String
    'Always two weeks of days
    Public rawDays(13) As clDay
    Public RosterStartDate As DateTime
    Public Audit As New clAudit
    Public StaffCodeOrder As New List(Of String)
    Public IDsAssigned As Boolean = False
    Public BudgetWages As Single = 0
    Public MaximumBudget As Double = 0
    ''' <summary>
    ''' A list of department/budget pairs searched linearly by MaxBudget and
    ''' GetMaxBudgetByDepartment, where the first entry for a department wins; the MaxBudget setter
    ''' updates that entry rather than adding a second one.
    ''' </summary>
    Public MaximumBudgetByDepartment As New List(Of clMaxBudget)
    Public OptAllow As List(Of clOptAllowance)

    ''' <summary>
    ''' A new roster starts with fourteen fresh, empty days, so it has no Nothing days; Published
    ''' still checks for Nothing because rawDays is public and can be replaced.
    ''' </summary>
    Sub New()
        ClearRoster()
    End Sub
    ''' <summary>
    ''' True as soon as any of the fourteen days carries the Published flag; days that are Nothing
    ''' are skipped rather than failing.
    ''' </summary>
    Function Published() As Boolean
        For DayIndex As Integer = 0 To 13
            If Days(DayIndex) Is Nothing Then Continue For
            If Days(DayIndex).Published Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Counts the rows on one day that have more than zero rostered minutes in Department ("" for
    ''' all departments) for the included roles, after break deduction; unassigned rows count too.
    ''' When deptList has entries, a row also needs at least one split whose non-empty department is
    ''' in deptList. Example: a row with a 60-minute Kitchen split and a Bar split is counted for
    ''' Department "Kitchen" and deptList {"Bar"}, because it passes each test through a different
    ''' split.
    ''' </summary>
    Function StaffCountOnDay(ByVal Department As String, ByVal DayIndex As Integer, ByVal RolesToInclude As List(Of String), ByVal deptList As List(Of String)) As Integer
        Dim DayCount As Integer = 0
        Dim AddStaffMember As Boolean = True
        With Days(DayIndex)
            For StaffIndex As Integer = 0 To .Rows.Count - 1
                'if depts selected, roster count will only include staff active in those selected depts for that day:
                If deptList IsNot Nothing AndAlso deptList.Count > 0 Then
                    ' Each row starts unqualified here, and only a matching split lets it be
                    ' counted; when deptList is empty the flag stays True for every row.
                    AddStaffMember = False
                    For SplitIndex As Integer = 0 To .Rows(StaffIndex).Splits.Count - 1
                        With .Rows(StaffIndex).Splits(SplitIndex)
                            ' A split with an empty department never satisfies the filter, even
                            ' when "" is in deptList.
                            If .Department <> "" AndAlso deptList.Contains(.Department) Then
                                AddStaffMember = True
                                Exit For
                            End If
                        End With
                    Next
                End If
                'now count staff on day:
                If Days(DayIndex).Rows(StaffIndex).MinutesRostered(Department, RolesToInclude) > 0 Then If AddStaffMember Then DayCount += 1
            Next
        End With
        Return DayCount
    End Function
    ''' <summary>
    ''' Same count as the single-department overload, except that the minutes test accepts a split
    ''' in any of Departments, and an empty Departments list counts every department, as
    ''' clRow.MinutesRostered(List, roles) decides.
    ''' </summary>
    Function StaffCountOnDay(ByVal Departments As List(Of String), ByVal DayIndex As Integer, ByVal RolesToInclude As List(Of String), ByVal deptList As List(Of String)) As Integer
        Dim DayCount As Integer = 0
        Dim AddStaffMember As Boolean = True
        With Days(DayIndex)
            For StaffIndex As Integer = 0 To .Rows.Count - 1
                'if depts selected, roster count will only include staff active in those selected depts for that day:
                If deptList IsNot Nothing AndAlso deptList.Count > 0 Then
                    AddStaffMember = False
                    For SplitIndex As Integer = 0 To .Rows(StaffIndex).Splits.Count - 1
                        With .Rows(StaffIndex).Splits(SplitIndex)
                            If .Department <> "" AndAlso deptList.Contains(.Department) Then
                                AddStaffMember = True
                                Exit For
                            End If
                        End With
                    Next
                End If
                'now count staff on day:
                If Days(DayIndex).Rows(StaffIndex).MinutesRostered(Departments, RolesToInclude) > 0 Then If AddStaffMember Then DayCount += 1
            Next
        End With
        Return DayCount
    End Function
    ''' <summary>
    ''' Default property. The getter sums the budgets of every entry for "", returns the first
    ''' entry's budget for any other name, and gives 0 for an unknown name. Example: entries
    ''' Kitchen=100 and Bar=250 give MaxBudget("")=350 and MaxBudget("Floor")=0. The setter updates
    ''' the first entry for Department or appends a new one, so setting "" stores an entry keyed ""
    ''' that the "" getter then adds into its sum.
    ''' </summary>
    Default Property MaxBudget(ByVal Department As String) As Single
        Get
            Dim TotalBudget As Single = 0
            Dim MinIndex, MaxIndex As Integer
            If Department = "" Then
                MinIndex = 0
                MaxIndex = MaximumBudgetByDepartment.Count - 1
            Else
                For c As Integer = 0 To MaximumBudgetByDepartment.Count - 1
                    If MaximumBudgetByDepartment(c).Department = Department Then
                        Return MaximumBudgetByDepartment(c).Budget
                    End If
                Next
                Return 0
            End If
            ' Only reached for Department = "", because the named branch always returns from
            ' inside its search.
            For c As Integer = MinIndex To MaxIndex
                TotalBudget += MaximumBudgetByDepartment(c).Budget
            Next
            Return TotalBudget
        End Get
        Set(ByVal Value As Single)
            'used when applying changes into roster
            Dim Budget As New clMaxBudget
            For SearchIndex As Integer = 0 To MaximumBudgetByDepartment.Count - 1
                If MaximumBudgetByDepartment(SearchIndex).Department = Department Then
                    MaximumBudgetByDepartment(SearchIndex).Budget = Value
                    Return
                End If
            Next
            Budget.Department = Department
            Budget.Budget = Value
            MaximumBudgetByDepartment.Add(Budget)
        End Set
    End Property
    ''' <summary>
    ''' Reports whether any of the fourteen days has non-blank notes. It uses the Department key
    ''' when notes are kept per department, and otherwise the "" key that holds the whole day's
    ''' notes. Days are indexed directly, so every day must be present.
    ''' </summary>
    Function ContainsDailyNotes(ByVal Department As String, ByVal SeparateNotesByDepartment As Boolean) As Boolean
        If SeparateNotesByDepartment Then
            For DayIndex As Integer = 0 To 13
                With Days(DayIndex)
                    'seperate notes by dept so check only against that dept:
                    If .DeptNotes(Department).Trim <> "" Then Return True
                End With
            Next
        Else 'include all notes in department:
            For DayIndex As Integer = 0 To 13
                With Days(DayIndex)
                    'not seperate days by dept so send entire days worth of notes:
                    If .DeptNotes("") IsNot Nothing AndAlso .DeptNotes("").Trim <> "" Then Return True
                End With
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' With separate notes this succeeds when any department in Departments has non-blank notes on
    ''' any day, so an empty list never matches; the shared-notes branch ignores the list entirely.
    ''' </summary>
    Function ContainsDailyNotes(ByVal Departments As List(Of String), ByVal SeparateNotesByDepartment As Boolean) As Boolean
        If SeparateNotesByDepartment Then
            For DayIndex As Integer = 0 To 13
                With Days(DayIndex)
                    'seperate notes by dept so check only against that dept:
                    For Each Department As String In Departments
                        If .DeptNotes(Department).Trim <> "" Then Return True
                    Next
                End With
            Next
        Else 'include all notes in department:
            For DayIndex As Integer = 0 To 13
                With Days(DayIndex)
                    'not seperate days by dept so send entire days worth of notes:
                    If .DeptNotes("") IsNot Nothing AndAlso .DeptNotes("").Trim <> "" Then Return True
                End With
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns a copy made by Clone with its weeks swapped: days 7 to 13 become days 0 to 6, and
    ''' the copy's original first week moves to 7 to 13. Me is not changed. Example: the copy's day
    ''' 0 is a clone of day 7, and its day 7 is the copy's former day 0.
    ''' </summary>
    Public Function GetWeek2() As clRoster
        GetWeek2 = Clone(Me)
        Dim tmpDay As clDay
        For DayIndex As Integer = 0 To 6
            ' The copy's first-week day is kept aside before it is overwritten, so it can be
            ' placed into the second week of the same copy.
            tmpDay = GetWeek2.rawDays(DayIndex)
            GetWeek2.rawDays(DayIndex) = Clone(GetWeek2.rawDays(DayIndex + 7))
            GetWeek2.rawDays(DayIndex + 7) = tmpDay
        Next
    End Function
    ''' <summary>
    ''' Overwrites days 7 to 13 with clones of FromRoster's days 0 to 6, which is where GetWeek2
    ''' puts the second week. Days 0 to 6 of Me are untouched, and FromRoster must have all of its
    ''' first-week days.
    ''' </summary>
    Public Sub SetSecondWeek(ByVal FromRoster As clRoster)
        'copies second week in FromRoster into self
        For DayIndex As Integer = 7 To 13
            Me.rawDays(DayIndex) = Clone(FromRoster.rawDays(DayIndex - 7))
        Next
    End Sub
    ''' <summary>
    ''' Replaces all fourteen days with new clDay objects, dropping rows, sales, notes, child counts
    ''' and published flags together; budgets, the audit and the other roster fields are kept.
    ''' </summary>
    Private Sub ClearRoster()
        For DayIndex As Integer = 0 To 13
            rawDays(DayIndex) = New clDay
        Next
    End Sub
    ''' <summary>
    ''' Public entry to ClearRoster. It resets whole days, whereas clDay.Clear with a department
    ''' filter removes only the matching splits.
    ''' </summary>
    Public Sub Clear()
        ClearRoster()
    End Sub

    ''' <summary>
    ''' Keeps only the splits whose department equals Department on all fourteen days, and deletes
    ''' every row left without splits, including rows that had none before. An empty Department
    ''' leaves the roster unchanged. Both loops run backwards so that RemoveAt does not skip the
    ''' element that slides into the freed index.
    ''' </summary>
    Public Sub TrimToDepartment(ByVal Department As String)
        If Department = "" Then Exit Sub
        Dim Row As clRoster.clRow
        For dayCount As Integer = 0 To 13
            With Me.Days(dayCount)
                For StaffCount As Integer = .Rows.Count - 1 To 0 Step -1
                    Row = .Rows(StaffCount)
                    For SplitCount As Integer = Row.Splits.Count - 1 To 0 Step -1
                        If Row.Splits(SplitCount).Department <> Department Then Row.Splits.RemoveAt(SplitCount) 'REMOVE SPLITS WHICH ARE NOT IN SELECTED DEPARTMENT
                    Next
                    If Row.Splits.Count = 0 Then .Rows.RemoveAt(StaffCount) 'REMOVE ROWS WHICH HAVE NO SPLITS
                Next
            End With
        Next
    End Sub
    ''' <summary>
    ''' Blanks, without deleting splits, any role a staff member can no longer hold; unassigned rows
    ''' are skipped. For each split that has a role: a missing pay group clears the role; a role
    ''' absent from the group's role set clears it unless the name is a site allowance; otherwise
    ''' PubHolAndDayIsValid decides. When isTemplateorRotating is True that holiday and weekday test
    ''' is not run, so only the pay-group checks apply.
    ''' </summary>
    Public Sub ValidateRoles(ByVal stfUse As clStaff, ByVal StartDate As DateTime, ByVal isTemplateorRotating As Boolean)
        'removes roles from roster if staff members not setup for them. Can happen if:
        '   -roles contracts have changed (a contract not storing the roles)

        'Also checks if the role is not applicable on a weekday and removes the role if that's the case
        Dim payUse As clGroups.clPayGroup
        ' The pay group set in force on StartDate is used. If that lookup throws, the set in force
        ' now is used instead, and any failure of that second lookup propagates.
        Try
            payUse = Groups.At(StartDate)
        Catch ex As Exception
            payUse = Groups.At(Now)
        End Try
        Dim examinedRow As clRoster.clRow
        Dim grp As clGroups.clGroup
        Dim RoleIndex As Integer
        For dayIndex As Integer = 0 To 13
            For staffIndex As Integer = 0 To Days(dayIndex).Rows.Count - 1
                examinedRow = Days(dayIndex).Rows(staffIndex)
                If examinedRow.StaffCode <> "" Then
                    ' Only RoleType is written in this loop, so the number and order of splits are
                    ' preserved.
                    For splitIndex As Integer = examinedRow.Splits.Count - 1 To 0 Step -1
                        If examinedRow.Splits(splitIndex).RoleType <> "" Then
                            grp = GetPayGroup(stfUse, examinedRow.StaffCode, payUse)
                            If grp Is Nothing Then
                                'remove role type (do not remove split, will be dealt with by validate staff codes)
                                examinedRow.Splits(splitIndex).RoleType = ""
                            Else
                                'validate role by name:
                                RoleIndex = payUse.IndexOfRole(examinedRow.Splits(splitIndex).RoleType, grp.Name)
                                ' -1 means the role name was not found for the group's name in
                                ' payUse; names in the site allowance list keep their role even
                                ' then.
                                If RoleIndex = -1 Then
                                    'role does not exist in this staff members role set and is not an allowance. clear roletype from split
                                    If SiteSettings.Allowances.IndexOf(examinedRow.Splits(splitIndex).RoleType) = -1 Then
                                        examinedRow.Splits(splitIndex).RoleType = ""
                                    End If
                                ElseIf Not isTemplateorRotating Then
                                    ' Only reached with a known role index, which the holiday and
                                    ' weekday test needs in order to read the role's flags.
                                    If Not PubHolAndDayIsValid(StartDate, dayIndex, payUse, RoleIndex, examinedRow.Splits(splitIndex)) Then
                                        examinedRow.Splits(splitIndex).RoleType = ""
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next staffIndex
        Next dayIndex
    End Sub
    ''' <summary>
    ''' Decides whether the role at RoleIndex may stay on Split, which sits on roster day DayIndex
    ''' counted from StartDate. A public-holiday-only role needs the split wholly inside one holiday
    ''' period of that day. A not-on-holidays role must have no overlap minutes with any holiday
    ''' period. In every case the role must not be marked not-applicable on the weekday of the
    ''' split's start, nor on the weekday of its end.
    ''' </summary>
    Private Function PubHolAndDayIsValid(ByVal StartDate As DateTime, ByVal DayIndex As Integer, ByVal payUse As clGroups.clPayGroup, ByVal RoleIndex As Integer, ByVal Split As clRoster.clSplit) As Boolean
        'this function returns true if role can be applied on the pub hol that the split is rostered on and on the chosen weekday.
        'If not, return false.

        Dim phPeriods As List(Of clPeriod) = GetDaysParts(StartDate.AddDays(DayIndex), PubHols, LocHols, True, Nothing)
        Dim phPeriod As clPeriod
        Dim phWithShiftMatchFound As Boolean
        Dim splitDate As DateTime
        Dim startDaysDiff As Integer, endDaysDiff As Integer
        ' The split as a dated period. Its start and end are converted against the split's day
        ' with ToDate, the same conversion used below for the weekday offsets.
        phPeriod = New clPeriod(StartDate.AddDays(DayIndex),
                                Split.Span.StartTime.ToDate(StartDate.AddDays(DayIndex), False),
                                Split.Span.EndTime.ToDate(StartDate.AddDays(DayIndex), False))
        If payUse.Roles(RoleIndex).ApplicPHOnly Then
            'role only applicable on a pub hol so the split must be contained in one
            phWithShiftMatchFound = False
            For periodDateIndex As Integer = 0 To phPeriods.Count - 1
                ' Contains(..., True) must hold for at least one holiday period; a partial overlap
                ' with a holiday is not enough for a holiday-only role.
                If phPeriods(periodDateIndex).Contains(phPeriod, True) Then
                    phWithShiftMatchFound = True
                    Exit For
                End If
            Next
            If phWithShiftMatchFound = False Then Return False
        ElseIf payUse.Roles(RoleIndex).ApplicNotPH Then
            'role not applicable on a pub hol so the split must not overlap one
            For periodDateIndex As Integer = 0 To phPeriods.Count - 1
                If phPeriods(periodDateIndex).OverlapMinutes(phPeriod) > 0 Then Return False
            Next
        End If
        'check if role not applic on chosen weekday.
        splitDate = Split.Span.StartTime.ToDate(StartDate.AddDays(DayIndex), False)
        ' Whole days from the roster start to the split's start date. Example: a split on DayIndex
        ' 5 gives 5, which is then mapped to a Monday-based weekday index using the configured
        ' starting weekday.
        startDaysDiff = CInt((splitDate.Date - StartDate.Date).TotalDays)
        splitDate = Split.Span.EndTime.ToDate(StartDate.AddDays(DayIndex), False)
        ' The same offset for the end date. It differs from the start offset only when the
        ' converted end falls on a later date; a split on day 2 that ToDate ends on the next date
        ' gives 2 and 3, so both weekdays are checked.
        endDaysDiff = CInt((splitDate.Date - StartDate.Date).TotalDays)
        ' NADays is indexed by the Monday-based weekday, and a True entry at the start weekday
        ' rejects the role at once.
        If payUse.Roles(RoleIndex).NADays(ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, startDaysDiff)) Then Return False
        ' Reaching here means the start weekday is allowed, so the result is simply whether the
        ' end weekday is allowed too.
        If Not payUse.Roles(RoleIndex).NADays(ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, endDaysDiff)) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Deletes splits whose span has zero or negative minutes on all fourteen days, walking each
    ''' row's splits backwards for RemoveAt. Rows are kept even if this leaves them empty.
    ''' </summary>
    Public Sub KillZeroLengthAndNegativeSplits()
        For Dayindex As Integer = 0 To 13
            With Days(Dayindex)
                For StaffIndex As Integer = 0 To .Rows.Count - 1
                    For SplitIndex As Integer = .Rows(StaffIndex).Splits.Count - 1 To 0 Step -1
                        If .Rows(StaffIndex).Splits(SplitIndex).Span.Minutes <= 0 Then
                            .Rows(StaffIndex).Splits.RemoveAt(SplitIndex)
                        End If
                    Next
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Raw accessor with no bounds check: indexes outside 0 to 13 throw from the array. The
    ''' returned clDay is the stored object, so changes made through it alter the roster.
    ''' </summary>
    Public Function Days(ByVal Index As Integer) As clDay
        Return rawDays(Index)
    End Function
    ''' <summary>
    ''' True if the staff member has a split in Department on any day within the roster length,
    ''' which is fourteen days when FortnightlyRoster is on and otherwise the first seven. Only the
    ''' first row with the staff code is examined on each day, because Rows.IndexOf returns the
    ''' first match.
    ''' </summary>
    Function StaffCodeRosteredInDepartment(ByVal StaffCode As String, ByVal Department As String) As Boolean
        Dim DayCount, RowIndex, SplitIndex, MaxSplitIndex As Integer
        ' IIf returns Object, so the loop bound of 13 or 6 is converted at run time; IIf evaluates
        ' both arms, which does nothing here because both are constants.
        For DayCount = 0 To IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
            RowIndex = Days(DayCount).Rows.IndexOf(StaffCode)
            If RowIndex = -1 Then Continue For
            MaxSplitIndex = Days(DayCount).Rows(RowIndex).Splits.Count - 1
            For SplitIndex = 0 To MaxSplitIndex
                If Days(DayCount).Rows(RowIndex).Splits(SplitIndex).Department = Department Then
                    StaffCodeRosteredInDepartment = True
                    Exit Function
                End If
            Next
        Next
        StaffCodeRosteredInDepartment = False
    End Function
    ''' <summary>
    ''' List form of the department test: a split matches when its department is one of Departments.
    ''' An empty list therefore never matches here, unlike the minute totals, where an empty list
    ''' means every department.
    ''' </summary>
    Function StaffCodeRosteredInDepartment(ByVal StaffCode As String, ByVal Departments As List(Of String)) As Boolean
        Dim DayCount, RowIndex, SplitIndex, MaxSplitIndex As Integer
        For DayCount = 0 To IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
            RowIndex = Days(DayCount).Rows.IndexOf(StaffCode)
            If RowIndex = -1 Then Continue For
            MaxSplitIndex = Days(DayCount).Rows(RowIndex).Splits.Count - 1
            For SplitIndex = 0 To MaxSplitIndex
                If Departments.Contains(Days(DayCount).Rows(RowIndex).Splits(SplitIndex).Department) Then
                    StaffCodeRosteredInDepartment = True
                    Exit Function
                End If
            Next
        Next
        StaffCodeRosteredInDepartment = False
    End Function
    ''' <summary>
    ''' Sums over all fourteen days, regardless of the FortnightlyRoster setting. With StaffCode ""
    ''' every row counts, including unassigned ones; otherwise only rows with that code count. Role
    ''' rules and break deduction come from clRow.MinutesRostered.
    ''' </summary>
    Public ReadOnly Property MinutesRostered(ByVal RolesToInclude As List(Of String), Optional ByVal StaffCode As String = "") As Long
        Get
            Dim TotalMinutes As Long = 0
            Dim count As Integer
            ' count starts at 0 by default, and the post-test loop runs exactly fourteen times,
            ' for indexes 0 to 13.
            Do
                If StaffCode = "" Then
                    TotalMinutes += rawDays(count).MinutesRostered(RolesToInclude)
                Else
                    TotalMinutes += rawDays(count).MinutesRostered(StaffCode, RolesToInclude)
                End If
                count += 1
            Loop While count <= 13
            Return TotalMinutes
        End Get
    End Property
    ''' <summary>
    ''' Fourteen-day total for one staff member that counts every split whatever its role, less
    ''' break deductions. ExcludeDays must have at least fourteen entries, and a True entry skips
    ''' that day. The Long sum is narrowed to Integer on return.
    ''' </summary>
    Public ReadOnly Property MinutesRosteredIncludingRoles(ByVal StaffCode As String, ByVal ExcludeDays As Boolean()) As Integer
        Get
            Dim TotalMinutes As Long = 0
            Dim Index As Integer = 0
            While Index <= 13
                If Not ExcludeDays(Index) Then TotalMinutes += rawDays(Index).MinutesRosteredIncludingRoles(StaffCode)
                Index += 1
            End While
            Return CInt(TotalMinutes)
        End Get
    End Property
    ''' <summary>
    ''' Total over the roster length, fourteen days when FortnightlyRoster is on and seven
    ''' otherwise. "" means every department, through clDay.MinutesRostered; a name goes to
    ''' clDay.MinutesRosteredForDepartment, which keeps only splits in that department.
    ''' </summary>
    Public ReadOnly Property MinutesRosteredForDepartment(ByVal DepartmentFilter As String, ByVal RolesToInclude As List(Of String)) As Long
        Get
            Dim TotalMinutes As Long = 0
            For dayCount = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                If DepartmentFilter = "" Then
                    TotalMinutes += rawDays(dayCount).MinutesRostered(RolesToInclude)
                Else
                    TotalMinutes += rawDays(dayCount).MinutesRosteredForDepartment(DepartmentFilter, RolesToInclude)
                End If
            Next
            Return TotalMinutes
        End Get
    End Property
    ''' <summary>
    ''' List form: an empty DepartmentFilter means every department, and a non-empty one keeps
    ''' splits in any listed department. Splits with a role outside RolesToInclude are dropped,
    ''' while splits without a role always count.
    ''' </summary>
    Public ReadOnly Property MinutesRosteredForDepartment(ByVal DepartmentFilter As List(Of String), ByVal RolesToInclude As List(Of String)) As Long
        Get
            Dim TotalMinutes As Long = 0
            For dayCount = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                If DepartmentFilter.Count = 0 Then
                    TotalMinutes += rawDays(dayCount).MinutesRostered(RolesToInclude)
                Else
                    TotalMinutes += rawDays(dayCount).MinutesRosteredForDepartment(DepartmentFilter, RolesToInclude)
                End If
            Next
            Return TotalMinutes
        End Get
    End Property
    ''' <summary>
    ''' Like the list form above but ignoring roles: every split counts whatever its RoleType, with
    ''' only the break deduction applied.
    ''' </summary>
    Public ReadOnly Property TotalMinutesRosteredForDepartment(ByVal DepartmentFilter As List(Of String)) As Long
        Get
            Dim TotalMinutes As Long = 0
            For dayCount = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                If DepartmentFilter.Count = 0 Then
                    TotalMinutes += rawDays(dayCount).TotalMinutesRostered
                Else
                    TotalMinutes += rawDays(dayCount).TotalMinutesRosteredForDepartment(DepartmentFilter)
                End If
            Next
            Return TotalMinutes
        End Get
    End Property
    ''' <summary>
    ''' Always sums all fourteen days, unlike the department totals that follow FortnightlyRoster.
    ''' An empty DepartmentFilter falls back to the staff member's total over every department.
    ''' </summary>
    Public ReadOnly Property MinutesRosteredForStaffMemberInDepartment(ByVal StaffCode As String, ByVal DepartmentFilter As String, ByVal RolesToInclude As List(Of String)) As Long
        Get
            Dim TotalMinutes As Long = 0
            For dayCount As Integer = 0 To 13
                If DepartmentFilter = "" Then
                    TotalMinutes += rawDays(dayCount).MinutesRostered(StaffCode, RolesToInclude)
                Else
                    TotalMinutes += rawDays(dayCount).MinutesRosteredForStaffMemberInDepartment(StaffCode, DepartmentFilter, RolesToInclude)
                End If
            Next
            Return TotalMinutes
        End Get
    End Property
    ''' <summary>
    ''' List form of the staff total. When departments are given, only the first row with the staff
    ''' code is counted on each day, while the empty-list fallback sums every row with that code.
    ''' </summary>
    Public ReadOnly Property MinutesRosteredForStaffMemberInDepartment(ByVal StaffCode As String, ByVal DepartmentFilter As List(Of String), ByVal RolesToInclude As List(Of String)) As Long
        Get
            Dim TotalMinutes As Long = 0
            For dayCount = 0 To 13
                If DepartmentFilter.Count = 0 Then
                    TotalMinutes += rawDays(dayCount).MinutesRostered(StaffCode, RolesToInclude)
                Else
                    TotalMinutes += rawDays(dayCount).MinutesRosteredForStaffMemberInDepartment(StaffCode, DepartmentFilter, RolesToInclude)
                End If
            Next
            Return TotalMinutes
        End Get
    End Property
    ''' <summary>
    ''' Sums ProjectedSales over fourteen days. For "" it totals every department on each day only
    ''' when the site's sales-by-department setting is on; otherwise it reads the entries stored
    ''' under "".
    ''' </summary>
    Public ReadOnly Property TotalSales(ByVal Department As String) As Single
        Get
            Dim SalesTotal As Single = 0
            For DayIndex = 0 To 13
                SalesTotal += Days(DayIndex).ProjectedSales(Department)
            Next
            Return SalesTotal
        End Get
    End Property
    ''' <summary>
    ''' Exact lookup of Department, returning the first entry's budget or 0. Unlike the MaxBudget
    ''' getter, "" is matched literally and is not summed. Example: with entries Kitchen=100 and
    ''' Bar=250, "" gives 0 here but 350 through MaxBudget.
    ''' </summary>
    Public Function GetMaxBudgetByDepartment(ByVal Department As String) As Single
        Dim Start As Integer, Finish As Integer
        Start = 0
        Finish = MaximumBudgetByDepartment.Count - 1
        For Index As Integer = Start To Finish
            If MaximumBudgetByDepartment(Index).Department = Department Then
                Return MaximumBudgetByDepartment(Index).Budget
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Marked NonSerialized, so this field is Nothing after the roster is deserialized; the
    ''' property below recreates it on demand.
    ''' </summary>
    <NonSerialized()> Private _costingSubmitted As Dictionary(Of String, Single)

    ''' <summary>
    ''' The maximum budget entered for each day on the budget view, keyed by the day column's
    ''' heading. Kept with the roster while it is open; not stored with it.
    ''' </summary>
    Public ReadOnly Property CostingSubmitted As Dictionary(Of String, Single)
        Get
            ' Lazy creation means callers never see Nothing, though a freshly deserialized roster
            ' starts with an empty dictionary.
            If _costingSubmitted Is Nothing Then _costingSubmitted = New Dictionary(Of String, Single)
            Return _costingSubmitted
        End Get
    End Property

    ''' <summary>
    ''' One roster day: staff rows plus per-department sales, notes and child counts. Each of those
    ''' is a list of department-keyed entries, where lookups return the first match and setters
    ''' update that match or append a new entry.
    ''' </summary>
    <Serializable()> Public Class clDay
        Public Rows As New clRows
        Public rawProjSales As New List(Of clSales)
        Public rawOverrideActSales As New List(Of clSales)
        Public Notes As String
        ''' <summary>
        ''' Whole-day notes live under the "" key of this list, alongside the per-department
        ''' entries. The note accessors allow the list to be Nothing and create it on first write.
        ''' </summary>
        Public rawDeptNotes As New List(Of clRoster.clDeptNotes)
        Public rawChildCount As New List(Of clChildCount)
        Public Published As Boolean
        ''' <summary>The day's notes for one department ("" for the whole day's notes).</summary>
        Public ReadOnly Property Item(ByVal Department As String) As String
            Get
                Return DeptNotes(Department)
            End Get
        End Property

        ''' <summary>The day's notes of the listed departments, one per line.</summary>
        Public ReadOnly Property Item(ByVal Departments As List(Of String)) As String
            Get
                Return DeptNotes(Departments)
            End Get
        End Property

        ''' <summary>
        ''' Default property. The getter returns the first entry whose key equals Department, or ""
        ''' when there is none or the list is Nothing; "" is itself a valid key. The setter
        ''' overwrites that entry or appends one, so a key stays unique while it is written only
        ''' through here.
        ''' </summary>
        Default Public Property DeptNotes(ByVal Department As String) As String
            Get
                Dim MaxIndex As Integer
                If rawDeptNotes Is Nothing Then Return ""
                MaxIndex = rawDeptNotes.Count - 1
                Dim DeptIndex As Integer = 0

                While DeptIndex <= MaxIndex
                    If rawDeptNotes(DeptIndex).Dept = Department Then
                        Return rawDeptNotes(DeptIndex).Notes
                    End If
                    DeptIndex += 1
                End While
                Return ""
            End Get
            Set(ByVal Value As String)
                If rawDeptNotes Is Nothing Then rawDeptNotes = New List(Of clRoster.clDeptNotes)
                Dim tmpDeptNotes As clDeptNotes
                Dim MaxDeptIndex As Integer
                MaxDeptIndex = rawDeptNotes.Count - 1
                For DeptIndex As Integer = 0 To MaxDeptIndex
                    If rawDeptNotes(DeptIndex).Dept = Department Then
                        rawDeptNotes(DeptIndex).Notes = Value
                        Return
                    End If
                Next
                tmpDeptNotes = New clDeptNotes(Department, Value)
                rawDeptNotes.Add(tmpDeptNotes)
            End Set
        End Property
        ''' <summary>
        ''' The getter joins the notes of every entry whose key is in Departments, in stored order
        ''' rather than the order of the list, with a line break between entries; an empty list
        ''' yields "". Example: Kitchen "a" stored before Bar "b" gives "a", a line break, then "b".
        ''' The setter writes only when exactly one department is given.
        ''' </summary>
        Default Public Property DeptNotes(ByVal Departments As List(Of String)) As String
            Get
                Dim Notes As String
                If rawDeptNotes Is Nothing Then Return ""
                Notes = ""
                For deptNoteIndex As Integer = 0 To rawDeptNotes.Count - 1
                    If Departments.Contains(rawDeptNotes(deptNoteIndex).Dept) Then
                        ' A separator is added only once text has accumulated, so empty notes
                        ' ahead of the first non-empty one add no blank lines.
                        If Notes <> "" Then Notes &= vbNewLine
                        Notes &= rawDeptNotes(deptNoteIndex).Notes
                    End If
                Next
                Return Notes

            End Get
            Set(ByVal Value As String)
                Dim tmpDeptNotes As clDeptNotes
                If rawDeptNotes Is Nothing Then rawDeptNotes = New List(Of clDeptNotes)
                ' With zero or several departments the assignment is dropped without any error.
                If Departments.Count = 1 Then
                    For DeptIndex = 0 To rawDeptNotes.Count - 1
                        If rawDeptNotes(DeptIndex).Dept = Departments(0) Then
                            rawDeptNotes(DeptIndex).Notes = Value
                            Exit Property
                        End If
                    Next
                    tmpDeptNotes = New clDeptNotes(Departments(0), Value)
                    rawDeptNotes.Add(tmpDeptNotes)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Child count per department, 0 when missing. The setter updates the first matching entry
        ''' or appends one, creating the list if it is Nothing.
        ''' </summary>
        Public Property ChildCount(ByVal Department As String) As Integer
            Get
                Dim MaxIndex As Integer
                If rawChildCount Is Nothing Then Return 0
                MaxIndex = rawChildCount.Count - 1

                For ChildIndex = 0 To MaxIndex
                    If rawChildCount(ChildIndex).Dept = Department Then
                        Return rawChildCount(ChildIndex).Children
                    End If
                Next
                Return 0

            End Get
            Set(ByVal Value As Integer)
                Dim tmpChildCount As clChildCount
                Dim MaxIndex As Integer
                If rawChildCount Is Nothing Then
                    rawChildCount = New List(Of clChildCount)
                End If

                MaxIndex = rawChildCount.Count - 1
                For dept = 0 To MaxIndex
                    If rawChildCount(dept).Dept = Department Then
                        rawChildCount(dept).Children = Value
                        Exit Property
                    End If
                Next
                tmpChildCount = New clChildCount(Department, Value)
                rawChildCount.Add(tmpChildCount)

            End Set
        End Property
        ''' <summary>
        ''' Clear drops every row, whereas the filtered overloads remove matching splits and then
        ''' any row left empty.
        ''' </summary>
        Sub Clear()
            ClearRows()
        End Sub
        Sub Clear(ByVal DepartmentFilter As String)
            ClearRows(DepartmentFilter)
        End Sub
        Sub Clear(ByVal DepartmentFilter As List(Of String))
            ClearRows(DepartmentFilter)
        End Sub

        ''' <summary>
        ''' Staff-hours over the hour from StartTime. Each split in the department ("" for all)
        ''' whose role is empty or listed adds its overlap minutes with that hour, and the sum is
        ''' divided by 60 and rounded to two places. Unassigned rows count, and no break deduction
        ''' applies. Example: overlaps of 60, 60 and 30 minutes give 150/60 = 2.5.
        ''' </summary>
        Public ReadOnly Property StaffRosteredForHour(ByVal StartTime As clTime, ByVal DepartmentFilter As String, ByVal CountedRoles As List(Of String)) As Single
            Get
                ' StartTime + 60 gives the end of the hour; the period is built once and reused
                ' for every split.
                Dim rosteredPeriod As clPeriod = New clPeriod(StartTime, StartTime + 60)
                Dim TotalMinutes As Integer = 0
                For staffCount As Integer = 0 To Rows.Count - 1
                    For splitCount As Integer = 0 To Rows(staffCount).Splits.Count - 1
                        With Rows(staffCount).Splits(splitCount)
                            If .RoleType = "" OrElse CountedRoles.Contains(.RoleType) Then
                                If DepartmentFilter = "" OrElse .Department = DepartmentFilter Then
                                    TotalMinutes += .Span.OverlapMinutes(rosteredPeriod)
                                End If
                            End If
                        End With
                    Next
                Next
                Return Math.Round(TotalMinutes / 60, 2)
            End Get
        End Property
        ''' <summary>
        ''' With the site setting off, "" is looked up as an ordinary key, so site-level sales are
        ''' read from an entry stored under "" rather than summed.
        ''' </summary>
        Public Property ProjectedSales(ByVal Department As String) As Single
            Get
                Dim DepartmentSales As Single
                Dim MaxIndex As Integer
                Dim DeptIndex As Integer

                'if dept = "" and site level sales are by department then add up and return the sales of all departments
                'otherwise return the sales for the selected department, or 0 if there are none
                If Department = "" AndAlso SiteSettings.SiteLevelSalesByDepartment Then
                    DepartmentSales = 0
                    MaxIndex = rawProjSales.Count - 1
                    For DeptIndex = 0 To MaxIndex
                        DepartmentSales += rawProjSales(DeptIndex).Sales
                    Next
                    Return DepartmentSales
                End If
                'return sales for selected department:
                MaxIndex = rawProjSales.Count - 1
                For DeptIndex = 0 To MaxIndex
                    If rawProjSales(DeptIndex).Department = Department Then
                        Return rawProjSales(DeptIndex).Sales
                    End If
                Next
                Return 0
            End Get
            Set(ByVal value As Single)
                'used when applying changes into roster
                Dim ProjectedSalesData As New clSales()
                ' Update-or-append keeps one entry per department; the new clSales is used only
                ' when no entry matches.
                For SearchIndex As Integer = 0 To rawProjSales.Count - 1
                    If rawProjSales(SearchIndex).Department = Department Then
                        rawProjSales(SearchIndex).Sales = value
                        Return
                    End If
                Next
                ProjectedSalesData.Department = Department
                ProjectedSalesData.Sales = value
                rawProjSales.Add(ProjectedSalesData)
            End Set
        End Property
        ''' <summary>
        ''' Returns the earliest first-split start over the rows, taking only assigned rows unless
        ''' IncludeUnassignedShifts is True. It starts from 24:00, so a day with no qualifying
        ''' splits returns 24:00. Only Splits(0) of each row is read, so it depends on splits being
        ''' in start-time order, as SortSplits leaves them.
        ''' </summary>
        Public Function EarliestRosteredStart(ByVal IncludeUnassignedShifts As Boolean) As clTime
            'used to get start and finish time for printing
            Dim MaxIndex As Integer
            Dim StartTime As clTime
            StartTime = New clTime(24, 0)

            MaxIndex = Rows.Count - 1

            For StaffIndex = 0 To MaxIndex
                If Rows(StaffIndex).StaffCode <> "" OrElse IncludeUnassignedShifts Then
                    If Rows(StaffIndex).Splits.Count > 0 AndAlso Rows(StaffIndex).Splits(0).Span.StartTime < StartTime Then
                        StartTime = Rows(StaffIndex).Splits(0).Span.StartTime
                    End If
                End If
            Next
            Return StartTime
        End Function
        ''' <summary>
        ''' Mirror of EarliestRosteredStart: it reads each qualifying row's last split end, starting
        ''' from 0:00, which is returned when no row qualifies.
        ''' </summary>
        Public Function LatestRosteredFinish(ByVal IncludeUnassignedShifts As Boolean) As clTime
            'used to get start and finish time for printing
            Dim LastIndex As Integer
            LatestRosteredFinish = New clTime(0, 0)
            LastIndex = Rows.Count - 1
            For StaffIndex = 0 To LastIndex
                If Rows(StaffIndex).StaffCode <> "" OrElse IncludeUnassignedShifts Then
                    If Rows(StaffIndex).Splits.Count > 0 AndAlso Rows(StaffIndex).Splits(Rows(StaffIndex).Splits.Count - 1).Span.EndTime > LatestRosteredFinish Then
                        LatestRosteredFinish = Rows(StaffIndex).Splits(Rows(StaffIndex).Splits.Count - 1).Span.EndTime
                    End If
                End If
            Next
        End Function
        Public Property OverrideActualSales(ByVal Department As String) As Single
            Get
                'if dept = "" then add up and return dept sales
                'if dept <> "" then returns dept sales for that dept, or 0 if none
                Dim DepartmentSales As Single
                Dim MaxIndex As Integer
                Dim DeptIndex As Integer
                If Department = "" Then
                    DepartmentSales = 0
                    MaxIndex = rawOverrideActSales.Count - 1
                    For DeptIndex = 0 To MaxIndex
                        DepartmentSales += rawOverrideActSales(DeptIndex).Sales
                    Next
                    Return DepartmentSales
                Else 'Department not "":
                    'return sales for selected department:
                    DeptIndex = 0
                    MaxIndex = rawOverrideActSales.Count - 1
                    Do Until DeptIndex > MaxIndex
                        If rawOverrideActSales(DeptIndex).Department = Department Then
                            Return rawOverrideActSales(DeptIndex).Sales
                        End If
                        DeptIndex += 1
                    Loop

                    Return 0
                End If
            End Get
            Set(ByVal value As Single)
                'used when applying changes into roster

                Dim OverrideActualSalesData As clSales
                Dim MaxIndex As Integer
                Dim DeptIndex As Integer

                ' Setting "" discards every department entry and then adds a single entry keyed ""
                ' with the value, so the "" getter afterwards returns that value as its sum.
                If Department = "" Then
                    rawOverrideActSales = New List(Of clSales)
                Else
                    MaxIndex = rawOverrideActSales.Count - 1
                    For DeptIndex = 0 To MaxIndex
                        If rawOverrideActSales(DeptIndex).Department = Department Then
                            rawOverrideActSales(DeptIndex).Sales = value
                            Exit Property
                        End If
                    Next
                End If

                OverrideActualSalesData = New clSales
                OverrideActualSalesData.Department = Department
                OverrideActualSalesData.Sales = value
                rawOverrideActSales.Add(OverrideActualSalesData)
            End Set
        End Property
        ''' <summary>
        ''' Per-row department totals summed over the day; with Department "" every split passes the
        ''' department test.
        ''' </summary>
        Public ReadOnly Property MinutesRosteredForDepartment(ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim TotalMinutes As Long = 0
                For RowIndex = 0 To Rows.Count - 1
                    TotalMinutes += Rows(RowIndex).MinutesRostered(Department, RolesToInclude)
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Role-blind total, in which an empty list means every department.
        ''' </summary>
        Public ReadOnly Property TotalMinutesRosteredForDepartment(ByVal Department As List(Of String)) As Long
            Get
                Dim TotalMinutes As Long = 0
                For RowIndex As Integer = 0 To Rows.Count - 1
                    TotalMinutes += Rows(RowIndex).TotalMinutesRosteredForDepartment(Department)
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' An empty Departments list means every department; roles follow the same empty-or-listed
        ''' rule as the single-department form.
        ''' </summary>
        Public ReadOnly Property MinutesRosteredForDepartment(ByVal Departments As List(Of String), ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim TotalMinutes As Long = 0
                For RowIndex = 0 To Rows.Count - 1
                    TotalMinutes += Rows(RowIndex).MinutesRostered(Departments, RolesToInclude)
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Strict total: only splits whose role is in RolesToInclude count, so splits with no role
        ''' are left out unless "" is in the list.
        ''' </summary>
        Public ReadOnly Property MinutesRosteredForDepartmentStrict(ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim TotalMinutes As Long = 0
                For RowIndex = 0 To Rows.Count - 1
                    TotalMinutes += Rows(RowIndex).MinutesRosteredStrict(Department, RolesToInclude)
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Sums every row carrying StaffCode, so a staff member with several rows on the day gets
        ''' all of them.
        ''' </summary>
        Public ReadOnly Property MinutesRosteredForStaffMemberInDepartment(ByVal StaffCode As String, ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim TotalMinutes As Long = 0
                For RowIndex = 0 To Rows.Count - 1
                    If Rows(RowIndex).StaffCode = StaffCode Then TotalMinutes += Rows(RowIndex).MinutesRostered(Department, RolesToInclude)
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Stops at the first row carrying StaffCode, so later rows with the same code are not
        ''' added, unlike the single-department form.
        ''' </summary>
        Public ReadOnly Property MinutesRosteredForStaffMemberInDepartment(ByVal StaffCode As String, ByVal Departments As List(Of String), ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim TotalMinutes As Long = 0
                For RowIndex = 0 To Rows.Count - 1
                    If Rows(RowIndex).StaffCode = StaffCode Then
                        TotalMinutes += Rows(RowIndex).MinutesRostered(Departments, RolesToInclude)
                        Exit For
                    End If
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Covers all rows, including unassigned ones, with role filtering and break deduction done
        ''' by clRow.
        ''' </summary>
        Public ReadOnly Property MinutesRostered(ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim TotalMinutes As Long = 0
                For RowIndex As Integer = 0 To Rows.Count - 1
                    TotalMinutes += Rows(RowIndex).MinutesRostered(RolesToInclude)
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Counts every split of every row, roles ignored, with breaks deducted.
        ''' </summary>
        Public ReadOnly Property TotalMinutesRostered() As Long
            Get
                Dim TotalMinutes As Long = 0
                For RowIndex As Integer = 0 To Rows.Count - 1
                    TotalMinutes += Rows(RowIndex).TotalMinutesRostered
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Returns 0 for an empty StaffCode, so unassigned rows are never totalled here; the Long
        ''' sum is narrowed to Integer.
        ''' </summary>
        Public ReadOnly Property MinutesRosteredIncludingRoles(ByVal StaffCode As String) As Integer
            Get
                Dim TotalMinutes As Long = 0
                If StaffCode <> "" Then
                    For Index As Integer = 0 To Rows.Count - 1
                        If Rows(Index).StaffCode = StaffCode Then
                            TotalMinutes += Rows(Index).MinutesRosteredIncludingRoles
                        End If
                    Next
                End If
                Return CInt(TotalMinutes)
            End Get
        End Property
        ''' <summary>
        ''' Also gives 0 for an empty code; otherwise it sums all rows with the code, keeping splits
        ''' whose role is empty or listed.
        ''' </summary>
        Public ReadOnly Property MinutesRostered(ByVal StaffCode As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim TotalMinutes As Long = 0
                If StaffCode <> "" Then
                    For rowCount = 0 To Rows.Count - 1
                        If Rows(rowCount).StaffCode = StaffCode Then
                            TotalMinutes += Rows(rowCount).MinutesRostered(RolesToInclude)
                        End If
                    Next
                End If
                Return TotalMinutes
            End Get
        End Property
        Private Sub ClearRows()
            Rows = New clRows
        End Sub
        ''' <summary>
        ''' Removes the splits in DepartmentFilter, or all splits when it is "", then drops each row
        ''' left with none, including rows that were already empty. The backward loops keep RemoveAt
        ''' from skipping elements.
        ''' </summary>
        Private Sub ClearRows(ByVal DepartmentFilter As String)
            For staffIndex As Integer = Rows.Count - 1 To 0 Step -1
                For splitIndex As Integer = Rows(staffIndex).Splits.Count - 1 To 0 Step -1
                    If Rows(staffIndex).Splits(splitIndex).Department = DepartmentFilter OrElse DepartmentFilter = "" Then
                        Rows(staffIndex).Splits.RemoveAt(splitIndex)
                    End If
                Next
                If Rows(staffIndex).Splits.Count = 0 Then Rows.RemoveAt(staffIndex)
            Next
        End Sub
        ''' <summary>
        ''' List form: an empty list clears every split; otherwise the splits in any listed
        ''' department are removed.
        ''' </summary>
        Private Sub ClearRows(ByVal DepartmentFilter As List(Of String))
            For staffIndex As Integer = Rows.Count - 1 To 0 Step -1
                For splitIndex As Integer = Rows(staffIndex).Splits.Count - 1 To 0 Step -1
                    If DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(Rows(staffIndex).Splits(splitIndex).Department) Then
                        Rows(staffIndex).Splits.RemoveAt(splitIndex)
                    End If
                Next
                If Rows(staffIndex).Splits.Count = 0 Then Rows.RemoveAt(staffIndex)
            Next
        End Sub

    End Class
    ''' <summary>
    ''' Budget cap for one department, as stored in MaximumBudgetByDepartment.
    ''' </summary>
    <Serializable()> Public Class clMaxBudget
        Public Department As String
        Public Budget As Single
    End Class
    ''' <summary>
    ''' Sales figure for one department, used for both projected and override actual sales.
    ''' </summary>
    <Serializable()> Public Class clSales
        Public Department As String
        Public Sales As Single
    End Class
    ''' <summary>
    ''' Notes for one department. The protected parameterless constructor leaves both fields
    ''' Nothing, and the setters here use the two-argument form.
    ''' </summary>
    <Serializable()> Public Class clDeptNotes
        Public Dept As String
        Public Notes As String
        Protected Sub New()
        End Sub
        Sub New(ByVal Dept As String, ByVal Notes As String)
            Me.Dept = Dept
            Me.Notes = Notes
        End Sub
    End Class
    ''' <summary>
    ''' Child count for one department; the setter in clDay creates entries with the two-argument
    ''' form.
    ''' </summary>
    <Serializable()> Public Class clChildCount
        Public Dept As String
        Public Children As Integer
        Sub New()
        End Sub
        Sub New(ByVal Dept As String, ByVal Children As Integer)
            Me.Dept = Dept
            Me.Children = Children
        End Sub
    End Class
    ''' <summary>
    ''' Row list that stamps a running API ID on rows added through its Add, AddRange, Insert and
    ''' InsertRange overloads. AddIfNew and AddIfNewKeepExistingSplits call the base list and leave
    ''' IDs as they are.
    ''' </summary>
    <Serializable()> Public Class clRows
        Inherits List(Of clRow)
        Sub New()
        End Sub
        ''' <summary>
        ''' Linear search by rawAPI_ID, returning the first match or -1.
        ''' </summary>
        Public Function IndexOfAPI_ID(ByVal API_ID As Long) As Integer
            Dim MinIndex As Integer = 0, MaxIndex As Integer = Me.Count - 1
            For Index As Integer = MinIndex To MaxIndex
                If Me.Item(Index).rawAPI_ID = API_ID Then Return Index
            Next
            Return -1
        End Function
        ''' <summary>
        ''' One more than the highest ID present, and never below 1. Example: IDs 3 and 7 give 8,
        ''' and an empty list or all-zero IDs give 1. IDs freed by removals are not reused while a
        ''' higher one remains.
        ''' </summary>
        Public Overloads Function GetNextAPI_ID() As Long
            Dim HighestSoFar As Long = 1
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).rawAPI_ID >= HighestSoFar Then HighestSoFar = Me.Item(i).rawAPI_ID + 1
            Next
            Return HighestSoFar
        End Function

        ''' <summary>
        ''' Unless DoNotSetAPIID is True, the row's ID is overwritten before adding; the row object
        ''' itself is changed, not a copy.
        ''' </summary>
        Overloads Sub Add(ByVal item As clRow, Optional ByVal DoNotSetAPIID As Boolean = False)
            If Not DoNotSetAPIID Then item.rawAPI_ID = GetNextAPI_ID()
            MyBase.Add(item)
        End Sub
        ''' <summary>
        ''' Each row goes through Add, so every row in collection gets a fresh ID in sequence.
        ''' </summary>
        Overloads Sub AddRange(ByVal collection As IEnumerable(Of clRow))
            For c As Integer = 0 To collection.Count - 1
                Me.Add(collection(c))
            Next
        End Sub
        ''' <summary>
        ''' Always assigns a fresh ID; there is no option to keep the existing one.
        ''' </summary>
        Overloads Sub Insert(ByVal index As Integer, ByVal item As clRow)
            item.rawAPI_ID = GetNextAPI_ID()
            MyBase.Insert(index, item)
        End Sub
        ''' <summary>
        ''' Inserts from last to first at the same index so the block keeps its order. Example:
        ''' inserting a, b, c at 2 places c, then b before it, then a, giving a, b, c from index 2.
        ''' </summary>
        Overloads Sub InsertRange(ByVal index As Integer, ByVal collection As IEnumerable(Of clRow))
            For c As Integer = collection.Count - 1 To 0 Step -1
                Me.Insert(index, collection(c))
            Next
        End Sub
        ''' <summary>
        ''' Sorts in place with a RowComparer that clones the staff data and staff-code order when
        ''' it is built, so later changes to them do not affect this sort.
        ''' </summary>
        Overloads Sub Sort(ByVal stfUse As clStaff,
                           ByVal SortMethod As enmRosterSort,
                           ByVal StaffCodeOrder As List(Of String),
                           ByVal ShowSurnameLast As Boolean)
            MyBase.Sort(New RowComparer(stfUse, SortMethod, StaffCodeOrder, ShowSurnameLast))
        End Sub

        ''' <summary>
        ''' Returns the existing row for StaffCode, or creates and adds one. An empty code always
        ''' creates a new row, so unassigned rows can repeat. The new row goes through the base
        ''' list, so its rawAPI_ID stays 0.
        ''' </summary>
        Public Function AddIfNew(ByVal StaffCode As String, Optional ByVal InsertAtStart As Boolean = False) As clRow
            'takes a clRoster.clRow to be added to collection of rows
            Dim StaffCodeIndex As Integer = Me.IndexOf(StaffCode)
            Dim RowToAdd As clRow
            If StaffCodeIndex = -1 Or StaffCode = "" Then

                RowToAdd = New clRow
                RowToAdd.StaffCode = StaffCode
                If InsertAtStart Then MyBase.Insert(0, RowToAdd) Else MyBase.Add(RowToAdd)
            Else
                RowToAdd = Me(StaffCodeIndex)
            End If
            Return RowToAdd
        End Function
        ''' <summary>
        ''' If a row with NewRow's non-empty code exists, it is replaced by a clone of NewRow, and
        ''' that stored clone is returned. Otherwise NewRow itself is added, without a new ID, and
        ''' returned.
        ''' </summary>
        Public Function AddIfNew(ByVal NewRow As clRow, Optional ByVal InsertAtStart As Boolean = False) As clRow
            'takes a clRoster.clRow to be added to collection of rows
            Dim StaffCodeIndex As Integer = Me.IndexOf(NewRow.StaffCode)
            Dim TempAPI_ID As Integer
            If StaffCodeIndex <> -1 AndAlso NewRow.StaffCode <> "" Then
                TempAPI_ID = Me.Item(StaffCodeIndex).rawAPI_ID
                Me(StaffCodeIndex) = Clone(NewRow)
                ' The old API ID is copied onto the replacement, so IndexOfAPI_ID still finds the
                ' row under the same ID.
                Me(StaffCodeIndex).rawAPI_ID = TempAPI_ID
                Return Me.Item(StaffCodeIndex)
            Else
                If InsertAtStart Then
                    MyBase.Insert(0, NewRow)
                Else
                    MyBase.Add(NewRow)
                End If
                Return NewRow
            End If
        End Function
        ''' <summary>
        ''' Like AddIfNew, but an existing row keeps its own data and gains NewRow's splits at the
        ''' end. Those split objects are shared, not copied, and clSplits.Add overwrites their
        ''' rawAPI_ID with the target row's next ID, which also changes them as seen from NewRow.
        ''' </summary>
        Public Function AddIfNewKeepExistingSplits(ByVal NewRow As clRow, Optional ByVal InsertAtStart As Boolean = False) As clRow
            Dim StaffCodeIndex As Integer
            StaffCodeIndex = Me.IndexOf(NewRow.StaffCode)
            Dim TempAPI_ID As Integer

            If StaffCodeIndex <> -1 AndAlso NewRow.StaffCode <> "" Then
                TempAPI_ID = Me.Item(StaffCodeIndex).rawAPI_ID
                For SplitIndex As Integer = 0 To NewRow.Splits.Count - 1
                    Me.Item(StaffCodeIndex).Splits.Add(NewRow.Splits(SplitIndex))
                Next
                Me.Item(StaffCodeIndex).rawAPI_ID = TempAPI_ID
                Return Me.Item(StaffCodeIndex)
            Else
                If InsertAtStart Then
                    MyBase.Insert(0, NewRow)
                Else
                    MyBase.Add(NewRow)
                End If
                Return NewRow
            End If
        End Function
        ''' <summary>
        ''' Returns the first row whose StaffCode equals StaffCode, or -1; with "" it finds the
        ''' first unassigned row.
        ''' </summary>
        Public Overloads Function IndexOf(ByVal StaffCode As String) As Integer
            Dim MaxIndex As Integer = Me.Count - 1
            Dim SearchIndex As Integer

            For RowIndex = 0 To MaxIndex
                If Me.Item(RowIndex).StaffCode = StaffCode Then
                    SearchIndex = RowIndex
                    Return SearchIndex
                End If
            Next
            SearchIndex = -1
            Return SearchIndex
        End Function
        ''' <summary>
        ''' Comparison used by clRows.Sort; it holds its own copies of the staff data and staff-code
        ''' order, made with Clone.
        ''' </summary>
        Private Class RowComparer
            Implements IComparer(Of clRoster.clRow)
            Private SortMethod As enmRosterSort
            Private stfUse As clStaff
            Private StaffCodeOrder As New List(Of String)
            Private ShowSurnameLast As Boolean = False
            Sub New(ByVal StfUseReference As clStaff, ByVal SortMethodReference As enmRosterSort, ByVal StaffCodeOrder As List(Of String), ByVal ShowSurnameLast As Boolean)
                stfUse = Clone(StfUseReference)
                SortMethod = SortMethodReference
                Me.StaffCodeOrder = Clone(StaffCodeOrder)
                Me.ShowSurnameLast = ShowSurnameLast
            End Sub

            ''' <summary>
            ''' Dispatches on SortMethod; any value not listed in a Case falls to the department
            ''' sort in Case Else.
            ''' </summary>
            Public Function Compare(ByVal x As clRoster.clRow, ByVal y As clRoster.clRow) As Integer Implements IComparer(Of clRoster.clRow).Compare
                Select Case SortMethod
                    Case enmRosterSort.FIRST_NAME_OR_DISPLAY_NAME
                        Dim StaffNameX As String
                        Dim StaffNameY As String
                        StaffNameX = StaffName(stfUse, True, True, x.StaffCode, False, False, "", False)
                        StaffNameY = StaffName(stfUse, True, True, y.StaffCode, False, False, "", False)
                        Return String.Compare(StaffNameX, StaffNameY)
                    Case enmRosterSort.SURNAME_OR_DISPLAY_NAME
                        Dim StaffNameX As String
                        Dim StaffNameY As String
                        StaffNameX = StaffName(stfUse, True, False, x.StaffCode, False, False, "", False)
                        StaffNameY = StaffName(stfUse, True, False, y.StaffCode, False, False, "", False)
                        Return String.Compare(StaffNameX, StaffNameY)
                    ' PayCodeX and PayCodeY are passed to StaffName and then to
                    ' ComparePayrollCodes together with the returned names.
                    Case enmRosterSort.PAYROLL_CODE
                        Dim PayCodeX As String = ""
                        Dim PayCodeY As String = ""
                        Dim PayrollX As String
                        Dim PayrollY As String
                        PayrollX = StaffName(stfUse, False, Me.ShowSurnameLast, x.StaffCode, False, False, PayCodeX, False)
                        PayrollY = StaffName(stfUse, False, Me.ShowSurnameLast, y.StaffCode, False, False, PayCodeY, False)
                        Return ComparePayrollCodes(PayrollX, PayrollY, PayCodeX, PayCodeY)
                    Case enmRosterSort.START_TIME
                        'rows without splits go last
                        If x.Splits.Count = 0 AndAlso y.Splits.Count = 0 Then
                            Return 0
                        ElseIf x.Splits.Count = 0 Then
                            Return 1
                        ElseIf y.Splits.Count = 0 Then
                            Return -1
                        Else
                            Return x.Splits(0).Span.StartTime.CompareTo(y.Splits(0).Span.StartTime)
                        End If
                    Case enmRosterSort.END_TIME
                        'rows without splits go last
                        If x.Splits.Count = 0 AndAlso y.Splits.Count = 0 Then
                            Return 0
                        ElseIf x.Splits.Count = 0 Then
                            Return 1
                        ElseIf y.Splits.Count = 0 Then
                            Return -1
                        Else
                            Return x.Splits(x.Splits.Count - 1).Span.EndTime.CompareTo(y.Splits(y.Splits.Count - 1).Span.EndTime)
                        End If
                    ' Staff codes listed in StaffCodeOrder sort by their position; codes missing
                    ' from it go after all listed ones and tie with each other. Example: with
                    ' order {B, A}, x = A at 1 and y = B at 0 returns 1, putting B first.
                    Case enmRosterSort.ROSTER_BY_EMPLOYEE
                        Dim SearchIndexX As Integer
                        Dim SearchIndexY As Integer
                        SearchIndexX = StaffCodeOrder.IndexOf(x.StaffCode)
                        SearchIndexY = StaffCodeOrder.IndexOf(y.StaffCode)
                        If SearchIndexX = SearchIndexY Then Return 0
                        If SearchIndexX = -1 Then Return 1
                        If SearchIndexY = -1 Then Return -1
                        If SearchIndexX < SearchIndexY Then Return -1
                        Return 1
                    ' Compares the role of each row's first split that has a role. If either row
                    ' has one, they are compared by role, and a row lacking a role sorts before
                    ' one that has it because "" compares lower. Only when neither row has a role
                    ' are staff names compared.
                    Case enmRosterSort.ROLE
                        Dim RoleIndexX As Integer = IndexOfFirstRole(x)
                        Dim SplitRoleX As String = ""
                        If x.Splits.Count > 0 AndAlso RoleIndexX > -1 Then SplitRoleX = x.Splits(RoleIndexX).RoleType
                        Dim RoleIndexY As Integer = IndexOfFirstRole(y)
                        Dim SplitRoleY As String = ""
                        If y.Splits.Count > 0 AndAlso RoleIndexY > -1 Then SplitRoleY = y.Splits(RoleIndexY).RoleType
                        If SplitRoleX <> "" OrElse SplitRoleY <> "" Then
                            Return String.Compare(SplitRoleX, SplitRoleY)
                        Else
                            Return String.Compare(StaffName(stfUse, True, Me.ShowSurnameLast, x.StaffCode, False, False, "", False),
                                                  StaffName(stfUse, True, Me.ShowSurnameLast, y.StaffCode, False, False, "", False))
                        End If
                    ' Builds one tab-separated string per row. It holds the first split's start
                    ' minutes formatted with a message-table format, then its role joined with a
                    ' message-table string and cut to twenty characters, then the staff name. Rows
                    ' without splits use a fixed message-table string in place of time and role.
                    ' The strings are compared with culture-sensitive CompareTo.
                    Case enmRosterSort.START_TIME_ROLE_EMPNAME
                        'sort string is generated for both X and Y objects: start time, role and staff name
                        Dim SortStringX As String = ""
                        Dim SortStringY As String = ""
                        Dim StartMinutes As Integer
                        If x IsNot Nothing AndAlso x.Splits.Count <> 0 Then
                            StartMinutes = x.Splits(0).Span.StartTime.MinutesSinceMidnight
                            SortStringX = StartMinutes.ToString(StringTable.StringTable.GetMessageText(31816))
                            SortStringX = SortStringX & vbTab & Left(x.Splits(0).RoleType & StringTable.StringTable.GetMessageText(1013536), 20)
                        Else
                            SortStringX = StringTable.StringTable.GetMessageText(572924)
                        End If
                        If y IsNot Nothing AndAlso y.Splits.Count <> 0 Then
                            StartMinutes = y.Splits(0).Span.StartTime.MinutesSinceMidnight
                            SortStringY = StartMinutes.ToString(StringTable.StringTable.GetMessageText(31816))
                            SortStringY = SortStringY & vbTab & Left(y.Splits(0).RoleType & StringTable.StringTable.GetMessageText(1013536), 20)
                        Else
                            SortStringY = StringTable.StringTable.GetMessageText(572924)
                        End If
                        Dim StaffNameX As String = ""
                        If y IsNot Nothing Then StaffNameX = StaffName(stfUse, True, Me.ShowSurnameLast, x.StaffCode, False, False, "", False)
                        Dim StaffNameY As String = ""
                        If x IsNot Nothing Then StaffNameY = StaffName(stfUse, True, Me.ShowSurnameLast, y.StaffCode, False, False, "", False)
                        SortStringX = SortStringX & vbTab & StaffNameX
                        SortStringY = SortStringY & vbTab & StaffNameY
                        Return SortStringX.CompareTo(SortStringY)
                    ' Uses the department of the first split, or "" for rows without splits, which
                    ' sort before any named department; equal departments fall back to staff
                    ' names.
                    Case Else 'DEPARTMENT_ALPHA
                        Dim DepartmentX As String = ""
                        If x.Splits.Count > 0 Then DepartmentX = x.Splits(0).Department
                        Dim DepartmentY As String = ""
                        If y.Splits.Count > 0 Then DepartmentY = y.Splits(0).Department
                        If DepartmentX <> DepartmentY Then
                            Return String.Compare(DepartmentX, DepartmentY)
                        Else
                            Return String.Compare(StaffName(stfUse, True, Me.ShowSurnameLast, x.StaffCode, False, False, "", False),
                                                  StaffName(stfUse, True, Me.ShowSurnameLast, y.StaffCode, False, False, "", False))
                        End If
                End Select
            End Function
            ''' <summary>
            ''' Index of the first split with a non-empty RoleType, or -1.
            ''' </summary>
            Private Function IndexOfFirstRole(ByVal Row As clRoster.clRow) As Integer
                For SplitIndex As Integer = 0 To Row.Splits.Count - 1
                    If Row.Splits(SplitIndex).RoleType <> "" Then Return SplitIndex
                Next
                Return -1
            End Function
        End Class
    End Class
    ''' <summary>
    ''' One staff member's splits on one day; StaffCode "" marks an unassigned row.
    ''' </summary>
    <Serializable()> Public Class clRow
        ''' <summary>Orders a cloud roster shift's splits by start time.</summary>
        Public Shared Function CompareSplit(ByVal x As ObsaTo.Core.Roster.Split, ByVal y As ObsaTo.Core.Roster.Split) As Integer
            ' Date.Compare returns a negative, zero or positive value, which fits a Comparison
            ' delegate for List.Sort.
            Return Date.Compare(x.StartTime, y.StartTime)
        End Function

        ''' <summary>
        ''' Set by clRows when the row goes through its Add or Insert overloads, and 0 until then.
        ''' </summary>
        Public rawAPI_ID As Integer
        Public StaffCode As String
        Public EndOfShiftType As enmSplitEnds
        ''' <summary>
        ''' Created in the constructor. After Clear sets it to Nothing, only IsRosteredBetween,
        ''' SplitsForDepartment and SplitsForDepartments check for Nothing; the other members index
        ''' it directly.
        ''' </summary>
        Public Splits As clSplits
        Public ShiftQualifications As List(Of String)
        Sub New()
            Splits = New clSplits
        End Sub
        Public Overrides Function ToString() As String
            Return StaffCode & If(Splits.Count > 0, StringTable.StringTable.GetMessageText(5448) & CStr(Splits.Count) & " splits", "")
        End Function
        Public Sub Clear()
            StaffCode = ""
            Splits = Nothing
        End Sub
        ''' <summary>
        ''' True only when the splits together overlap the whole StartTime to EndTime window.
        ''' Example: a 9:00 to 12:00 window with splits 9:00 to 10:30 and 10:30 to 12:00 overlaps 90
        ''' + 90 = 180 minutes, which meets the 180 needed.
        ''' </summary>
        Public Function IsRosteredBetween(ByVal StartTime As clTime, ByVal EndTime As clTime) As Boolean
            If Splits Is Nothing Then  'IF SplitS IS SET TO NOTHING IT MEANS NO SplitS
                Return False
            Else
                Dim SplitIndex As Integer = 0
                Dim TotalOverlapMinutes As Integer = 0
                While SplitIndex <= Splits.Count - 1 'WHILE SPLITS REMAIN TO BE CHECKED 
                    ' A new period is built for each split, and overlap minutes are summed rather
                    ' than merged.
                    TotalOverlapMinutes += Splits(SplitIndex).Span.OverlapMinutes(New clPeriod(StartTime, EndTime))
                    SplitIndex += 1
                End While
                Return (TotalOverlapMinutes >= EndTime - StartTime)
            End If
        End Function
        ''' <summary>
        ''' Default property returning the split's span formatted by clPeriod.ToString(True); an
        ''' index outside Splits throws.
        ''' </summary>
        Default ReadOnly Property FormattedtimeRange(ByVal Split As Integer) As String
            Get
                Return Splits(Split).Span.ToString(True)
            End Get
        End Property
        ''' <summary>
        ''' Counts the splits whose role is empty or in RolesToInclude. When breaks are enabled, a
        ''' split longer than the threshold loses the break minutes. Example: a threshold of 300 and
        ''' a break of 30 turn a 360-minute split into 330, while a split of exactly 300 stays 300
        ''' because the test is strictly greater.
        ''' </summary>
        Public ReadOnly Property MinutesRostered(ByVal RolesToInclude As List(Of String)) As Integer
            Get
                Dim TotalMinutes As Integer = 0
                For SplitIndex = 0 To Splits.Count - 1
                    If Splits(SplitIndex).RoleType = "" OrElse RolesToInclude.Contains(Splits(SplitIndex).RoleType) Then
                        If SiteSettings.Breaks.Use AndAlso Splits(SplitIndex).Span.Minutes > SiteSettings.Breaks.InsertWhenLongerThan Then
                            TotalMinutes += Splits(SplitIndex).Span.Minutes - SiteSettings.Breaks.InsertMinutes
                        Else
                            TotalMinutes += Splits(SplitIndex).Span.Minutes
                        End If
                    End If
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Role-blind: every split counts, with the same break deduction.
        ''' </summary>
        Public ReadOnly Property TotalMinutesRostered() As Integer
            Get
                Dim TotalMinutes As Integer = 0
                For SplitIndex As Integer = 0 To Splits.Count - 1
                    If SiteSettings.Breaks.Use AndAlso Splits(SplitIndex).Span.Minutes > SiteSettings.Breaks.InsertWhenLongerThan Then
                        TotalMinutes += Splits(SplitIndex).Span.Minutes - SiteSettings.Breaks.InsertMinutes
                    Else
                        TotalMinutes += Splits(SplitIndex).Span.Minutes
                    End If

                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Same computation as TotalMinutesRostered: every split counts, roles are ignored, and
        ''' breaks are deducted.
        ''' </summary>
        Public ReadOnly Property MinutesRosteredIncludingRoles() As Integer
            Get

                Dim TotalMinutes As Integer = 0

                For SplitIndex As Integer = 0 To Splits.Count - 1
                    If SiteSettings.Breaks.Use AndAlso
                        Splits(SplitIndex).Span.Minutes > SiteSettings.Breaks.InsertWhenLongerThan Then
                        TotalMinutes += Splits(SplitIndex).Span.Minutes - SiteSettings.Breaks.InsertMinutes

                    Else
                        TotalMinutes += Splits(SplitIndex).Span.Minutes
                    End If
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Sum of the gaps between consecutive splits, each taken as a split's start minus the
        ''' previous split's end; it is 0 for unassigned rows or a single split. Example: 9:00 to
        ''' 12:00 then 13:00 to 17:00 gives 60. It depends on splits being in start order.
        ''' </summary>
        Public ReadOnly Property BreakMinutes() As Integer
            Get
                Dim totalHoursBreaks As Integer
                totalHoursBreaks = 0
                If StaffCode = "" Then
                    Return totalHoursBreaks
                End If
                For SplitIndex As Integer = 1 To Splits.Count - 1
                    totalHoursBreaks += Splits(SplitIndex).Span.StartTime - Splits(SplitIndex - 1).Span.EndTime
                Next
                Return totalHoursBreaks
            End Get
        End Property
        ''' <summary>
        ''' A Splits list set to Nothing counts as 0.
        ''' </summary>
        Public Function SplitsForDepartment(ByVal Department As String) As Integer 'counts number of splits for a particular dept

            Dim CountOfSplsInSelDept As Integer = 0
            If Splits Is Nothing Then Return 0
            For SplitIndex As Integer = 0 To Splits.Count - 1
                If Department = "" OrElse Splits(SplitIndex).Department = Department Then 'If dept = "" then count all splits
                    CountOfSplsInSelDept += 1
                End If
            Next
            Return CountOfSplsInSelDept
        End Function
        ''' <summary>
        ''' An empty list counts every split, and a Splits list set to Nothing gives 0.
        ''' </summary>
        Public Function SplitsForDepartments(ByVal Departments As List(Of String)) As Integer
            If Splits Is Nothing Then Return 0
            Dim CountOfSplsInDepts As Integer = 0
            For splIndex As Integer = 0 To Splits.Count - 1
                If Departments.Count = 0 OrElse Departments.Contains(Splits(splIndex).Department) Then
                    CountOfSplsInDepts += 1
                End If
            Next
            Return CountOfSplsInDepts
        End Function
        ''' <summary>
        ''' Applies the role filter as in MinutesRostered, then the department filter with ""
        ''' meaning every department, with break deduction as above.
        ''' </summary>
        Public ReadOnly Property MinutesRostered(ByVal ForDepartment As String, ByVal RolesToInclude As List(Of String)) As Integer
            Get
                Dim TotalMinutes As Integer = 0
                For SplitIndex = 0 To Splits.Count - 1
                    If Splits(SplitIndex).RoleType = "" OrElse RolesToInclude.Contains(Splits(SplitIndex).RoleType) Then
                        If ForDepartment = "" OrElse Splits(SplitIndex).Department = ForDepartment Then
                            If SiteSettings.Breaks.Use AndAlso Splits(SplitIndex).Span.Minutes > SiteSettings.Breaks.InsertWhenLongerThan Then
                                TotalMinutes += Splits(SplitIndex).Span.Minutes - SiteSettings.Breaks.InsertMinutes
                            Else
                                TotalMinutes += Splits(SplitIndex).Span.Minutes
                            End If
                        End If
                    End If
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Role-blind department total, in which an empty list means every department.
        ''' </summary>
        Public ReadOnly Property TotalMinutesRosteredForDepartment(ByVal ForDepartments As List(Of String)) As Integer
            Get
                Dim TotalMinutes As Integer = 0
                For SplitIndex = 0 To Splits.Count - 1
                    If ForDepartments.Count = 0 OrElse ForDepartments.Contains(Splits(SplitIndex).Department) Then
                        If SiteSettings.Breaks.Use AndAlso Splits(SplitIndex).Span.Minutes > SiteSettings.Breaks.InsertWhenLongerThan Then
                            TotalMinutes += Splits(SplitIndex).Span.Minutes - SiteSettings.Breaks.InsertMinutes
                        Else
                            TotalMinutes += Splits(SplitIndex).Span.Minutes
                        End If
                    End If
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Same as the single-department form, except that a split may be in any listed department
        ''' and an empty list accepts all.
        ''' </summary>
        Public ReadOnly Property MinutesRostered(ByVal ForDepartments As List(Of String), ByVal RolesToInclude As List(Of String)) As Integer
            Get
                Dim TotalMinutes As Integer = 0
                For SplitIndex = 0 To Splits.Count - 1
                    If Splits(SplitIndex).RoleType = "" OrElse RolesToInclude.Contains(Splits(SplitIndex).RoleType) Then
                        If ForDepartments.Count = 0 OrElse ForDepartments.Contains(Splits(SplitIndex).Department) Then
                            If SiteSettings.Breaks.Use AndAlso Splits(SplitIndex).Span.Minutes > SiteSettings.Breaks.InsertWhenLongerThan Then
                                TotalMinutes += Splits(SplitIndex).Span.Minutes - SiteSettings.Breaks.InsertMinutes
                            Else
                                TotalMinutes += Splits(SplitIndex).Span.Minutes
                            End If
                        End If
                    End If
                Next
                Return TotalMinutes
            End Get
        End Property
        ''' <summary>
        ''' Strict variant: a split counts only if its RoleType is in RolesToInclude, so splits with
        ''' no role are skipped unless "" is listed.
        ''' </summary>
        Public ReadOnly Property MinutesRosteredStrict(ByVal ForDepartment As String, ByVal RolesToInclude As List(Of String)) As Integer
            Get
                Dim TotalMinutes As Integer = 0
                For SplitIndex = 0 To Splits.Count - 1
                    If RolesToInclude.Contains(Splits(SplitIndex).RoleType) Then
                        If ForDepartment = "" OrElse Splits(SplitIndex).Department = ForDepartment Then
                            If SiteSettings.Breaks.Use AndAlso Splits(SplitIndex).Span.Minutes > SiteSettings.Breaks.InsertWhenLongerThan Then
                                TotalMinutes += Splits(SplitIndex).Span.Minutes - SiteSettings.Breaks.InsertMinutes
                            Else
                                TotalMinutes += Splits(SplitIndex).Span.Minutes
                            End If
                        End If
                    End If
                Next
                Return TotalMinutes
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Split list with the same ID scheme as clRows, except that Add always assigns a fresh ID.
    ''' </summary>
    <Serializable()> Public Class clSplits
        Inherits List(Of clSplit)
        Sub New()
        End Sub
        ''' <summary>
        ''' Linear search by rawAPI_ID, returning the first match or -1.
        ''' </summary>
        Public Function IndexOfAPI_ID(ByVal API_ID As Long) As Integer
            Dim MinIndex As Integer = 0, MaxIndex As Integer = Me.Count - 1
            Dim SplitIndex As Integer = MinIndex
            While SplitIndex <= MaxIndex
                If Me.Item(SplitIndex).rawAPI_ID = API_ID Then Return SplitIndex
                SplitIndex += 1
            End While
            Return -1
        End Function
        ''' <summary>
        ''' One more than the highest split ID present, and never below 1; for example, IDs 2 and 5
        ''' give 6.
        ''' </summary>
        Public Overloads Function GetNextAPI_ID() As Long
            Dim HighestSoFar As Long = 1
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).rawAPI_ID >= HighestSoFar Then HighestSoFar = Me.Item(i).rawAPI_ID + 1
            Next
            Return HighestSoFar
        End Function
        ''' <summary>
        ''' Overwrites the split's rawAPI_ID on every call, even if the split already had one.
        ''' </summary>
        Overloads Sub Add(ByVal item As clSplit)
            item.rawAPI_ID = GetNextAPI_ID()
            MyBase.Add(item)
        End Sub
        Overloads Sub AddRange(ByVal collection As IEnumerable(Of clSplit))
            For c As Integer = 0 To collection.Count - 1
                Me.Add(collection(c))
            Next
        End Sub
        Overloads Sub Insert(ByVal index As Integer, ByVal item As clSplit)
            item.rawAPI_ID = GetNextAPI_ID()
            MyBase.Insert(index, item)
        End Sub
        ''' <summary>
        ''' Inserts back to front at one index so the block keeps its original order.
        ''' </summary>
        Overloads Sub InsertRange(ByVal index As Integer, ByVal collection As IEnumerable(Of clSplit))
            For c As Integer = collection.Count - 1 To 0 Step -1
                Me.Insert(index, collection(c))
            Next
        End Sub
        ''' <summary>
        ''' Sorts the splits in place by start time in minutes since midnight. The copy is built in
        ''' reverse and OrderBy is stable, so splits with equal start times end up in the reverse of
        ''' their previous order. Objects are assigned back by index, so each split keeps its own
        ''' ID.
        ''' </summary>
        Public Sub SortSplits()
            Dim newList As List(Of clSplit)
            newList = New List(Of clSplit)
            For SplitIndex As Integer = Me.Count - 1 To 0 Step -1
                newList.Add(Me.Item(SplitIndex))
            Next
            'sort into start time order
            Dim sortedList As List(Of clRoster.clSplit) = newList.OrderBy(Function(s) s.Span.StartTime.MinutesSinceMidnight).ToList()
            If newList.Count <> Me.Count Then Exit Sub
            'replace splits in the row with those of the sorted list
            For splitIndex As Integer = 0 To Count - 1
                Me.Item(splitIndex) = sortedList(splitIndex)
            Next

        End Sub
    End Class
    ''' <summary>
    ''' Orders splits by start time, earliest first.
    ''' </summary>
    Public Shared Function SplitComparitor(ByVal x As clSplit, ByVal y As clSplit) As Integer
        ' Fits a Comparison(Of clSplit) for List.Sort; only minutes since midnight are compared.
        Return x.Span.StartTime.MinutesSinceMidnight.CompareTo(y.Span.StartTime.MinutesSinceMidnight)
    End Function
    ''' <summary>
    ''' One timed piece of a shift, with an optional role and department.
    ''' </summary>
    <Serializable()> Public Class clSplit
        Public rawAPI_ID As Integer
        ''' <summary>
        ''' Each split gets its own period object; the constructor below also copies the caller's
        ''' span.
        ''' </summary>
        Public Span As New clPeriod
        Public RoleType As String
        Public Department As String
        Public EndShiftType As enmSplitEnds
        Public OptAllow As List(Of ObsaTo.Core.OptAllowance.Input)

        ''' <summary>
        ''' Gives the span text, then the role and department each with its own message-table label,
        ''' joined by a space when both exist.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim RoleText As String = If(RoleType <> "", StringTable.StringTable.GetMessageText(1036104) & RoleType, "")
            Dim DeptText As String = If(Department <> "", StringTable.StringTable.GetMessageText(1036120) & Department, "")
            Dim Role As String = RoleText & If(RoleText = "", DeptText, " " & DeptText)
            Return Span.ToString(True) & If(Role = "", "", " " & Role)
        End Function
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Copies Span into a new clPeriod, so later edits to the caller's period do not reach this
        ''' split; OptAllow is stored as the same list object.
        ''' </summary>
        Public Sub New(ByVal Span As clPeriod, Optional ByVal RoleType As String = "", Optional ByVal Department As String = "", Optional ByVal EndShiftType As enmSplitEnds = enmSplitEnds.NORMAL, Optional ByVal OptAllow As List(Of ObsaTo.Core.OptAllowance.Input) = Nothing)
            Me.Span = New clPeriod(Span)
            Me.RoleType = RoleType
            Me.Department = Department
            Me.EndShiftType = EndShiftType
            Me.OptAllow = OptAllow
        End Sub
    End Class

End Class
End Namespace
