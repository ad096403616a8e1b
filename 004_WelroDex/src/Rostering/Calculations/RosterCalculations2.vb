' Aggregates a roster day's shifts and their splits into minute and hour totals, filtered by staff
' code, role and department, and also edits or rebuilds a day. Every total walks Day.Shifts and
' then each shift's Splits, applying the same role and department tests before it asks the split
' or shift helpers for minutes. Break deduction is applied per split, so each split longer than
' the threshold loses the break minutes once. Clear removes matching splits in place, and
' CopyShiftsInDateRange builds a new Day without touching the one passed in.
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster
Imports WelroDex.RosterUtilsv2_0


Namespace Rostering.Calculations
Module RosterCalculations2

    ''' <summary>
    ''' Returns the existing shift for staffCode so callers edit the day's own instance, or appends
    ''' a new shift and returns that. An empty staffCode always appends a fresh shift, even if an
    ''' unnamed shift already exists, so repeated calls with "" add one shift each.
    ''' </summary>
    Public Function FindOrAddShift(ByRef rosterDay As Day, ByVal staffCode As String) As Shift
        Dim result As Shift
        Dim index As Integer = IndexOfShiftByStaff(rosterDay, staffCode)

        If index = -1 Or staffCode = "" Then
            result = New Shift()
            result.StaffCode = staffCode
            rosterDay.Shifts.Add(result)

        Else
            result = rosterDay.Shifts(index)
        End If

        Return result

    End Function

    ''' <summary>
    ''' Linear scan that returns the index of the first shift whose StaffCode matches exactly, or -1
    ''' when no shift matches or the day has none.
    ''' </summary>
    Public Function IndexOfShiftByStaff(ByVal rosterDay As Day, ByVal staffCode As String) As Integer
        Dim r As Integer = -1

        For g As Integer = 0 To rosterDay.Shifts.Count - 1
            If rosterDay.Shifts(g).StaffCode = staffCode Then
                r = g
                Exit For
            End If
        Next

        Return r
    End Function

    ''' <summary>
    ''' A split counts when its Role is empty or in roles, and department is empty or equals its
    ''' Department. An empty roles list therefore only matches splits with no role. Example: a 300
    ''' minute split with threshold 240 and break 30 adds 270; a 240 minute split adds all 240,
    ''' since the test is strictly greater.
    ''' </summary>
    Public Function TotalMinutesForRoleAndDepartment(ByVal rosterDay As Day, ByVal department As String, ByVal roles As List(Of String), ByVal deductBreaks As Boolean, ByVal breakThreshold As Integer, ByVal breakMinutes As Integer) As Long
        Dim minsum As Long = 0

        'sum the roster for the roster day, department and role
        For s1 = 0 To rosterDay.Shifts.Count - 1
            ' Per-shift running total, kept as Integer and added to the Long day total after the
            ' shift's splits are done.
            Dim shiftsum As Integer = 0
            For p = 0 To rosterDay.Shifts(s1).Splits.Count - 1
                Dim s As Split = rosterDay.Shifts(s1).Splits(p)
                If s.Role = "" OrElse roles.Contains(s.Role) Then
                    If department = "" OrElse s.Department = department Then
                        Dim x As Integer = _Split.modAPISplit.Minutes(rosterDay.Shifts(s1).Splits(p))
                        shiftsum += x
                        If deductBreaks = True AndAlso x > breakThreshold Then
                            shiftsum -= breakMinutes
                        End If
                    End If
                End If

                s = Nothing
            Next

            minsum += shiftsum
        Next
        Return minsum

    End Function

    ''' <summary>
    ''' Same as the single-department version, but an empty departments list matches every
    ''' department instead of an empty string.
    ''' </summary>
    Public Function TotalMinutesForRolesAndDepartments(ByVal rosterDay As Day, ByVal departments As List(Of String), ByVal roles As List(Of String), ByVal deductBreaks As Boolean, ByVal breakThreshold As Integer, ByVal breakMinutes As Integer) As Long
        Dim minsum As Long = 0

        'sum the roster for the roster day, department and role
        For s1 = 0 To rosterDay.Shifts.Count - 1
            Dim shiftsum As Integer = 0
            For p = 0 To rosterDay.Shifts(s1).Splits.Count - 1
                Dim s As Split = rosterDay.Shifts(s1).Splits(p)

                If s.Role = "" OrElse roles.Contains(s.Role) Then
                    If departments.Count = 0 OrElse departments.Contains(s.Department) Then
                        Dim x As Integer = _Split.modAPISplit.Minutes(rosterDay.Shifts(s1).Splits(p))
                        shiftsum += x
                        If deductBreaks Then
                            If x > breakThreshold Then
                                shiftsum -= breakMinutes
                            End If
                        End If
                    End If
                End If

                s = Nothing
            Next

            minsum += shiftsum
        Next
        Return minsum

    End Function

    ''' <summary>
    ''' There is no role filter here. A split matches when the list is empty, contains its
    ''' department, or has "" as its first entry; the OrElse order means departments(0) is only read
    ''' once the list is known to be non-empty.
    ''' </summary>
    Public Function TotalMinutesForDepartments(ByVal rosterDay As Day, ByVal departments As List(Of String), ByVal deductBreaks As Boolean, ByVal breakThreshold As Integer, ByVal breakMinutes As Integer) As Long
        'sums the roster day
        Dim minsum As Long = 0

        'sum the roster for the roster day and departments
        For s1 = 0 To rosterDay.Shifts.Count - 1
            Dim shiftsum As Integer = 0
            For p = 0 To rosterDay.Shifts(s1).Splits.Count - 1
                Dim s As Split = rosterDay.Shifts(s1).Splits(p)

                If departments.Count = 0 OrElse departments.Contains(s.Department) OrElse departments(0) = "" Then
                    Dim x As Integer = _Split.modAPISplit.Minutes(rosterDay.Shifts(s1).Splits(p))
                    shiftsum += x
                    If deductBreaks Then
                        If x > breakThreshold Then
                            shiftsum -= breakMinutes
                        End If
                    End If
                End If

                s = Nothing
            Next

            minsum += shiftsum
        Next
        Return minsum
    End Function

    ''' <summary>
    ''' Sums the minutes each matching split overlaps the window from startTime to 60 minutes later
    ''' (3600 / 60), then converts to hours rounded to two places. Example: 45 overlapping minutes
    ''' give 0.75.
    ''' </summary>
    Public Function OverlapHoursForRoleAndDepartment(ByVal rosterDay As Day, ByVal startTime As DateTime, ByVal department As String, ByVal roles As List(Of String)) As Single
        Dim mins As Integer = 0

        For b1 = 0 To rosterDay.Shifts.Count - 1
            For p = 0 To rosterDay.Shifts(b1).Splits.Count - 1
                Dim s As Split = rosterDay.Shifts(b1).Splits(p)

                If s.Role = "" OrElse roles.Contains(s.Role) Then
                    If department = "" OrElse s.Department = department Then
                        mins += _Split.modAPISplit.OverlapMinutes(rosterDay.Shifts(b1).Splits(p), startTime, startTime.AddMinutes(3600 / 60))
                    End If
                End If

                s = Nothing
            Next
        Next

        ' mins / 60 is floating division, so 50 minutes becomes 0.83 after rounding, not zero.
        Return Math.Round(mins / 60, 2)
    End Function

    ''' <summary>
    ''' List version of the hourly overlap; an empty departments list matches all departments, and
    ''' the role test is the same as above.
    ''' </summary>
    Public Function OverlapHoursForRolesAndDepartments(ByVal rosterDay As Day, ByVal startTime As DateTime, ByVal departments As List(Of String), ByVal roles As List(Of String)) As Single
        Dim mins As Integer = 0

        For b1 = 0 To rosterDay.Shifts.Count - 1
            For p = 0 To rosterDay.Shifts(b1).Splits.Count - 1
                Dim s As Split = rosterDay.Shifts(b1).Splits(p)

                If s.Role = "" OrElse roles.Contains(s.Role) Then
                    If departments.Count = 0 OrElse departments.Contains(s.Department) Then
                        mins += _Split.modAPISplit.OverlapMinutes(rosterDay.Shifts(b1).Splits(p), startTime, startTime.AddMinutes(3600 / 60))
                    End If
                End If

                s = Nothing
            Next
        Next

        Return Math.Round(mins / 60, 2)
    End Function

    ''' <summary>
    ''' Adds MinutesRostered for every shift with this staff code, not just the first, so a staff
    ''' member with several shifts on the day gets their combined minutes.
    ''' </summary>
    Public Function MinutesRosteredForStaffAndRole(ByVal rosterDay As Day, ByVal staffCode As String, ByVal department As String, ByVal roles As List(Of String), ByVal deductBreaks As Boolean, ByVal breakThreshold As Integer, ByVal breakMinutes As Integer) As Long
        Dim minsum As Long = 0
        For s = 0 To rosterDay.Shifts.Count - 1
            If rosterDay.Shifts(s).StaffCode = staffCode Then
                minsum = minsum + _Shift.modAPIShift.MinutesRostered(rosterDay.Shifts(s), department, roles, deductBreaks, breakThreshold, breakMinutes)
            End If
        Next

        Return minsum
    End Function

    ''' <summary>
    ''' Same per-staff sum, but uses the MinutesRostered overload that takes a list of departments.
    ''' </summary>
    Public Function MinutesRosteredForStaffByRoles(ByVal rosterDay As Day, ByVal staffCode As String, ByVal departments As List(Of String), ByVal roles As List(Of String), ByVal deductBreaks As Boolean, ByVal breakThreshold As Integer, ByVal breakMinutes As Integer) As Long
        Dim minsum As Long = 0
        For s = 0 To rosterDay.Shifts.Count - 1
            If rosterDay.Shifts(s).StaffCode = staffCode Then
                minsum = minsum + _Shift.modAPIShift.MinutesRostered(rosterDay.Shifts(s), departments, roles, deductBreaks, breakThreshold, breakMinutes)
            End If
        Next

        Return minsum
    End Function

    ''' <summary>
    ''' Day total across all shifts with no staff or role filter, using the overload that takes
    ''' departments but no roles.
    ''' </summary>
    Public Function TotalMinutesRostered(ByVal rosterDay As Day, ByVal departments As List(Of String), ByVal deductBreaks As Boolean, ByVal breakThreshold As Integer, ByVal breakMinutes As Integer) As Long
        Dim minsum As Long = 0
        For j = 0 To rosterDay.Shifts.Count - 1
            minsum = minsum + _Shift.modAPIShift.MinutesRostered(rosterDay.Shifts(j), departments, deductBreaks, breakThreshold, breakMinutes)
        Next
        Return minsum
    End Function

    Public Function MinutesRosteredForNamedStaff(ByVal rosterDay As Day, ByVal staffCode As String, ByVal departments As List(Of String), ByVal deductBreaks As Boolean, ByVal breakThreshold As Integer, ByVal breakMinutes As Integer) As Long
        Dim minsum As Long = 0
        ' An empty staffCode returns 0 rather than summing shifts with no staff code.
        If staffCode <> "" Then
            For j = 0 To rosterDay.Shifts.Count - 1
                If rosterDay.Shifts(j).StaffCode = staffCode Then
                    minsum = minsum + _Shift.modAPIShift.MinutesRostered(rosterDay.Shifts(j), departments, deductBreaks, breakThreshold, breakMinutes)
                End If
            Next
        End If
        Return minsum
    End Function

    ''' <summary>
    ''' Removes every split in Department, or every split when Department is empty. Both loops run
    ''' backwards so RemoveAt never shifts an index still to be visited.
    ''' </summary>
    Public Sub Clear(ByRef RosterDay As Day, ByVal Department As String)
        For s = RosterDay.Shifts.Count - 1 To 0 Step -1
            Dim removed As Boolean = False
            For p = RosterDay.Shifts(s).Splits.Count - 1 To 0 Step -1
                If RosterDay.Shifts(s).Splits(p).Department = Department Or Department = "" Then
                    RosterDay.Shifts(s).Splits.RemoveAt(p)
                    removed = True
                End If
            Next
            ' A shift is dropped only when this call removed splits and left it empty; a shift
            ' that already had no splits is kept.
            If removed = True Then
                If RosterDay.Shifts(s).Splits.Count = 0 Then RosterDay.Shifts.RemoveAt(s)
            End If
        Next
    End Sub

    ''' <summary>
    ''' An empty Departments list clears every split; otherwise only splits whose department is
    ''' listed are removed.
    ''' </summary>
    Public Sub Clear(ByRef RosterDay As Day, ByVal Departments As List(Of String))
        For s = RosterDay.Shifts.Count - 1 To 0 Step -1
            Dim removed As Boolean = False
            For p = RosterDay.Shifts(s).Splits.Count - 1 To 0 Step -1
                If Departments.Count = 0 OrElse Departments.Contains(RosterDay.Shifts(s).Splits(p).Department) Then
                    RosterDay.Shifts(s).Splits.RemoveAt(p)
                    removed = True
                End If
            Next
            If removed = True AndAlso RosterDay.Shifts(s).Splits.Count = 0 Then
                RosterDay.Shifts.RemoveAt(s)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a new Day rather than editing rosterDay. Budget, DepartmentInfo, StaffCode and
    ''' Qualifications are assigned across, and each split is passed through MoveToNewDay with
    ''' fromDate and toDate. Shift and split order match the source.
    ''' </summary>
    Public Function CopyShiftsInDateRange(ByVal rosterDay As Day, ByVal fromDate As Date, ByVal toDate As Date) As Day
        'moves the roster to a new day
        Dim s1 As Integer, s2 As Integer
        Dim newday As New Day
        newday.Budget = rosterDay.Budget
        newday.DepartmentInfo = rosterDay.DepartmentInfo
        For s1 = 0 To rosterDay.Shifts.Count - 1
            Dim dayshift As Shift = rosterDay.Shifts(s1)
            Dim ss1 As New Shift
            ss1.StaffCode = dayshift.StaffCode
            ss1.Qualifications = dayshift.Qualifications
            For s2 = 0 To rosterDay.Shifts(s1).Splits.Count - 1
                ss1.Splits.Add(_Split.modAPISplit.MoveToNewDay(rosterDay.Shifts(s1).Splits(s2), fromDate, toDate))
            Next
            newday.Shifts.Add(ss1)
        Next

        Return newday

    End Function

    ''' <summary>
    ''' Counts shifts, not distinct staff codes, whose filtered MinutesRostered is positive. A staff
    ''' code on two qualifying shifts counts twice, and a shift whose break deductions bring it to
    ''' zero or below is not counted.
    ''' </summary>
    Public Function CountShiftsWithMinutes(ByVal RosterDay As Day, ByVal Departments As List(Of String), ByVal roles As List(Of String), ByVal deductBreaks As Boolean, ByVal breakThreshold As Integer, ByVal breakMinutes As Integer) As Integer
        Dim numberstaff As Integer = 0
        For b = 0 To RosterDay.Shifts.Count - 1
            If _Shift.modAPIShift.MinutesRostered(RosterDay.Shifts(b), Departments, roles, deductBreaks, breakThreshold, breakMinutes) > 0 Then
                numberstaff = numberstaff + 1
            End If
        Next
        Return numberstaff
    End Function
End Module
End Namespace
