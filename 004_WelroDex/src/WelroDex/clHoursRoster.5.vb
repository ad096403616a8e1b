' Orders roster rows for a single day through two comparers nested in clRows. DaySortComparer
' reads shared fields (_sortOption, _dayIndex, _staffCodeOrder, _settings, _flagValue, _staff) and
' applies a primary key: master employee order, first split start time, department or role. When
' that key ties, it falls back to name or payroll-code ordering. DaySortApi2Comparer only gathers
' its day index, name template, staff lookup and department settings through its constructor.
Option Strict On

Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clHoursRoster

#Region " Nested Class clRows "
    Partial Public Class clRows
        Inherits List(Of clRow)

#Region " Nested Class DaySortComparer "
        Partial Private Class DaySortComparer
            Implements IComparer(Of clRow)

            ''' <summary>
            ''' The result is negative, zero or positive, as List.Sort expects. Rows without splits
            ''' on the day are handled first. The primary key is then compared, and a tie rewrites
            ''' the local sort option to a name option so that the shared name comparison at the end
            ''' settles it.
            ''' </summary>
            Public Function Compare(row1 As clRow, row2 As clRow) As Integer Implements IComparer(Of clRow).Compare
                Dim iResult As Integer
                Dim eSortOption As enmRosterSortOptions
                Dim iIndex1, iIndex2 As Integer
                Dim bFirstNameFirst As Boolean
                Dim sSurname1, sSurname2, sFirstname1, sFirstname2, sDepartment1, sDepartment2, sRoleType1, sRoleType2 As String
                Dim iDeptIndex1, iDeptIndex2 As Integer
                Dim tStart1, tStart2 As clTime

                ' A local copy is used because tie-breaking overwrites the option for this one
                ' call only; writing to _sortOption would change the order for every later
                ' comparison.
                eSortOption = _sortOption

                If eSortOption = enmRosterSortOptions.SORT_BY_ROSTER_BY_EMPLOYEE Then
                    'We don't return 0 unless the staff codes are the same. The result is -1 if the first staff code
                    'comes before the second in the master list, 1 if the first comes after the second in the master list
                    iIndex1 = _staffCodeOrder.IndexOf(row1.StaffCode)
                    iIndex2 = _staffCodeOrder.IndexOf(row2.StaffCode)
                    ' If both codes have the same index, including both missing (-1), no later
                    ' primary branch matches and the rows fall through to the surname comparison
                    ' at the end.
                    If iIndex1 <> iIndex2 Then
                        ' Codes missing from the master list sort after listed ones. For example,
                        ' indexes 2 and 5 give -1, and -1 against 3 gives 1.
                        If iIndex1 = -1 Then
                            iResult = 1
                        ElseIf iIndex2 = -1 Then
                            iResult = -1
                        ElseIf iIndex1 < iIndex2 Then
                            iResult = -1
                        Else
                            iResult = 1
                        End If
                        Return iResult
                    End If
                ElseIf row1.Days(_dayIndex).RosterSplits.Count = 0 Then
                    ' Rows with no splits on the day go after rostered rows. Two such rows return
                    ' 0 with no name tie-break.
                    If row2.Days(_dayIndex).RosterSplits.Count = 0 Then
                        iResult = 0
                    Else
                        iResult = 1
                    End If
                    Return iResult
                ElseIf row2.Days(_dayIndex).RosterSplits.Count = 0 Then
                    ' Past these guards both rows have at least one split, so the branches below
                    ' can safely read RosterSplits(0).
                    iResult = -1
                    Return iResult
                End If

                If eSortOption = enmRosterSortOptions.SORT_BY_START_TIME Then
                    ' Only the first split's start time counts; later splits on the same day are
                    ' ignored.
                    tStart1 = row1.Days(_dayIndex).RosterSplits(0).Span.StartTime
                    tStart2 = row2.Days(_dayIndex).RosterSplits(0).Span.StartTime
                    If tStart1 <> tStart2 Then
                        'clTime does implement CompareTo
                        iResult = tStart1.CompareTo(tStart2)
                        Return iResult
                    End If
                    'Might as well sort by name then!
                    eSortOption = enmRosterSortOptions.SORT_BY_FIRST_NAME

                ElseIf eSortOption = enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_FIRST_NAME OrElse
                       eSortOption = enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME Then
                    sDepartment1 = row1.Days(_dayIndex).RosterSplits(0).Department
                    sDepartment2 = row2.Days(_dayIndex).RosterSplits(0).Department
                    If sDepartment1 <> sDepartment2 Then
                        ' In custom order, departments are ranked by their position in
                        ' _settings.Departments. A department not in that list gets -1 and sorts
                        ' before every listed one. Two unlisted departments are ordered by name.
                        If _flagValue Then
                            ' The rank comes from DepartmentForFirstRosteredSplit rather than
                            ' sDepartment. With Departments = {Bar, Kitchen}, Kitchen (1) against
                            ' Bar (0) gives 1.
                            iDeptIndex1 = _settings.Departments.IndexOf(row1.DepartmentForFirstRosteredSplit())
                            iDeptIndex2 = _settings.Departments.IndexOf(row2.DepartmentForFirstRosteredSplit())
                            iResult = iDeptIndex1.CompareTo(iDeptIndex2)
                            If iResult = 0 Then iResult = String.Compare(sDepartment1, sDepartment2)
                        Else
                            ' Without custom order, departments sort alphabetically using
                            ' String.Compare's default culture-sensitive, case-sensitive rules.
                            iResult = String.Compare(sDepartment1, sDepartment2)
                        End If
                        Return iResult
                    End If
                    'Might as well sort by name then!
                    If eSortOption = enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME Then
                        eSortOption = enmRosterSortOptions.SORT_BY_SURNAME
                    Else
                        eSortOption = enmRosterSortOptions.SORT_BY_FIRST_NAME
                    End If

                ElseIf eSortOption = enmRosterSortOptions.SORT_BY_ROLE_THEN_FIRST_NAME OrElse
                       eSortOption = enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME Then
                    sRoleType1 = row1.Days(_dayIndex).RosterSplits(0).RoleType
                    sRoleType2 = row2.Days(_dayIndex).RosterSplits(0).RoleType
                    If sRoleType1 <> sRoleType2 Then
                        ' Roles are always ordered alphabetically; no custom ranking applies to
                        ' them.
                        iResult = String.Compare(sRoleType1, sRoleType2)
                        Return iResult
                    End If
                    'Might as well sort by name then!
                    If eSortOption = enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME Then
                        eSortOption = enmRosterSortOptions.SORT_BY_SURNAME
                    Else
                        eSortOption = enmRosterSortOptions.SORT_BY_FIRST_NAME
                    End If
                End If

                bFirstNameFirst = False
                ' This flag is passed to StaffName so that the string it returns, which is
                ' compared below, suits the chosen name order. This covers plain first-name
                ' sorting, every department or role or start-time tie resolved to first name, and
                ' payroll-then-first-name.
                If eSortOption = enmRosterSortOptions.SORT_BY_FIRST_NAME OrElse
                   eSortOption = enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME Then
                    bFirstNameFirst = True
                End If

                'Get surname and first name - we'll do sorting by code, if necessary, with ComparePayrollCodes
                sFirstname1 = ""
                sFirstname2 = ""
                ' The output strings start empty, and each row's staff code is passed so that
                ' StaffName can fill the surname and first-name values used below.
                sSurname1 = _comodMain.StaffName(_staff, True, bFirstNameFirst, row1.StaffCode, False, False, sFirstname1, False)
                sSurname2 = _comodMain.StaffName(_staff, True, bFirstNameFirst, row2.StaffCode, False, False, sFirstname2, False)

                If eSortOption = enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_SURNAME OrElse
                   eSortOption = enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME Then
                    ' Payroll options hand both name strings to ComparePayrollCodes. The
                    ' blank-staff-code rules below do not apply to them.
                    iResult = _comodMain.ComparePayrollCodes(sSurname1, sSurname2, sFirstname1, sFirstname2)
                ElseIf row1.StaffCode = "" AndAlso row2.StaffCode = "" Then
                    iResult = 0
                ElseIf row1.StaffCode = "" AndAlso row2.StaffCode <> "" Then
                    iResult = 1
                ElseIf row2.StaffCode = "" AndAlso row1.StaffCode <> "" Then
                    iResult = -1
                Else
                    ' For first-name options this compares the string StaffName built with the
                    ' first name first, not a bare surname.
                    iResult = String.Compare(sSurname1, sSurname2)
                End If

                Return iResult
            End Function
        End Class
#End Region 'Nested Class DaySortComparer

#Region " Nested Class DaySortApi2Comparer "
        <Serializable()>
        Partial Private Class DaySortApi2Comparer
            Implements IComparer(Of clRow)

            ''' <summary>
            ''' Days are read by this index, so it must be valid for each row's Days.
            ''' </summary>
            Private _dayIndex As Integer = 0
            Private _sortOption As enmRosterSortOptions
            Private _staffByCode As SortedList(Of String, StaffListItem)
            Private _departmentOrder As New List(Of String)
            Private _nameTemplate As String
            Private _includeFirstPart As Boolean
            Private _includeSecondPart As Boolean
            Private _departments As Departments
            Private _customDeptOrder As Boolean

            ''' <summary>
            ''' settings must be non-null because its Departments and Roster.CustomDeptOrder are
            ''' read at once. staffByCode is a reference type, so the stored field refers to the
            ''' caller's list rather than a separate one.
            ''' </summary>
            Public Sub New(dayIndex As Integer, nameTemplate As String, staffByCode As SortedList(Of String, StaffListItem), sortOption As enmRosterSortOptions, departmentOrder As List(Of String), includeFirstPart As Boolean, includeSecondPart As Boolean, settings As UserSettings)
                _dayIndex = dayIndex
                _staffByCode = staffByCode
                _sortOption = sortOption
                _departmentOrder = _comodMain.Clone(Of List(Of String))(departmentOrder)
                _nameTemplate = nameTemplate
                _includeFirstPart = includeFirstPart
                _includeSecondPart = includeSecondPart
                _departments = settings.Departments
                _customDeptOrder = settings.Roster.CustomDeptOrder
            End Sub

        End Class
#End Region 'Nested Class DaySortApi2Comparer

    End Class

#End Region 'Nested Class clRows

End Class
End Namespace
