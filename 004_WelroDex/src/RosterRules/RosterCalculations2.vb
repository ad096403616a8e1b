' Helpers that look up, tally, clear and re-date the shifts of a single roster day and their
' splits. The tallies walk every shift and split and keep a split when its role is empty or listed
' and its department matches. They then sum either whole split minutes, less an optional break
' taken from site settings, or each split's overlap with a one-hour window. The per-staff totals
' leave the per-shift filtering to modAPIShift.MinutesRostered. AddShiftForStaff and both Clear
' overloads add or remove entries in the day's lists, and the clone function rebuilds each shift's
' splits moved into a date range.
Option Strict On
Option Explicit On


Imports WelroDex.RosterUtilsv1_0
Imports WelroDex._comodMain
Imports WelroDex.RosterUtilsv1_0._Shift
Imports WelroDex.RosterUtilsv1_0._Split

Namespace RosterRules
Module RosterCalculations2

    ''' <summary>
    ''' Get the shift of the specified staff, adding a new shift when none is found.
    ''' </summary>
    Public Function AddShiftForStaff(ByRef RosterDay As SolriNia.Core.RosterDay, ByVal StaffCode As String) As SolriNia.Core.Shift

        Dim Item As SolriNia.Core.Shift
        With RosterDay
            ' Or does not short-circuit, so the lookup runs even for an empty staff code; an empty
            ' code still always takes the add branch, so each such call appends another unnamed
            ' shift instead of reusing one.
            Dim Index As Integer = FindShiftIndex(RosterDay, StaffCode)
            If Index = -1 Or StaffCode = "" Then
                Item = New SolriNia.Core.Shift
                Item.StaffCode = StaffCode
                .Shifts.Add(Item)
            Else
                Item = .Shifts(Index)
            End If
        End With
        Return Item
    End Function

    ''' <summary>
    ''' Linear scan that returns the index of the first shift whose StaffCode matches, so with
    ''' duplicate codes later shifts are never found; -1 means no match, including on a day with no
    ''' shifts.
    ''' </summary>
    Public Function FindShiftIndex(ByVal RosterDay As SolriNia.Core.RosterDay, ByVal StaffCode As String) As Integer
        With RosterDay
            Dim X As Integer
            For X = 0 To .Shifts.Count - 1
                Dim Shift As SolriNia.Core.Shift = .Shifts(X)
                If Shift.StaffCode = StaffCode Then
                    Return X
                End If
            Next
        End With
        Return -1
    End Function

    ''' <summary>
    ''' Get rostered shift length for specified department/role(s).
    ''' </summary>
    ''' <param name="Department">If nothing is specified all shifts will be tallied.</param>
    ''' <param name="Roles">Splits without a role are always tallied.</param>
    ''' <returns>Minutes rostered of specified department/role(s).</returns>
    Public Function TotalMinutesForDepartmentRoles(ByVal RosterDay As SolriNia.Core.RosterDay, ByVal Department As String, ByVal Roles As List(Of String)) As Long
        Dim Minutes As Long = 0
        For X As Integer = 0 To RosterDay.Shifts.Count - 1
            Dim Shift As SolriNia.Core.Shift = RosterDay.Shifts(X)
            ' Minutes are summed per shift as Integer and only widened to Long when added to the
            ' day total.
            Dim ShiftMinutes As Integer = 0
            For S As Integer = 0 To Shift.Splits.Count - 1
                Dim Split As SolriNia.Core.Split = Shift.Splits(S)
                Dim Tally As Boolean = False
                ' A split with an empty role is kept whatever Roles holds, but Roles.Contains is
                ' called for every other split, so Roles must be a list, not Nothing.
                If Split.Role = "" OrElse Roles.Contains(Split.Role) Then
                    Tally = True
                End If
                If Tally Then
                    ' An empty Department string disables the department filter, so every kept
                    ' split is counted.
                    If Department = "" OrElse Split.Department = Department Then
                        Dim SplitMinutes As Integer = modAPISplit.Minutes(Shift.Splits(S))
                        ShiftMinutes += SplitMinutes
                        ' The break is deducted per split, not per shift: with breaks on,
                        ' InsertWhenLongerThan 300 and InsertMinutes 30, a 360-minute split adds
                        ' 330, while a split of exactly 300 adds 300 because the test is strictly
                        ' greater; a shift with two long splits loses two breaks.
                        If WelroDex._comodFiles.SiteSettings.Breaks.Use Then
                            If SplitMinutes > WelroDex._comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then
                                ShiftMinutes -= WelroDex._comodFiles.SiteSettings.Breaks.InsertMinutes
                            End If
                        End If
                    End If
                End If
                Split = Nothing
            Next
            Minutes += ShiftMinutes
        Next
        Return Minutes
    End Function

    ''' <summary>
    ''' Get rostered shift length for specified department(s)/role(s).
    ''' </summary>
    ''' <param name="Departments">If nothing is specified all shifts will be tallied.</param>
    ''' <param name="Roles">Splits without a role are always tallied.</param>
    ''' <returns>Minutes rostered of specified department(s)/role(s).</returns>
    Public Function TotalMinutesForDepartments(ByVal RosterDay As SolriNia.Core.RosterDay, ByVal Departments As List(Of String), ByVal Roles As List(Of String)) As Long
        ' A Nothing department list is replaced with an empty one, which the test below treats as
        ' all departments; Roles gets no such substitution.
        If Departments Is Nothing Then Departments = New List(Of String)
        Dim Minutes As Long = 0
        For X As Integer = 0 To RosterDay.Shifts.Count - 1
            Dim Shift As SolriNia.Core.Shift = RosterDay.Shifts(X)
            Dim ShiftMinutes As Integer = 0
            For S As Integer = 0 To Shift.Splits.Count - 1
                Dim Split As SolriNia.Core.Split = Shift.Splits(S)
                Dim Tally As Boolean = False
                If Split.Role = "" OrElse Roles.Contains(Split.Role) Then
                    Tally = True
                End If
                If Tally Then
                    ' An empty list counts every department; otherwise the split's department must
                    ' appear in the list exactly as stored.
                    If Departments.Count = 0 OrElse Departments.Contains(Split.Department) Then
                        Dim SplitMinutes As Integer = modAPISplit.Minutes(Shift.Splits(S))
                        ShiftMinutes += SplitMinutes
                        If WelroDex._comodFiles.SiteSettings.Breaks.Use Then
                            If SplitMinutes > WelroDex._comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then
                                ShiftMinutes -= WelroDex._comodFiles.SiteSettings.Breaks.InsertMinutes
                            End If
                        End If
                    End If
                End If
                Split = Nothing
            Next
            Minutes += ShiftMinutes
        Next
        Return Minutes
    End Function

    ''' <summary>
    ''' Sum hours rostered in a time period for specified department/role(s).
    ''' </summary>
    ''' <param name="Department">If nothing is specified all shifts will be tallied.</param>
    ''' <param name="Roles">Splits without a role are always tallied.</param>
    ''' <returns>Sum of hours rostered in a time period.</returns>
    Public Function OverlapHoursForDepartment(ByVal RosterDay As SolriNia.Core.RosterDay, ByVal Time As DateTime, ByVal Department As String, ByVal Roles As List(Of String)) As Single
        Dim Minutes As Integer = 0
        For X As Integer = 0 To RosterDay.Shifts.Count - 1
            For S As Integer = 0 To RosterDay.Shifts(X).Splits.Count - 1
                Dim Split As SolriNia.Core.Split = RosterDay.Shifts(X).Splits(S)
                Dim Tally As Boolean = False
                If Split.Role = "" OrElse Roles.Contains(Split.Role) Then
                    Tally = True
                End If
                If Tally Then
                    If Department = "" OrElse Split.Department = Department Then
                        ' Only the part of each split inside the hour starting at Time counts, and
                        ' overlaps from all staff are added, so two people on for the whole hour
                        ' give 120 minutes.
                        Minutes += modAPISplit.OverlapMinutes(RosterDay.Shifts(X).Splits(S), Time, Time.AddMinutes(60))
                    End If
                End If
                Split = Nothing
            Next
        Next
        ' VB's / divides as floating point, so 100 minutes becomes 1.666… and rounds to 1.67 hours
        ' before conversion to Single.
        Return CSng(Math.Round(Minutes / 60, 2))
    End Function

    ''' <summary>
    ''' Sum hours rostered in a time period for specified department(s)/role(s).
    ''' </summary>
    ''' <param name="Departments">If nothing specified, all shifts will be tallied.</param>
    ''' <param name="Roles">Splits without a role are always tallied.</param>
    ''' <returns>Sum of hours rostered in a time period.</returns>
    Public Function OverlapHoursForDepartments(ByVal RosterDay As SolriNia.Core.RosterDay, ByVal Time As DateTime, ByVal Departments As List(Of String), ByVal Roles As List(Of String)) As Single
        Dim Minutes As Integer = 0
        For X As Integer = 0 To RosterDay.Shifts.Count - 1
            For S As Integer = 0 To RosterDay.Shifts(X).Splits.Count - 1
                Dim Split As SolriNia.Core.Split = RosterDay.Shifts(X).Splits(S)
                Dim Tally As Boolean = False
                If Split.Role = "" OrElse Roles.Contains(Split.Role) Then
                    Tally = True
                End If
                If Tally Then
                    ' Departments is used without the Nothing substitution done in
                    ' TotalMinutesForDepartments, so callers must pass a list; an empty one means
                    ' all departments.
                    If Departments.Count = 0 OrElse Departments.Contains(Split.Department) Then
                        Minutes += modAPISplit.OverlapMinutes(RosterDay.Shifts(X).Splits(S), Time, Time.AddMinutes(60))
                    End If
                End If
                Split = Nothing
            Next
        Next
        Return CSng(Math.Round(Minutes / 60, 2))
    End Function

    ''' <summary>
    ''' Get rostered minutes by specified staff.
    ''' </summary>
    Public Function MinutesRosteredForStaffByDate(ByVal RosterDay As SolriNia.Core.RosterDay, ByVal StaffCode As String, ByVal Department As String, ByVal Roles As List(Of String)) As Long
        Dim Result As Long = 0
        For X As Integer = 0 To RosterDay.Shifts.Count - 1
            ' Every shift with this staff code is added, so a staff member holding two shifts on
            ' the day gets both totals; department and role filtering happens inside
            ' modAPIShift.MinutesRostered.
            If RosterDay.Shifts(X).StaffCode = StaffCode Then
                Result += modAPIShift.MinutesRostered(RosterDay.Shifts(X), Department, Roles)
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Same as MinutesRosteredForStaffByDate, but passes a department list to the list overload of
    ''' modAPIShift.MinutesRostered.
    ''' </summary>
    Public Function MinutesRosteredForStaffByRoles(ByVal RosterDay As SolriNia.Core.RosterDay, ByVal StaffCode As String, ByVal Departments As List(Of String), ByVal Roles As List(Of String)) As Long
        Dim Result As Long = 0
        For X As Integer = 0 To RosterDay.Shifts.Count - 1
            If RosterDay.Shifts(X).StaffCode = StaffCode Then
                Result += modAPIShift.MinutesRostered(RosterDay.Shifts(X), Departments, Roles)
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Covers every shift regardless of staff code, including unnamed ones, filtering only by role
    ''' through modAPIShift.MinutesRostered.
    ''' </summary>
    Public Function TotalMinutesRostered(ByVal RosterDay As SolriNia.Core.RosterDay, ByVal Roles As List(Of String)) As Long
        Dim Minutes As Long = 0
        For X As Integer = 0 To RosterDay.Shifts.Count - 1
            Minutes += modAPIShift.MinutesRostered(RosterDay.Shifts(X), Roles)
        Next
        Return Minutes
    End Function

    ''' <summary>
    ''' Get rostered minutes by specified staff. An empty staff code returns 0.
    ''' </summary>
    Public Function MinutesRosteredForNamedStaff(ByVal RosterDay As SolriNia.Core.RosterDay, ByVal StaffCode As String, ByVal Roles As List(Of String)) As Long
        Dim Result As Long = 0
        ' The guard keeps unnamed shifts, whose StaffCode is empty, from being summed as if they
        ' belonged to a person.
        If StaffCode <> "" Then
            For X As Integer = 0 To RosterDay.Shifts.Count - 1
                If RosterDay.Shifts(X).StaffCode = StaffCode Then
                    Result += modAPIShift.MinutesRostered(RosterDay.Shifts(X), Roles)
                End If
            Next
        End If
        Return Result
    End Function

    Public Sub Clear(ByRef RosterDay As SolriNia.Core.RosterDay, ByVal Department As String)

        Dim Y As Integer
        ' Both loops run backwards so that RemoveAt only shifts the indices of items already
        ' visited; counting up would skip the item after each removal.
        For X As Integer = RosterDay.Shifts.Count - 1 To 0 Step -1
            For Y = RosterDay.Shifts(X).Splits.Count - 1 To 0 Step -1
                ' An empty Department removes every split, emptying the whole day.
                If Department = "" OrElse RosterDay.Shifts(X).Splits(Y).Department = Department Then
                    RosterDay.Shifts(X).Splits.RemoveAt(Y)
                End If
            Next
            ' A shift is dropped once it has no splits, which also removes shifts that had no
            ' splits before this call, even when none of their splits matched.
            If RosterDay.Shifts(X).Splits.Count = 0 Then
                RosterDay.Shifts.RemoveAt(X)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Remove all splits for the specified department(s) and any shift left without splits.
    ''' </summary>
    ''' <param name="Departments">If nothing is specified, then all shifts will be cleared.</param>
    Public Sub Clear(ByRef RosterDay As SolriNia.Core.RosterDay, ByVal Departments As List(Of String))
        For X As Integer = RosterDay.Shifts.Count - 1 To 0 Step -1
            For Y As Integer = RosterDay.Shifts(X).Splits.Count - 1 To 0 Step -1
                ' An empty list removes every split; Departments itself must not be Nothing
                ' because Count is read directly.
                If Departments.Count = 0 OrElse Departments.Contains(RosterDay.Shifts(X).Splits(Y).Department) Then
                    RosterDay.Shifts(X).Splits.RemoveAt(Y)
                End If
            Next
            If RosterDay.Shifts(X).Splits.Count = 0 Then RosterDay.Shifts.RemoveAt(X)
        Next
    End Sub

    ''' <summary>
    ''' Clone the day and move each of its splits into the given date range.
    ''' </summary>
    Public Function CloneAndMoveSplitsToDay(ByVal RosterDay As SolriNia.Core.RosterDay, ByVal RangeStart As DateTime, ByVal RangeEnd As DateTime) As SolriNia.Core.RosterDay
        ' Result is indexed with the source day's shift indices, so this relies on the clone
        ' having the same shifts in the same order as RosterDay.
        Dim Result As SolriNia.Core.RosterDay = WelroDex._comodMain.Clone(Of SolriNia.Core.RosterDay)(RosterDay)
        For X As Integer = 0 To RosterDay.Shifts.Count - 1
            ' The cloned splits are emptied and rebuilt from the source day in their original
            ' order, each passed through modAPISplit.MoveToNewDay with the range, so Result ends
            ' with exactly one moved split for each source split.
            Result.Shifts(X).Splits.Clear()
            For Y As Integer = 0 To RosterDay.Shifts(X).Splits.Count - 1
                Result.Shifts(X).Splits.Add(modAPISplit.MoveToNewDay(RosterDay.Shifts(X).Splits(Y), RangeStart, RangeEnd))
            Next
        Next
        Return Result
    End Function

End Module
End Namespace
