Namespace WelroDex.RosterUtilsv2_0._Shift
Public Module modAPIShift

    ''' <summary>
    ''' Replaces ToShift's splits for ForDepartment with copies of FromShift's splits for that
    ''' department, moved from FromDate to ToDate. ToShift's splits for other departments stay. An
    ''' empty ForDepartment means every department, so ToShift is emptied first.
    ''' </summary>
    Public Sub CopyShift(ForDepartment As String, FromShift As ObsaTo.Core.Roster.Shift, ByRef ToShift As ObsaTo.Core.Roster.Shift, FromDate As Date, ToDate As Date)
        ToShift.StaffCode = FromShift.StaffCode
        If ForDepartment = "" Then
            ToShift.Splits.Clear()
        Else
            ' Walk backwards so that RemoveAt cannot shift an unvisited split into the index just
            ' checked, which a forward loop would skip.
            For I2 As Integer = ToShift.Splits.Count - 1 To 0 Step -1
                If ToShift.Splits(I2).Department = ForDepartment Then
                    ToShift.Splits.RemoveAt(I2)
                End If
            Next
        End If

        For I As Integer = 0 To FromShift.Splits.Count - 1
            If ForDepartment = "" OrElse FromShift.Splits(I).Department = ForDepartment Then
                'Make sure we're only copying the department specific to the current instance (this)
                ToShift.Splits.Add(_Split.modAPISplit.MoveToNewDay(FromShift.Splits(I), FromDate, ToDate))
            End If
        Next
    End Sub

    ''' <summary>
    ''' List form of CopyShift. An empty ForDepartments list means every department. Unlike the
    ''' single-department form, the ToShift splits that are kept go through CombineSplitAPI with the
    ''' source splits before the copies are added.
    ''' </summary>
    Public Sub CopyShift(ForDepartments As List(Of String), FromShift As ObsaTo.Core.Roster.Shift, ByRef ToShift As ObsaTo.Core.Roster.Shift, FromDate As Date, ToDate As Date)
        ToShift.StaffCode = FromShift.StaffCode

        If ForDepartments.Count = 0 Then
            ToShift.Splits.Clear()
        Else
            For I2 As Integer = ToShift.Splits.Count - 1 To 0 Step -1
                If ForDepartments.Contains(ToShift.Splits(I2).Department) Then
                    ToShift.Splits.RemoveAt(I2)
                End If
            Next
        End If

        ' The selected source splits are collected first so the combine step and the copy step
        ' work on the same set.
        Dim FromSplitsForDepts As New ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)
        For I As Integer = 0 To FromShift.Splits.Count - 1
            If ForDepartments.Count = 0 OrElse ForDepartments.Contains(FromShift.Splits(I).Department) Then
                FromSplitsForDepts.Add(FromShift.Splits(I))
            End If
        Next

        ' This runs after the removal and before the copies are added. It therefore sees only the
        ' ToShift splits outside the chosen departments, and none at all when the list is empty.
        For I As Integer = 0 To ToShift.Splits.Count - 1
            CombineSplitAPI(FromSplitsForDepts, ToShift.Splits(I))
        Next

        For I As Integer = 0 To FromSplitsForDepts.Count - 1
            'Make sure we're only copying the department specific to the current instance (this)
            ToShift.Splits.Add(_Split.modAPISplit.MoveToNewDay(FromSplitsForDepts(I), FromDate, ToDate))
        Next
    End Sub

    ''' <summary>Returns the sum of all the splits in the shift in minutes.</summary>
    ''' <param name="Shift">The shift to obtain the total duration of.</param>
    ''' <param name="ForDepartment">If not a zero-length string, only the splits for the given department will be added.</param>
    ''' <param name="RolesToInclude">If this list contains roles, the shift must be of one of those roles to be counted.</param>
    ''' <param name="UseBrk">If true, splits longer than InsertBrkWhenLongerThan will have a break inserted.</param>
    ''' <param name="InsertBrkWhenLongerThan">If a split is longer than this value it will have a break subtracted from it.</param>
    ''' <param name="BrkMins">If a break should be deducted from longer splits, this many minutes will be deducted.</param>
    Public Function MinutesRostered(Shift As ObsaTo.Core.Roster.Shift, ForDepartment As String, RolesToInclude As List(Of String), UseBrk As Boolean, InsertBrkWhenLongerThan As Integer, BrkMins As Integer) As Integer
        Dim rv As Integer = 0
        For I As Integer = 0 To Shift.Splits.Count - 1
            ' A split with no role always counts. A split with a role counts only when
            ' RolesToInclude lists it, and an empty list applies no role filter.
            If Shift.Splits(I).Role = "" OrElse RolesToInclude.Count = 0 OrElse RolesToInclude.Contains(Shift.Splits(I).Role) Then
                If ForDepartment = "" OrElse Shift.Splits(I).Department = ForDepartment Then
                    Dim Mins As Integer = _Split.modAPISplit.Minutes(Shift.Splits(I))
                    ' The break comes off only when a split is strictly longer than the threshold.
                    ' With a threshold of 300 and BrkMins of 30, a 360-minute split adds 330 and a
                    ' 300-minute split adds 300.
                    If UseBrk AndAlso Mins > InsertBrkWhenLongerThan Then
                        rv += (Mins - BrkMins)
                    Else
                        rv += Mins
                    End If
                End If
            End If
        Next
        Return rv
    End Function

    ''' <summary>Returns the sum of all the splits in the shift in minutes.</summary>
    ''' <param name="Shift">The shift to obtain the total duration of.</param>
    ''' <param name="ForDepartments">If a specified department is in this list, the splits will be added to the minutes rostered.</param>
    ''' <param name="RolesToInclude">If this list contains roles, the shift must be of one of those roles to be counted.</param>
    ''' <param name="UseBrk">If true, splits longer than InsertBrkWhenLongerThan will have a break inserted.</param>
    ''' <param name="InsertBrkWhenLongerThan">If a split is longer than this value it will have a break subtracted from it.</param>
    ''' <param name="BrkMins">If a break should be deducted from longer splits, this many minutes will be deducted.</param>
    Public Function MinutesRostered(Shift As ObsaTo.Core.Roster.Shift, ForDepartments As List(Of String), RolesToInclude As List(Of String), UseBrk As Boolean, InsertBrkWhenLongerThan As Integer, BrkMins As Integer) As Integer
        Dim rv As Integer = 0
        For I As Integer = 0 To Shift.Splits.Count - 1
            If Shift.Splits(I).Role = "" OrElse RolesToInclude.Count = 0 OrElse RolesToInclude.Contains(Shift.Splits(I).Role) Then
                ' An empty ForDepartments list counts splits from every department.
                If ForDepartments.Count = 0 OrElse ForDepartments.Contains(Shift.Splits(I).Department) Then
                    Dim Mins As Integer = _Split.modAPISplit.Minutes(Shift.Splits(I))
                    If UseBrk AndAlso Mins > InsertBrkWhenLongerThan Then
                        rv += (Mins - BrkMins)
                    Else
                        rv += Mins
                    End If
                End If
            End If
        Next
        Return rv
    End Function

    ''' <summary>Returns the sum of all the splits in the shift in minutes.</summary>
    ''' <param name="Shift">The shift to obtain the total duration of.</param>
    ''' <param name="RolesToInclude">If this list contains roles, the shift must be of one of those roles to be counted.</param>
    ''' <param name="UseBrk">If true, splits longer than InsertBrkWhenLongerThan will have a break inserted.</param>
    ''' <param name="InsertBrkWhenLongerThan">If a split is longer than this value it will have a break subtracted from it.</param>
    ''' <param name="BrkMins">If a break should be deducted from longer splits, this many minutes will be deducted.</param>
    Public Function MinutesRostered(Shift As ObsaTo.Core.Roster.Shift, RolesToInclude As List(Of String), UseBrk As Boolean, InsertBrkWhenLongerThan As Integer, BrkMins As Integer) As Integer
        ' The empty department string applies no department filter.
        Return MinutesRostered(Shift, "", RolesToInclude, UseBrk, InsertBrkWhenLongerThan, BrkMins)
    End Function

    ''' <summary>Returns the sum of all the splits in the shift in minutes.</summary>
    ''' <param name="Shift">The shift to obtain the total duration of.</param>
    ''' <param name="UseBrk">If true, splits longer than InsertBrkWhenLongerThan will have a break inserted.</param>
    ''' <param name="InsertBrkWhenLongerThan">If a split is longer than this value it will have a break subtracted from it.</param>
    ''' <param name="BrkMins">If a break should be deducted from longer splits, this many minutes will be deducted.</param>
    Public Function MinutesRostered(Shift As ObsaTo.Core.Roster.Shift, UseBrk As Boolean, InsertBrkWhenLongerThan As Integer, BrkMins As Integer) As Integer
        ' No role or department filter applies here, so every split counts under the same break
        ' rule.
        Dim rv As Integer = 0
        For I As Integer = 0 To Shift.Splits.Count - 1
            Dim Mins As Integer = _Split.modAPISplit.Minutes(Shift.Splits(I))
            If UseBrk AndAlso Mins > InsertBrkWhenLongerThan Then
                rv += (Mins - BrkMins)
            Else
                rv += Mins
            End If
        Next
        Return rv
    End Function

    Public Function ShiftIsInDepartment(Shift As ObsaTo.Core.Roster.Shift, Department As String) As Boolean
        ' An empty department matches any shift, even one with no splits.
        If Department = "" Then Return True
        'go through shift and if one of the splits is in the department, return true
        For I As Integer = 0 To Shift.Splits.Count - 1
            If Shift.Splits(I).Department = Department Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function ShiftIsInDepartment(Shift As ObsaTo.Core.Roster.Shift, Departments As List(Of String), JustSelectedStaffCodes As List(Of String)) As Boolean
        ' An empty Departments list matches any shift, whatever its staff code.
        If Departments.Count = 0 Then Return True
        'go through shift and if one of the splits is in the department, return true
        For I As Integer = 0 To Shift.Splits.Count - 1
            ' The staff-code test sits inside the loop, so a shift with no splits returns False
            ' even when its staff code is in JustSelectedStaffCodes.
            If Departments.Contains(Shift.Splits(I).Department) OrElse JustSelectedStaffCodes.Contains(Shift.StaffCode) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function SplitsForDepartment(Shift As ObsaTo.Core.Roster.Shift, Department As String) As Integer
        Dim rv As Integer = 0
        For I As Integer = 0 To Shift.Splits.Count - 1
            ' An empty department counts every split.
            If Department = "" Then
                rv += 1
            ElseIf Shift.Splits(I).Department = Department Then
                rv += 1
            End If
        Next
        Return rv
    End Function

    Public Function SplitsForDepartments(Shift As ObsaTo.Core.Roster.Shift, Departments As List(Of String)) As Integer
        Dim rv As Integer = 0
        For I As Integer = 0 To Shift.Splits.Count - 1
            If Departments.Count = 0 OrElse Departments.Contains(Shift.Splits(I).Department) Then
                rv += 1
            End If
        Next
        Return rv
    End Function

End Module
End Namespace
