' Finds the earliest rostered start and latest rostered finish across roster rows for one day, and
' lets the row list be sorted, searched and extended by staff code. Every sort method passes a
' comparer to the built-in List sort. RowComparerHolder orders rows by roster sequence, department
' or role, then breaks ties by staff name or payroll code. Rows with an empty staff code are left
' out of the time queries unless the caller includes unassigned shifts, and the name comparison
' puts them last.
Imports WelroDex.clCloudConnection

Namespace WelroDex
Partial Public Class clHoursRoster

    Public Function EarliestRosteredStart(ByVal iDay As Integer, ByVal IncludeUnassignedShifts As Boolean) As clTime
        ' Starts at 24:00 so that any earlier start replaces it. If no counted row has a split
        ' that day, 24:00 comes back unchanged.
        Dim tmEarliest As New clTime(24, 0)
        Dim Splits As clSplits
        For i As Integer = 0 To Rows.Count - 1
            If Rows(i).StaffCode <> "" OrElse IncludeUnassignedShifts Then
                Splits = Rows(i).Days(iDay).RosterSplits
                If Splits.Count > 0 Then
                    ' Only each row's first split is read, so the result is the smallest of the
                    ' rows' first-split starts.
                    If Splits(0).Span.StartTime < tmEarliest Then
                        tmEarliest = Splits(0).Span.StartTime
                    End If
                End If
            End If
        Next
        Return tmEarliest
    End Function

    Public Function LatestRosteredFinish(ByVal iDay As Integer, ByVal IncludeUnassignedShifts As Boolean) As clTime
        ' Starts at 0:00 so that any later finish replaces it. It is returned as is when nothing
        ' is rostered on the day.
        Dim tmLatest As New clTime(0, 0)
        Dim Splits As clSplits
        For i As Integer = 0 To Rows.Count - 1
            If Rows(i).StaffCode <> "" OrElse IncludeUnassignedShifts Then
                Splits = Rows(i).Days(iDay).RosterSplits
                If Splits.Count > 0 Then
                    ' Only each row's last split is read, so the result is the largest of the
                    ' rows' last-split ends.
                    If Splits(Splits.Count - 1).Span.EndTime > tmLatest Then
                        tmLatest = Splits(Splits.Count - 1).Span.EndTime
                    End If
                End If
            End If
        Next
        Return tmLatest
    End Function

    <Serializable()> _
    Partial Public Class clRows
        Inherits List(Of clRow)

        Public Sub Sort(ByVal stfUse As clStaff, _
                        ByVal SortOption As modEnums.enmRosterSortOptions, _
                        ByVal CodeOrderFromRoster As List(Of String), ByVal SiteGarviDex As clGarviDexSettings, ByVal CustomDeptOrder As Boolean)
            ' List(Of T).Sort is not stable, so rows the comparer calls equal (returning 0) may
            ' swap places between sorts.
            MyBase.Sort(New RowComparerHolder(stfUse, SortOption, CodeOrderFromRoster, SiteGarviDex, CustomDeptOrder))
        End Sub

        Public Sub SortAPI2(ByVal SiteCode As String, ByVal stfUse As ObsaTo.Core.StaffList, _
                        ByVal SortOption As modEnums.enmRosterSortOptions, _
                        ByVal CodeOrderFromRoster As List(Of String), ByVal SiteGarviDex As clGarviDexSettings, ByVal CustomDeptOrder As Boolean)
            MyBase.Sort(New RosterSortComparer(SiteCode, stfUse, SortOption, CodeOrderFromRoster, SiteGarviDex, CustomDeptOrder))
        End Sub


        Public Sub SortByStartTime(ByVal iDay As Integer)
            MyBase.Sort(New DayStartTimeComparer(iDay))
        End Sub

        Public Sub SortDay(ByVal iDay As Integer, ByVal stfUse As clStaff, _
                        ByVal SortOption As modEnums.enmRosterSortOptions, _
                        ByVal CodeOrderFromRoster As List(Of String), ByVal SiteGarviDex As clGarviDexSettings, _
                        ByVal CustomDeptOrder As Boolean)
            MyBase.Sort(New DaySortComparer(iDay, stfUse, SortOption, CodeOrderFromRoster, SiteGarviDex, CustomDeptOrder))
        End Sub

        Public Sub SortDayAPI2(ByVal iDay As Integer, ByVal SiteCode As String, ByVal FullStaffList As SortedList(Of String, ObsaTo.Core.StaffListItem), _
                        ByVal SortOption As modEnums.enmRosterSortOptions, ByVal CodeOrderFromRoster As List(Of String), ByVal IsUseXero As Boolean, _
                        ByVal IsPayroll As Boolean, ByVal SiteUserSettings As ObsaTo.Core.UserSettings)
            MyBase.Sort(New DaySortApi2Comparer(iDay, SiteCode, FullStaffList, SortOption, CodeOrderFromRoster, IsUseXero, IsPayroll, SiteUserSettings))
        End Sub

        ''' <summary>
        ''' Linear scan that returns the first row with a matching code, or -1. It sits alongside
        ''' the inherited IndexOf(clRow) rather than replacing it.
        ''' </summary>
        Public Overloads Function IndexOf(ByVal StaffCode As String) As Integer
            For i As Integer = 0 To Count - 1
                If MyBase.Item(i).StaffCode = StaffCode Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' The new row has only its staff code set and goes to the end of the list. An existing row
        ''' with the same code is not checked for, so duplicates are possible.
        ''' </summary>
        Public Overloads Function Add(ByVal StaffCode As String) As clRow
            Dim Row As New clRow
            Row.StaffCode = StaffCode
            MyBase.Add(Row)
            Return Row
        End Function

        <Serializable()> _
        Partial Private Class RowComparerHolder
            Implements IComparer(Of clRow)

            Private _sortOption As modEnums.enmRosterSortOptions
            Private _staff As clStaff
            Private _codeOrder As New List(Of String)
            Private _siteSettings As clGarviDexSettings
            Private _customDeptOrder As Boolean

            Public Sub New(ByVal stfUse As clStaff, ByVal SortOption As modEnums.enmRosterSortOptions, _
                           ByVal CodeOrderFromRoster As List(Of String), ByVal SiteGarviDex As clGarviDexSettings, _
                           ByVal CustomDeptOrder As Boolean)
                _staff = _comodMain.Clone(Of clStaff)(stfUse)
                _sortOption = SortOption
                _codeOrder = _comodMain.Clone(Of List(Of String))(CodeOrderFromRoster)
                _siteSettings = SiteGarviDex
                _customDeptOrder = CustomDeptOrder
            End Sub

            Public Function Compare(ByVal RowA As clRow, ByVal RowB As clRow) As Integer Implements IComparer(Of clRow).Compare
                ' A local copy is used because the department and role branches rewrite it to a
                ' name option for the tie-break. Writing to _sortOption instead would change every
                ' later comparison.
                Dim SortOpt As modEnums.enmRosterSortOptions = _sortOption

                If SortOpt = modEnums.enmRosterSortOptions.SORT_BY_ROSTER_BY_EMPLOYEE Then
                    Dim iIndexA As Integer = _codeOrder.IndexOf(RowA.StaffCode)
                    Dim iIndexB As Integer = _codeOrder.IndexOf(RowB.StaffCode)
                    ' With roster order {"B","A"}, B (index 0) sorts before A (index 1). A code
                    ' missing from the order gets -1 and sorts after every listed code. Two
                    ' missing codes tie.
                    If iIndexA = iIndexB Then
                        Return 0
                    ElseIf iIndexA = -1 Then
                        Return 1
                    ElseIf iIndexB = -1 Then
                        Return -1
                    ElseIf iIndexA < iIndexB Then
                        Return -1
                    Else
                        Return 1
                    End If
                ElseIf SortOpt = modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_FIRST_NAME OrElse _
                       SortOpt = modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME Then
                    ' The department of each row's first rostered split decides the order whenever
                    ' the two departments differ.
                    Dim DeptA As String = RowA.DepartmentForFirstRosteredSplit()
                    Dim DeptB As String = RowB.DepartmentForFirstRosteredSplit()
                    If DeptA <> DeptB Then
                        If _customDeptOrder Then
                            ' With Departments {"Kitchen","Bar"}, Kitchen (0) sorts before Bar (1)
                            ' even though Bar is first alphabetically. A department missing from
                            ' the list gets -1 and sorts ahead of the listed ones. Two missing
                            ' departments fall back to the alphabetical compare below.
                            Dim iDeptA As Integer = _siteSettings.Departments.IndexOf(RowA.DepartmentForFirstRosteredSplit())
                            Dim iDeptB As Integer = _siteSettings.Departments.IndexOf(RowB.DepartmentForFirstRosteredSplit())
                            If iDeptA <> iDeptB Then
                                Return iDeptA.CompareTo(iDeptB)
                            End If
                            Return String.Compare(DeptA, DeptB)
                        Else
                            Return String.Compare(DeptA, DeptB)
                        End If
                    End If
                    ' Departments are equal here, so the option is narrowed to a plain name sort
                    ' and the name comparison below breaks the tie.
                    If SortOpt = modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME Then
                        SortOpt = modEnums.enmRosterSortOptions.SORT_BY_SURNAME
                    Else
                        SortOpt = modEnums.enmRosterSortOptions.SORT_BY_FIRST_NAME
                    End If
                ElseIf SortOpt = modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_FIRST_NAME OrElse _
                       SortOpt = modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME Then
                    Dim RoleA As String = RowA.RoleForFirstRosteredSplit()
                    Dim RoleB As String = RowB.RoleForFirstRosteredSplit()
                    If RoleA <> RoleB Then
                        ' Roles only ever use alphabetical order. There is no custom order for
                        ' them as there is for departments.
                        Return String.Compare(RoleA, RoleB)
                    End If
                    If SortOpt = modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME Then
                        SortOpt = modEnums.enmRosterSortOptions.SORT_BY_SURNAME
                    Else
                        SortOpt = modEnums.enmRosterSortOptions.SORT_BY_FIRST_NAME
                    End If
                End If

                ' Only the first-name and payroll-then-first-name options pass True. Every other
                ' option, the surname ones included, passes False to StaffName.
                Dim bFirstName As Boolean = False
                If SortOpt = modEnums.enmRosterSortOptions.SORT_BY_FIRST_NAME OrElse _
                   SortOpt = modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME Then
                    bFirstName = True
                End If

                Dim PayrollCodeA As String = ""
                Dim PayrollCodeB As String = ""
                ' PayrollCodeA and PayrollCodeB start empty and are passed to StaffName. They are
                ' then read by the payroll comparison below.
                Dim NameA As String = _comodMain.StaffName(_staff, True, bFirstName, RowA.StaffCode, False, False, PayrollCodeA, False)
                Dim NameB As String = _comodMain.StaffName(_staff, True, bFirstName, RowB.StaffCode, False, False, PayrollCodeB, False)

                If SortOpt = modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_SURNAME OrElse _
                   SortOpt = modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME Then
                    ' The payroll options return here, so the empty-staff-code rule below never
                    ' applies to them.
                    Return _comodMain.ComparePayrollCodes(NameA, NameB, PayrollCodeA, PayrollCodeB)
                End If

                ' Rows with an empty staff code sort after staffed rows, and two such rows tie.
                ' Staffed rows are ordered by String.Compare on the names, which is
                ' culture-sensitive and case-sensitive.
                If RowA.StaffCode = "" AndAlso RowB.StaffCode = "" Then
                    Return 0
                ElseIf RowA.StaffCode = "" AndAlso RowB.StaffCode <> "" Then
                    Return 1
                ElseIf RowB.StaffCode = "" AndAlso RowA.StaffCode <> "" Then
                    Return -1
                Else
                    Return String.Compare(NameA, NameB)
                End If
            End Function
        End Class
    End Class

End Class
End Namespace
