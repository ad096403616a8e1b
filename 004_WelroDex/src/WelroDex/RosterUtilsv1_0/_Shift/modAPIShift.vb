Option Strict On
Option Explicit On

Imports SolriNia.Core
Imports WelroDex.RosterUtilsv1_0._Split

Namespace WelroDex.RosterUtilsv1_0._Shift
''' <summary>
''' Shift-level helpers. Each copy or total works split by split, so a shift may span several
''' departments and roles.
''' </summary>
Public Module modAPIShift
    ''' <summary>
    ''' Copies a shift within a given period
    ''' </summary>
    ''' <param name="ForDepartment">If <see cref="String.Empty">""</see> copies all departments.</param>
    Public Sub CopyShift(ForDepartment As String, FromShift As Shift, ByRef ToShift As Shift, FromDate As Date, ToDate As Date)
        ' The staff code and end-of-shift type are always taken from the source shift, even when
        ' only one department is copied.
        ToShift.EndOfShiftType = FromShift.EndOfShiftType
        ToShift.StaffCode = FromShift.StaffCode
        ' With "" every existing split on the target is replaced. Otherwise only that department's
        ' splits are replaced, and other departments stay on the target shift.
        If ForDepartment = "" Then
            ToShift.Splits.Clear()
        Else
            ' This loop runs backwards so that RemoveAt does not shift the indexes still to be
            ' visited.
            For SplitNum = ToShift.Splits.Count - 1 To 0 Step -1
                If ToShift.Splits(SplitNum).Department = ForDepartment Then ToShift.Splits.RemoveAt(SplitNum)
            Next
        End If
        For SplitNum = 0 To FromShift.Splits.Count - 1
            ' Each copied split keeps its day offset from FromDate, measured against ToDate.
            If ForDepartment = "" OrElse FromShift.Splits(SplitNum).Department = ForDepartment Then ToShift.Splits.Add(modAPISplit.MoveToNewDay(FromShift.Splits(SplitNum), FromDate, ToDate))
        Next
    End Sub
    ''' <summary>
    ''' Copies a shift within a given period
    ''' </summary>
    ''' <param name="ForDepartments">If empty, copies shift for all Departments.</param>
    Public Sub CopyShift(ForDepartments As List(Of String), FromShift As Shift, ByRef ToShift As Shift, FromDate As Date, ToDate As Date)
        ToShift.EndOfShiftType = FromShift.EndOfShiftType
        ToShift.StaffCode = FromShift.StaffCode
        ' ForDepartments must not be Nothing. Unlike ShiftIsInDepartment, Nothing is not treated
        ' as an empty list here.
        If ForDepartments.Count = 0 Then
            ToShift.Splits.Clear()
        Else
            For SplitNum = ToShift.Splits.Count - 1 To 0 Step -1
                If ForDepartments.Contains(ToShift.Splits(SplitNum).Department) Then ToShift.Splits.RemoveAt(SplitNum)
            Next
        End If
        For SplitNum = 0 To FromShift.Splits.Count - 1
            If ForDepartments.Count = 0 OrElse ForDepartments.Contains(FromShift.Splits(SplitNum).Department) Then ToShift.Splits.Add(modAPISplit.MoveToNewDay(FromShift.Splits(SplitNum), FromDate, ToDate))
        Next
    End Sub
    ''' <summary>
    ''' Returns the total minutes in this shift for a given department.
    ''' </summary>
    ''' <param name="ForDepartment">If <see cref="String.Empty">""</see>, return the total minutes for all departments</param>
    ''' <remarks>Empty roles are considered working roles.</remarks>
    Public Function MinutesRostered(Shift As Shift, ForDepartment As String, RolesToInclude As List(Of String)) As Integer
        Dim Minutes As Integer = 0
        For SplitNum = 0 To Shift.Splits.Count - 1
            ' OrElse skips Contains when the role is empty, so an empty role counts whatever
            ' RolesToInclude holds.
            If Shift.Splits(SplitNum).Role = "" OrElse RolesToInclude.Contains(Shift.Splits(SplitNum).Role) Then
                If ForDepartment = "" OrElse Shift.Splits(SplitNum).Department = ForDepartment Then
                    Dim SplitMinutes As Integer = modAPISplit.Minutes(Shift.Splits(SplitNum))
                    ' The break is deducted once per split, and only when the split is strictly
                    ' longer than the threshold. For example, with a 300 threshold and 30 break
                    ' minutes, a 360-minute split counts 330 and a 300-minute split counts 300.
                    If SiteSettings.Breaks.Use AndAlso SplitMinutes > SiteSettings.Breaks.InsertWhenLongerThan Then
                        Minutes += SplitMinutes - SiteSettings.Breaks.InsertMinutes
                    Else : Minutes += SplitMinutes
                    End If
                End If
            End If
        Next
        Return Minutes
    End Function
    ''' <summary>
    ''' Returns the total minutes in this shift for a given department.
    ''' </summary>
    ''' <param name="ForDepartments">If empty, include shift for all Departments.</param>
    ''' <remarks>Empty roles are considered working roles.</remarks>
    Public Function MinutesRostered(Shift As Shift, ForDepartments As List(Of String), RolesToInclude As List(Of String)) As Integer
        Dim Minutes As Integer = 0
        For SplitNum = 0 To Shift.Splits.Count - 1
            If Shift.Splits(SplitNum).Role = "" OrElse RolesToInclude.Contains(Shift.Splits(SplitNum).Role) Then
                If ForDepartments.Count = 0 OrElse ForDepartments.Contains(Shift.Splits(SplitNum).Department) Then
                    Dim SplitMinutes As Integer = modAPISplit.Minutes(Shift.Splits(SplitNum))
                    If SiteSettings.Breaks.Use AndAlso SplitMinutes > SiteSettings.Breaks.InsertWhenLongerThan Then
                        Minutes += SplitMinutes - SiteSettings.Breaks.InsertMinutes
                    Else : Minutes += SplitMinutes
                    End If
                End If
            End If
        Next
        Return Minutes
    End Function
    ''' <summary>
    ''' Returns the total minutes in this shift for all departments.
    ''' </summary>
    ''' <remarks>Empty roles are considered working roles.</remarks>
    Public Function MinutesRostered(Shift As Shift, RolesToInclude As List(Of String)) As Integer
        ' Passing "" selects every department.
        Return MinutesRostered(Shift, "", RolesToInclude)
    End Function
    ''' <summary>
    ''' Returns the total minutes in this shift
    ''' </summary>
    Public Function MinutesRostered(Shift As Shift) As Integer
        Dim Minutes As Integer = 0
        ' Every split is counted here, with no role or department filter, but the same per-split
        ' break rule applies.
        For SplitNum = 0 To Shift.Splits.Count - 1
            Dim SplitMinutes As Integer = modAPISplit.Minutes(Shift.Splits(SplitNum))
            If SiteSettings.Breaks.Use AndAlso SplitMinutes > SiteSettings.Breaks.InsertWhenLongerThan Then
                Minutes += SplitMinutes - SiteSettings.Breaks.InsertMinutes
            Else : Minutes += SplitMinutes
            End If
        Next
        Return Minutes
    End Function
    ''' <summary>
    ''' Checks if this shift is rostered in the given department.
    ''' </summary>
    ''' <param name="Department">If <see cref="String.Empty">""</see>, check all departments</param>
    Public Function ShiftIsInDepartment(Shift As Shift, Department As String) As Boolean
        ' An empty department matches even a shift with no splits.
        If Department = "" Then Return True
        For SplitNum = 0 To Shift.Splits.Count - 1
            If Shift.Splits(SplitNum).Department = Department Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Checks to see if any split in this shift is rostered to any department in the given list.
    ''' </summary>
    ''' <param name="Departments">List of departments to check.</param>
    ''' <remarks>If no departments are passed, method returns <c>True</c>.</remarks>
    Public Function ShiftIsInDepartment(Shift As Shift, Departments As List(Of String)) As Boolean
        ' A Nothing or empty list matches any shift, including one with no splits.
        If Not (Departments Is Nothing) AndAlso Departments.Count > 0 Then
            For SplitNum = 0 To Shift.Splits.Count - 1
                If Departments.Contains(Shift.Splits(SplitNum).Department) Then Return True
            Next
            Return False
        Else : Return True
        End If
    End Function
End Module
End Namespace
