' Holds one staff member's fortnight of 14 days, sums their rostered and paid minutes, and
' supplies a comparer that orders rows for display. Totals loop over day indexes 0 to 13 and read
' each day's roster splits or paid minutes. The comparer reads the sort option, chosen day index,
' staff lookup and ordering fields of the enclosing class, so these must hold the wanted values
' before a sort runs. It tries the mode's main key first; ties, or modes that have no other key,
' fall through to a comparison by staff name.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clHoursRoster

    <Serializable()> _
    Partial Public Class clRow
        Public StaffCode As String
        ''' <summary>
        ''' The constructor always sizes this to 14 entries, and every loop below relies on indexes
        ''' 0 to 13.
        ''' </summary>
        Public Days() As clDay
        Public IsFullTimer As Boolean

        ''' <summary>A row holds the fortnight's 14 days, each closed until filled.</summary>
        Public Sub New()
            ' A VB array bound is the upper index, so 13 gives 14 slots.
            Days = New clDay(13) {}
            For i As Integer = 0 To 13
                Days(i) = New clDay
            Next
        End Sub

        ''' <summary>
        ''' Scans the days in order and returns the department of the first split on the earliest
        ''' day that has any split, or "" when the fortnight has no splits.
        ''' </summary>
        Public Function DepartmentForFirstRosteredSplit() As String
            For Day As Integer = 0 To 13
                If Days(Day).RosterSplits.Count > 0 Then
                    Return Days(Day).RosterSplits(0).Department
                End If
            Next Day

            Return ""
        End Function

        ''' <summary>
        ''' Works like the department lookup but returns the role of that same first split.
        ''' </summary>
        Public Function RoleForFirstRosteredSplit() As String
            For day As Integer = 0 To 13
                If Days(day).RosterSplits.Count > 0 Then
                    Return Days(day).RosterSplits(0).RoleType
                End If
            Next day

            Return ""
        End Function

        ''' <summary>
        ''' Stays Nothing until the first write and only grows through the setter below.
        ''' </summary>
        Public rawMinutesAtRate() As Integer

        ' Mimics the corresponding member in clHours
        Default Public Property MinutesAtRate(RateIndex As Integer) As Integer
            Get
                ' Reading before any write, or past the end, yields 0 instead of throwing.
                If rawMinutesAtRate Is Nothing Then Return 0
                If RateIndex >= rawMinutesAtRate.Length Then Return 0

                Return rawMinutesAtRate(RateIndex)
            End Get
            Set(value As Integer)
                If rawMinutesAtRate Is Nothing Then
                    ' ReDim takes an upper bound, so writing index 3 first creates a length-4
                    ' array.
                    ReDim rawMinutesAtRate(RateIndex)
                ElseIf RateIndex >= rawMinutesAtRate.Length Then
                    ' Preserve keeps earlier values when growing; for example, after writing index
                    ' 2 and then index 5, the length is 6 and index 2 keeps its value.
                    ReDim Preserve rawMinutesAtRate(RateIndex)
                End If

                rawMinutesAtRate(RateIndex) = value
            End Set
        End Property


        ''' <summary>
        ''' Sums split minutes across all 14 days, counting a split when the filter is Nothing, the
        ''' split's role is empty, or the role is in the list. For example, with filter {"Cook"} and
        ''' one day holding Cook 240, Waiter 120 and unnamed-role 60, the result is 300.
        ''' </summary>
        Public ReadOnly Property MinutesRostered(ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim sum As Long = 0
                For Day As Integer = 0 To 13
                    If Days(Day).RosterSplits IsNot Nothing Then
                        For Split As Integer = 0 To Days(Day).RosterSplits.Count - 1
                            If RolesToInclude Is Nothing OrElse Days(Day).RosterSplits(Split).RoleType = "" OrElse RolesToInclude.Contains(Days(Day).RosterSplits(Split).RoleType) Then
                                sum += Days(Day).RosterSplits(Split).Span.Minutes
                            End If
                        Next Split
                    End If
                Next Day

                Return sum
            End Get
        End Property


        ''' <summary>
        ''' Gives the same result as MinutesRostered(Nothing), with no role check.
        ''' </summary>
        Public ReadOnly Property TotalMinutesRostered() As Long
            Get
                Dim sum As Long = 0
                For Day As Integer = 0 To 13
                    If Days(Day).RosterSplits IsNot Nothing Then
                        For Split As Integer = 0 To Days(Day).RosterSplits.Count - 1
                            sum += Days(Day).RosterSplits(Split).Span.Minutes
                        Next Split
                    End If
                Next Day

                Return sum
            End Get
        End Property


        ''' <summary>
        ''' Passes the same role filter down to each day and adds up the daily results.
        ''' </summary>
        Public ReadOnly Property PaidMinutes(ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim sum As Long = 0
                For day As Integer = 0 To 13
                    sum += Days(day).PaidMinutes(RolesToInclude)
                Next day

                Return sum
            End Get
        End Property


        ''' <summary>
        ''' Returns True at the first day with a positive wage and does not look at later days.
        ''' </summary>
        Public ReadOnly Property HasPaidDollars() As Boolean
            Get
                For day As Integer = 0 To 13
                    If Days(day).TotalDayWage > 0 Then Return True
                Next day

                Return False
            End Get
        End Property

    End Class


    Partial Public Class clRows
        Inherits List(Of clRow)

        Partial Private Class DaySortApi2Comparer
            Implements IComparer(Of clRow)

            Public Function Compare(x As clRow, y As clRow) As Integer _
                    Implements IComparer(Of clRow).Compare

                Dim SortBy As modEnums.enmRosterSortOptions
                Dim xIndex As Integer
                Dim yIndex As Integer
                Dim FirstNameFirst As Boolean

                Dim StaffCodeX As String
                Dim StaffCodeY As String
                Dim PayrollCodeX As String
                Dim PayrollCodeY As String
                Dim StaffX As StaffListItem
                Dim StaffY As StaffListItem
                Dim StaffNameX As String
                Dim StaffNameY As String

                Dim RoleX As String
                Dim RoleY As String

                Dim DepartmentX As String
                Dim DepartmentY As String
                Dim DepartmentXSortIndex As Integer
                Dim DepartmentYSortIndex As Integer


                SortBy = _sortOption

                ' Employee mode ignores the day and orders by each staff code's position in
                ' _departmentOrder. Codes not in that list go after listed ones, and two unlisted
                ' codes compare equal.
                If SortBy = enmRosterSortOptions.SORT_BY_ROSTER_BY_EMPLOYEE Then
                    xIndex = _departmentOrder.IndexOf(x.StaffCode)
                    yIndex = _departmentOrder.IndexOf(y.StaffCode)
                    If xIndex = yIndex Then Return 0
                    If xIndex = -1 Then Return 1
                    If yIndex = -1 Then Return -1
                    If xIndex < yIndex Then Return -1
                    Return 1
                End If

                ' Rows with no split on the chosen day go last; all other keys below use only the
                ' first split of that day.
                If x.Days(_dayIndex).RosterSplits.Count = 0 AndAlso y.Days(_dayIndex).RosterSplits.Count = 0 Then Return 0
                If x.Days(_dayIndex).RosterSplits.Count = 0 Then Return 1
                If y.Days(_dayIndex).RosterSplits.Count = 0 Then Return -1

                Select Case SortBy
                    Case enmRosterSortOptions.SORT_BY_START_TIME
                        If x.Days(_dayIndex).RosterSplits(0).Span.StartTime <> y.Days(_dayIndex).RosterSplits(0).Span.StartTime Then
                            Return x.Days(_dayIndex).RosterSplits(0).Span.StartTime.CompareTo(y.Days(_dayIndex).RosterSplits(0).Span.StartTime)
                        End If
                        ' When start times are equal, the mode is switched to first name so that
                        ' the name comparison below breaks the tie.
                        SortBy = enmRosterSortOptions.SORT_BY_FIRST_NAME

                    Case enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_FIRST_NAME, enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME
                        DepartmentX = x.Days(_dayIndex).RosterSplits(0).Department
                        DepartmentY = y.Days(_dayIndex).RosterSplits(0).Department
                        If DepartmentX <> DepartmentY Then
                            ' With a custom order, departments are ranked by DisplayIndex. A
                            ' department missing from _departments gets -1 and so comes before
                            ' every listed one.
                            If _customDeptOrder Then
                                DepartmentXSortIndex = -1
                                If _departments.Items.ContainsKey(DepartmentX) Then DepartmentXSortIndex = _departments.Items(DepartmentX).DisplayIndex
                                DepartmentYSortIndex = -1
                                If _departments.Items.ContainsKey(DepartmentY) Then DepartmentYSortIndex = _departments.Items(DepartmentY).DisplayIndex
                                Return DepartmentXSortIndex.CompareTo(DepartmentYSortIndex)
                            Else
                                ' Otherwise departments compare as plain culture-sensitive
                                ' strings.
                                Return String.Compare(DepartmentX, DepartmentY)
                            End If
                        End If

                        ' When departments are equal, the mode's name part picks which name key
                        ' decides.
                        If SortBy = enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME Then
                            SortBy = enmRosterSortOptions.SORT_BY_SURNAME
                        Else
                            SortBy = enmRosterSortOptions.SORT_BY_FIRST_NAME
                        End If

                    Case enmRosterSortOptions.SORT_BY_ROLE_THEN_FIRST_NAME, enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME
                        RoleX = x.Days(_dayIndex).RosterSplits(0).RoleType
                        RoleY = y.Days(_dayIndex).RosterSplits(0).RoleType
                        ' Roles have no custom order and compare only as strings.
                        If RoleX <> RoleY Then Return String.Compare(RoleX, RoleY)

                        If SortBy = enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME Then
                            SortBy = enmRosterSortOptions.SORT_BY_SURNAME
                        Else
                            SortBy = enmRosterSortOptions.SORT_BY_FIRST_NAME
                        End If

                End Select

                ' FullName receives the inverse of this flag, so first-name modes and surname
                ' modes build differently ordered name strings, which then sort as text.
                FirstNameFirst = False
                If SortBy = enmRosterSortOptions.SORT_BY_FIRST_NAME OrElse SortBy = enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME Then
                    FirstNameFirst = True
                End If

                StaffCodeX = x.StaffCode
                StaffCodeY = y.StaffCode
                PayrollCodeX = ""
                PayrollCodeY = ""

                ' If the staff code is not in _staffByCode, the name falls back to a message text
                ' followed by the code, and the payroll code stays "".
                StaffNameX = StringResources2.StringTable.GetMessageText(16318) & StaffCodeX
                If _staffByCode.ContainsKey(StaffCodeX) Then
                    StaffX = _staffByCode(StaffCodeX)
                    PayrollCodeX = StaffX.ExternalPayrollCode
                    StaffNameX = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(_nameTemplate, StaffX, Not FirstNameFirst, True, _includeFirstPart, _includeSecondPart, False, False, False, False)
                End If

                StaffNameY = StringResources2.StringTable.GetMessageText(16318) & StaffCodeY
                If _staffByCode.ContainsKey(StaffCodeY) Then
                    StaffY = _staffByCode(StaffCodeY)
                    PayrollCodeY = StaffY.ExternalPayrollCode
                    StaffNameY = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(_nameTemplate, StaffY, Not FirstNameFirst, True, _includeFirstPart, _includeSecondPart, False, False, False, False)
                End If

                ' Payroll modes reach this point without passing through the Select Case and hand
                ' all ordering to ComparePayrollCodes. This also skips the empty-staff-code rule
                ' below.
                If SortBy = enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_SURNAME OrElse SortBy = enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME Then
                    ' For SORT_BY_PAYROLL_CODE_THEN_SURNAME or "first name"
                    Return ComparePayrollCodes(StaffNameX, StaffNameY, PayrollCodeX, PayrollCodeY)
                End If

                ' Rows without a staff code go after rows that have one, whatever their names.
                If x.StaffCode = "" AndAlso y.StaffCode = "" Then Return 0
                If x.StaffCode = "" AndAlso y.StaffCode <> "" Then Return 1
                If y.StaffCode = "" AndAlso x.StaffCode <> "" Then Return -1

                ' The final tie-break is a culture-sensitive comparison of the built names.
                Return String.Compare(StaffNameX, StaffNameY)

            End Function

        End Class

    End Class

End Class
End Namespace
