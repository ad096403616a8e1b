' Supplies comparers that put the roster rows held in clRows (a List of clRow) in order.
' RosterSortComparer orders rows by one enmRosterSortOptions value: an explicit staff-code
' sequence, or department or role of the first rostered split followed by a name, or payroll code
' then name. It captures the staff list, the sort option and flags derived from settings when it
' is built, and reads only those captured values while comparing. DayStartTimeComparer orders rows
' by the start of their first split on one weekday. DaySortComparer's constructor captures a day
' index, staff, sort option, code order and settings.
Imports ObsaTo

Namespace WelroDex

    Partial Public Class clHoursRoster

        Partial Public Class clRows
            Inherits List(Of clRow)

            ''' <summary>
            ''' Whole-roster comparer. The option and lookups are fixed at construction, so a change
            ''' to settings or staff after construction does not affect an existing instance.
            ''' </summary>
            <Serializable> Private Class RosterSortComparer
                Implements IComparer(Of clRow)
                Dim _sortOptions As modEnums.enmRosterSortOptions
                Dim _staffList As Core.StaffList
                Dim _rosterStaffCodes As New List(Of String)
                Dim _payCodeFirstDaySplits As String
                Dim _usesXeroPayroll As Boolean
                Dim _isPayrollBureau As Boolean
                Dim _settings As clGarviDexSettings
                Dim _useDepartmentOrder As Boolean
                Public Sub New(ByVal strPayCodeFirstDaySplits As String, ByVal xcolStaff As Core.StaffList, _
                    ByVal xenmOrderBy As modEnums.enmRosterSortOptions, _
                    ByVal xllistOrder As List(Of String), _
                    ByVal xoSettings As clGarviDexSettings, _
                    ByVal xblTrainee As Boolean)

                    ' When FASTER is off, the staff list is rebuilt through a JSON serialise and
                    ' deserialise round trip, which yields a separate instance from xcolStaff.
                    If Core.FASTER Then
                        _staffList = Core.APIClone(Of Core.StaffList)(xcolStaff)
                    Else
                        _staffList = Core.JSONDeserialise(Of Core.StaffList)(Core.JSONSerialise(xcolStaff, New String() {}))
                    End If
                    _sortOptions = xenmOrderBy
                    _rosterStaffCodes = _comodMain.Clone(xllistOrder)
                    _payCodeFirstDaySplits = strPayCodeFirstDaySplits
                    ' True for either Xero payroll format. It is only passed on to StaffName when
                    ' names are built.
                    _usesXeroPayroll = (xoSettings.PayrollFormat = modEnums.enmPayrollFormat.XERO_API OrElse xoSettings.PayrollFormat = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE)
                    ' Counts as a bureau only when payroll is centralised and this location is the
                    ' bureau itself.
                    _isPayrollBureau = (xoSettings.CentralisedPayrollBureau AndAlso xoSettings.ThisLocationIsPayrollBureau)
                    _settings = xoSettings
                    ' The flag arriving as xblTrainee decides whether differing departments are
                    ' ranked by their position in the settings Departments list.
                    _useDepartmentOrder = xblTrainee
                End Sub

                Public Function Compare(ByVal x As clRow, ByVal y As clRow) As Integer Implements System.Collections.Generic.IComparer(Of clRow).Compare
                    Dim oOrder As modEnums.enmRosterSortOptions = _sortOptions

                    ' Explicit order: a row ranks by where its StaffCode sits in the captured
                    ' list. Codes not in the list sort after all listed ones. Two unlisted rows
                    ' compare equal, as do two rows sharing a code. Example: with list {"A","B"},
                    ' x="B" (1) and y="C" (-1) returns -1, so x comes first.
                    If oOrder = modEnums.enmRosterSortOptions.SORT_BY_ROSTER_BY_EMPLOYEE Then
                        Dim intPosX As Integer = _rosterStaffCodes.IndexOf(x.StaffCode)
                        Dim intPosY As Integer = _rosterStaffCodes.IndexOf(y.StaffCode)
                        If intPosX = intPosY Then
                            Return 0
                        ElseIf intPosX = -1 Then
                            Return 1
                        ElseIf intPosY = -1 Then
                            Return -1
                        ElseIf intPosX < intPosY Then
                            Return -1
                        Else
                            Return 1
                        End If
                    Else
                        ' Rows are grouped by the department of their first rostered split before
                        ' names are considered.
                        If oOrder = modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_FIRST_NAME OrElse oOrder = modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME Then
                            Dim strDepartmentX As String = x.DepartmentForFirstRosteredSplit()
                            Dim strDepartmentY As String = y.DepartmentForFirstRosteredSplit()

                            If strDepartmentX <> strDepartmentY Then
                                If _useDepartmentOrder Then
                                    Dim strPosDepartmentX As Integer
                                    Dim strPosDepartmentY As Integer

                                    strPosDepartmentX = _settings.Departments.IndexOf(strDepartmentX)
                                    strPosDepartmentY = _settings.Departments.IndexOf(strDepartmentY)

                                    ' IndexOf gives -1 for a department missing from settings, so
                                    ' unknown departments sort ahead of listed ones. Two unknown
                                    ' departments tie on position and fall back to String.Compare.
                                    If strPosDepartmentX <> strPosDepartmentY Then Return strPosDepartmentX.CompareTo(strPosDepartmentY)
                                    Return String.Compare(strDepartmentX, strDepartmentY)
                                Else
                                    Return String.Compare(strDepartmentX, strDepartmentY)
                                End If
                            End If

                            ' Once departments match, the local oOrder is switched to a plain name
                            ' sort so the shared name code below finishes the comparison. The
                            ' field _sortOptions is left unchanged.
                            If oOrder = modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME Then
                                oOrder = modEnums.enmRosterSortOptions.SORT_BY_SURNAME
                            Else
                                oOrder = modEnums.enmRosterSortOptions.SORT_BY_FIRST_NAME
                            End If
                        ElseIf oOrder = modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_FIRST_NAME OrElse oOrder = modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME Then
                            Dim strPayCodeX As String = x.RoleForFirstRosteredSplit()
                            Dim strPayCodeY As String = y.RoleForFirstRosteredSplit()

                            ' Roles use only String.Compare; there is no configured role order.
                            If strPayCodeX <> strPayCodeY Then
                                Return String.Compare(strPayCodeX, strPayCodeY)
                            End If

                            If oOrder = modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME Then
                                oOrder = modEnums.enmRosterSortOptions.SORT_BY_SURNAME
                            Else
                                oOrder = modEnums.enmRosterSortOptions.SORT_BY_FIRST_NAME
                            End If
                        End If

                        Dim bFirstNameOnly As Boolean = False

                        ' The first-name flag is set for the first-name options, including payroll
                        ' code then first name.
                        If oOrder = modEnums.enmRosterSortOptions.SORT_BY_FIRST_NAME OrElse oOrder = modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME Then
                            bFirstNameOnly = True
                        End If

                        Dim strSurnameX As String = ""
                        Dim strSurnameY As String = ""

                        ' Both names are built from the captured staff list. The surname variables
                        ' are passed through so the payroll-code comparison below can use them.
                        Dim strStaffNameX As String = StaffUtilsv2_0.StaffName( _
                            _payCodeFirstDaySplits, _staffList, True, bFirstNameOnly, x.StaffCode, _usesXeroPayroll, _isPayrollBureau, False, False, strSurnameX, False, False)

                        Dim strStaffNameY As String = StaffUtilsv2_0.StaffName( _
                            _payCodeFirstDaySplits, _staffList, True, bFirstNameOnly, y.StaffCode, _usesXeroPayroll, _isPayrollBureau, False, False, strSurnameY, False, False)

                        ' Payroll-code options are settled entirely by ComparePayrollCodes, so the
                        ' empty-StaffCode handling below does not apply to them.
                        If oOrder = modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_SURNAME OrElse oOrder = modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME Then
                            Return _comodMain.ComparePayrollCodes(strStaffNameX, strStaffNameY, strSurnameX, strSurnameY)
                        ElseIf x.StaffCode = "" AndAlso y.StaffCode = "" Then
                            Return 0
                        ElseIf x.StaffCode = "" Then
                            Return 1
                        ElseIf y.StaffCode = "" Then
                            Return -1
                        Else
                            Return String.Compare(strStaffNameX, strStaffNameY)
                        End If
                    End If

                End Function

            End Class

            ''' <summary>
            ''' Orders rows by the start time of their first roster split on one weekday.
            ''' </summary>
            <Serializable> Private Class DayStartTimeComparer
                Implements IComparer(Of clRow)
                Dim _dayIndex As Integer = 0
                Public Sub New(ByVal lWeekDayIndex As Integer)
                    _dayIndex = lWeekDayIndex
                End Sub
                Public Function Compare(ByVal x As clRow, ByVal y As clRow) As Integer Implements System.Collections.Generic.IComparer(Of clRow).Compare

                    ' _dayIndex must be a valid index into each row's Days. Rows with no split
                    ' that day sort after rows that have one. Example: x has a split at 09:00 and
                    ' y has none, so the result is -1 and x comes first.
                    If y.Days(_dayIndex).RosterSplits.Count = 0 Then
                        If x.Days(_dayIndex).RosterSplits.Count = 0 Then
                            Return 0
                        Else
                            Return -1
                        End If
                    Else
                        If x.Days(_dayIndex).RosterSplits.Count = 0 Then
                            Return 1
                        Else
                            ' Only the first split of each row is compared. Later splits on the
                            ' same day do not affect the order.
                            Return x.Days(_dayIndex).RosterSplits(0).Span.StartTime.CompareTo(y.Days(_dayIndex).RosterSplits(0).Span.StartTime)
                        End If
                    End If

                End Function
            End Class

            <Serializable> Partial Private Class DaySortComparer
                Implements IComparer(Of clRow)
                Dim _dayIndex As Integer
                Dim _staff As clStaff
                Dim _sortOption As modEnums.enmRosterSortOptions
                Dim _staffCodeOrder As New List(Of String)
                Dim _settings As clGarviDexSettings
                Dim _flagValue As Boolean
                ''' <summary>
                ''' Captures the day index, staff, sort option, staff-code order and settings for
                ''' later comparisons. Staff and order are stored as _comodMain.Clone results rather
                ''' than the arguments themselves.
                ''' </summary>
                Public Sub New(ByVal lWeekDayIndex As Integer, _
                   ByVal xcolStaff As clStaff, _
                   ByVal xenmOrderBy As modEnums.enmRosterSortOptions, _
                   ByVal xllistOrder As List(Of String), _
                   ByVal xoSettings As clGarviDexSettings, _
                   ByVal xblTrainee As Boolean)
                    _dayIndex = lWeekDayIndex
                    _staff = _comodMain.Clone(xcolStaff)
                    _sortOption = xenmOrderBy
                    _staffCodeOrder = _comodMain.Clone(xllistOrder)
                    _settings = xoSettings
                    ' The value passed as xblTrainee is stored here under _flagValue.
                    _flagValue = xblTrainee
                End Sub
            End Class

        End Class

    End Class

End Namespace
