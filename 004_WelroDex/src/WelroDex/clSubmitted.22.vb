Namespace WelroDex
Partial Public Class clSubmitted

  Partial Public Class clDay

#Region " Split shifts for display "
    ''' <summary>
    ''' Pieces always go in directly after the split being divided, so the split stays at SplitIndex
    ''' as the earliest piece. Any later split moves down by one place, or by two in the middle
    ''' case, and a caller walking the list by index must skip past them. The request must lie
    ''' inside the split, because no bounds are checked.
    ''' </summary>
    Private Sub SplitShiftIntoOvertime(ByVal SplitIndex As Integer, ByVal StartTime As clTime, ByVal Minutes As Integer)
      'Insert in the daily shifts a split at the time and for the duration, specified as overtime
      'This should be done truly simultaneously, by only inserting the overtime piece in the non-overtime shift and the normal piece in a new shift inserted after this one

      Dim UnchangedSplit, NewSplitNormal, NewSplitOT As clPaidSplit
      Dim OTEndOnly As clPaidSplit = Nothing
      Dim SplitToDivide As clPaidSplit = Nothing
      Dim NewSplit As clPaidSplit = Nothing
      Dim NewSplitRest As clPaidSplit = Nothing

      If Me.PaidSplits(SplitIndex).IsOT Then Exit Sub 'we are already OT we are being asked to do nothing
      If Minutes = 0 Then 'case 1 - 0 duration split, shouldn't really occur, but some ancient data may have 0 duration splits
        'do nothing
        Exit Sub
      End If

      ' This test comes before the start and end tests, so a request as long as the split marks
      ' the whole split whatever StartTime is.
      If Minutes = Me.PaidSplits(SplitIndex).Span.Minutes Then
        'the whole shift is overtime
        Me.PaidSplits(SplitIndex).IsOT = True
        Exit Sub
      ElseIf StartTime = Me.PaidSplits(SplitIndex).Span.StartTime Then 'This is the start of an existing shift within a day
        'case 2 - if the split is at the start of a base shift add an OT split at start of the base shift
        UnchangedSplit = PaidSplits(SplitIndex)
        ' Each new piece is built with the original's IsPH, role, department, allowance and
        ' ReallocatedFrom, so the pieces differ only in times and the OT flag.
        NewSplitNormal = New clPaidSplit(UnchangedSplit.Span, UnchangedSplit.RoleType, UnchangedSplit.Department, UnchangedSplit.AllowanceName, False, UnchangedSplit.IsPH, UnchangedSplit.optAllow)
        NewSplitNormal.ReallocatedFrom = UnchangedSplit.ReallocatedFrom
        NewSplitNormal.Span.StartTime = StartTime + Minutes
        NewSplitNormal.Span.EndTime = New clTime(UnchangedSplit.Span.EndTime)
        UnchangedSplit.Span.EndTime = New clTime(StartTime + Minutes)
        UnchangedSplit.IsOT = True
        PaidSplits.Insert(SplitIndex + 1, NewSplitNormal)
        UnchangedSplit = Nothing
        Exit Sub
      ElseIf (StartTime + Minutes) = PaidSplits(SplitIndex).Span.EndTime Then
        'case 3 - split into end of base shift, need to split shift to add OT at end of day
        OTEndOnly = PaidSplits(SplitIndex)
        NewSplitOT = New clPaidSplit(OTEndOnly.Span, OTEndOnly.RoleType, OTEndOnly.Department, OTEndOnly.AllowanceName, True, OTEndOnly.IsPH, OTEndOnly.optAllow)
        NewSplitOT.ReallocatedFrom = OTEndOnly.ReallocatedFrom
        NewSplitOT.Span.StartTime = StartTime
        NewSplitOT.Span.EndTime = New clTime(OTEndOnly.Span.EndTime)
        OTEndOnly.Span.EndTime = New clTime(StartTime)
        PaidSplits.Insert(SplitIndex + 1, NewSplitOT)
        OTEndOnly = Nothing
        Exit Sub
      Else
        'case 4 - split somewhere in middle of base shift - add OT split in the middle and normal shift at end, inserting in this day's base shifts
        SplitToDivide = PaidSplits(SplitIndex)
        ' Middle case, with Minutes counted as in Span.Minutes. For 08:00-12:00 with OT from 10:00
        ' for 60 minutes, this split keeps 08:00-10:00, then 10:00-11:00 OT and 11:00-12:00 normal
        ' follow.
        NewSplit = New clPaidSplit(SplitToDivide.Span, SplitToDivide.RoleType, SplitToDivide.Department, SplitToDivide.AllowanceName, True, SplitToDivide.IsPH, SplitToDivide.optAllow)
        NewSplit.ReallocatedFrom = SplitToDivide.ReallocatedFrom
        NewSplitRest = New clPaidSplit(SplitToDivide.Span, SplitToDivide.RoleType, SplitToDivide.Department, SplitToDivide.AllowanceName, False, SplitToDivide.IsPH, SplitToDivide.optAllow)
        NewSplitRest.ReallocatedFrom = SplitToDivide.ReallocatedFrom
        NewSplit.Span.StartTime = New clTime(StartTime)
        NewSplit.Span.EndTime = StartTime + Minutes
        NewSplitRest.Span.StartTime = StartTime + Minutes
        SplitToDivide.Span.EndTime = New clTime(StartTime)
        ' The OT piece goes in at +1 before the rest at +2, which keeps the three pieces in time
        ' order.
        PaidSplits.Insert(SplitIndex + 1, NewSplit)
        PaidSplits.Insert(SplitIndex + 2, NewSplitRest)
        SplitToDivide = Nothing

      End If

    End Sub

    ''' <summary>
    ''' This works like SplitShiftIntoOvertime, but it sets IsPH and passes IsOT through to every
    ''' piece, so a piece can be both OT and PH. Indices after SplitIndex move in the same way.
    ''' </summary>
    Public Sub SplitShiftIntoPH(ByVal SplitIndex As Integer, ByVal StartTime As clTime, ByVal Minutes As Integer)
      'Insert in the daily shifts a split at the time and for the duration, specified as public holiday
      'This should be done truly simultaneously, by only inserting the public holiday piece in the non-public holiday shift and the normal piece in a new shift inserted after this one

      Dim UnchangedSplit, NewSplitNormal, NewSplitPH As clPaidSplit
      Dim PHEndOnly As clPaidSplit = Nothing
      Dim SplitToDivide As clPaidSplit = Nothing
      Dim NewSplit As clPaidSplit = Nothing
      Dim NewSplitRest As clPaidSplit = Nothing

      If Me.PaidSplits(SplitIndex).IsPH Then Exit Sub 'we are already PH - we are being asked to do nothing
      If Minutes = 0 Then 'case 1 - 0 duration split, shouldn't really occur, but some ancient data may have 0 duration splits
        'do nothing
        Exit Sub
      End If

      If Minutes = Me.PaidSplits(SplitIndex).Span.Minutes Then
        'the whole shift is public holiday
        Me.PaidSplits(SplitIndex).IsPH = True
        Exit Sub
      ElseIf StartTime = Me.PaidSplits(SplitIndex).Span.StartTime Then 'This is the start of an existing shift within a day
        'case 2 - if the split is at the start of a base shift add an PH split at start of the base shift
        UnchangedSplit = PaidSplits(SplitIndex)
        NewSplitNormal = New clPaidSplit(UnchangedSplit.Span, UnchangedSplit.RoleType, UnchangedSplit.Department, UnchangedSplit.AllowanceName, UnchangedSplit.IsOT, False, UnchangedSplit.optAllow)
        NewSplitNormal.ReallocatedFrom = UnchangedSplit.ReallocatedFrom
        NewSplitNormal.Span.StartTime = StartTime + Minutes
        NewSplitNormal.Span.EndTime = New clTime(UnchangedSplit.Span.EndTime)
        UnchangedSplit.Span.EndTime = New clTime(StartTime + Minutes)
        UnchangedSplit.IsPH = True
        PaidSplits.Insert(SplitIndex + 1, NewSplitNormal)
        UnchangedSplit = Nothing
        Exit Sub
      ElseIf (StartTime + Minutes) = PaidSplits(SplitIndex).Span.EndTime Then
        'case 3 - split into end of base shift, need to split shift to add PH at end of day
        PHEndOnly = PaidSplits(SplitIndex)
        NewSplitPH = New clPaidSplit(PHEndOnly.Span, PHEndOnly.RoleType, PHEndOnly.Department, PHEndOnly.AllowanceName, PHEndOnly.IsOT, True, PHEndOnly.optAllow)
        NewSplitPH.ReallocatedFrom = PHEndOnly.ReallocatedFrom
        NewSplitPH.Span.StartTime = StartTime
        NewSplitPH.Span.EndTime = New clTime(PHEndOnly.Span.EndTime)
        PHEndOnly.Span.EndTime = New clTime(StartTime)
        PaidSplits.Insert(SplitIndex + 1, NewSplitPH)
        PHEndOnly = Nothing
        Exit Sub
      Else
        'case 4 - split somewhere in middle of base shift - add PH split in the middle and normal shift at end, inserting in this day's base shifts
        SplitToDivide = PaidSplits(SplitIndex)
        NewSplit = New clPaidSplit(SplitToDivide.Span, SplitToDivide.RoleType, SplitToDivide.Department, SplitToDivide.AllowanceName, SplitToDivide.IsOT, True, SplitToDivide.optAllow)
        NewSplit.ReallocatedFrom = SplitToDivide.ReallocatedFrom
        NewSplitRest = New clPaidSplit(SplitToDivide.Span, SplitToDivide.RoleType, SplitToDivide.Department, SplitToDivide.AllowanceName, SplitToDivide.IsOT, False, SplitToDivide.optAllow)
        NewSplitRest.ReallocatedFrom = SplitToDivide.ReallocatedFrom
        NewSplit.Span.StartTime = New clTime(StartTime)
        NewSplit.Span.EndTime = StartTime + Minutes
        NewSplitRest.Span.StartTime = StartTime + Minutes
        SplitToDivide.Span.EndTime = New clTime(StartTime)
        PaidSplits.Insert(SplitIndex + 1, NewSplit)
        PaidSplits.Insert(SplitIndex + 2, NewSplitRest)
        SplitToDivide = Nothing

      End If

    End Sub

#End Region 'Split shifts for display

#Region " info for display "

#Region " Clear / Count "
    Public Sub ClearPaidSplits(ByVal ForDepartment As String)
      ' An empty department clears every split.
      If ForDepartment = "" Then
        Me.PaidSplits.Clear()
      Else
        ' The loop runs backwards so that RemoveAt does not shift splits that are still to be
        ' checked.
        For n As Integer = Me.PaidSplits.Count - 1 To 0 Step -1
          If Me.PaidSplits(n).Department = ForDepartment Then
            Me.PaidSplits.RemoveAt(n)
          End If

        Next n
      End If
    End Sub
    Public Sub ClearPaidSplits(ByVal ForDepartments As List(Of String))

      ' An empty list clears every split, not none.
      If ForDepartments.Count = 0 Then
        Me.PaidSplits.Clear()
      Else
        For n As Integer = Me.PaidSplits.Count - 1 To 0 Step -1
          If ForDepartments.Contains(Me.PaidSplits(n).Department) Then
            Me.PaidSplits.RemoveAt(n)
          End If

        Next n
      End If
    End Sub

    Public Function PaidSplitsForDepartment(ByVal Department As String) As Integer

      ' Returns 0 when there is no list. An empty Department counts every split.
      If Me.PaidSplits Is Nothing Then Return 0
      PaidSplitsForDepartment = 0
      Dim LastIndex As Integer
      LastIndex = Me.PaidSplits.Count - 1
      Dim Index As Integer = 0


      While Index <= LastIndex
        If Department = "" OrElse Me.PaidSplits(Index).Department = Department Then PaidSplitsForDepartment += 1

        Index += 1
      End While
    End Function
    Public Function PaidSplitsForDepartments(ByVal Departments As List(Of String)) As Integer

      If Me.PaidSplits Is Nothing Then
        PaidSplitsForDepartments = 0
      Else
        PaidSplitsForDepartments = 0
        Dim LastIndex As Integer
        LastIndex = Me.PaidSplits.Count - 1

        For Index = 0 To LastIndex
          ' An empty list counts every split.
          If Departments.Count = 0 OrElse Departments.Contains(Me.PaidSplits(Index).Department) Then PaidSplitsForDepartments += 1
        Next Index

      End If
    End Function

#End Region 'Clear / Count

#Region " Minutes "
    Public ReadOnly Property TotalMinutes(ByVal RolesToInclude As List(Of String), ByVal IncludeOverTime As Boolean) As Integer
      Get

        TotalMinutes = 0
        For Index As Integer = 0 To Me.PaidSplits.Count - 1
          With Me.PaidSplits(Index)
            ' A split with an empty RoleType is always counted. RolesToInclude is read only for
            ' splits that have a role, so it must not be Nothing when any split has one.
            If (.RoleType = "" OrElse RolesToInclude.Contains(.RoleType)) AndAlso (IncludeOverTime OrElse Not .IsOT) Then TotalMinutes += .Span.Minutes
          End With 'Me.PaidSplits(Index)
        Next Index
      End Get
    End Property

    ''' <summary>
    ''' Counts OT minutes of every role, department and site, with no filter.
    ''' </summary>
    Public ReadOnly Property TotalOTMinutes() As Integer
      Get
        Dim Index, LastIndex As Integer


        TotalOTMinutes = 0
        LastIndex = Me.PaidSplits.Count - 1
        Index = 0
        While Index <= LastIndex
          With Me.PaidSplits(Index)
            If .IsOT Then TotalOTMinutes += .Span.Minutes
          End With 'Me.PaidSplits(Index)
          Index += 1
        End While
      End Get
    End Property

    ''' <summary>
    ''' Only PH splits count. When IncludeOverTime is False, PH minutes that are also OT are left
    ''' out.
    ''' </summary>
    Public ReadOnly Property TotalPHMinutes(ByVal RolesToInclude As List(Of String), ByVal IncludeOverTime As Boolean) As Integer
      Get

        TotalPHMinutes = 0
        For Index As Integer = 0 To Me.PaidSplits.Count - 1
          With Me.PaidSplits(Index)
            If .IsPH Then
              If (.RoleType = "" OrElse RolesToInclude.Contains(.RoleType)) AndAlso (IncludeOverTime OrElse Not .IsOT) Then TotalPHMinutes += .Span.Minutes
            End If

          End With 'Me.PaidSplits(Index)
        Next Index
      End Get
    End Property

    ''' <summary>
    ''' An empty Department takes every department. The role and OT rules are the same as in the
    ''' overload above.
    ''' </summary>
    Public ReadOnly Property TotalMinutes(ByVal RolesToInclude As List(Of String), ByVal Department As String, ByVal IncludeOverTime As Boolean) As Integer
      Get

        TotalMinutes = 0
        For Index As Integer = 0 To Me.PaidSplits.Count - 1
          With Me.PaidSplits(Index)
            If (Department = "" OrElse .Department = Department) AndAlso (.RoleType = "" OrElse RolesToInclude.Contains(.RoleType)) AndAlso (IncludeOverTime OrElse Not .IsOT) Then TotalMinutes += .Span.Minutes

          End With 'Me.PaidSplits(Index)
        Next Index
      End Get
    End Property
    ''' <summary>
    ''' An empty Departments list takes every department.
    ''' </summary>
    Public ReadOnly Property TotalMinutes(ByVal RolesToInclude As List(Of String), ByVal Departments As List(Of String), ByVal IncludeOverTime As Boolean) As Integer
      Get

        TotalMinutes = 0
        For Index As Integer = 0 To Me.PaidSplits.Count - 1
          With Me.PaidSplits(Index)
            If (Departments.Count = 0 OrElse Departments.Contains(.Department)) AndAlso (.RoleType = "" OrElse RolesToInclude.Contains(.RoleType)) AndAlso (IncludeOverTime OrElse Not .IsOT) Then TotalMinutes += .Span.Minutes

          End With 'Me.PaidSplits(Index)
        Next Index
      End Get
    End Property
    ''' <summary>
    ''' Matches Site against ReallocatedFrom only, by exact string. The department does not filter
    ''' here.
    ''' </summary>
    Public ReadOnly Property TotalMinutesAtSite(ByVal RolesToInclude As List(Of String), ByVal Site As String, ByVal IncludeOverTime As Boolean) As Integer
      Get

        TotalMinutesAtSite = 0
        For Index As Integer = 0 To Me.PaidSplits.Count - 1
          With Me.PaidSplits(Index)
            If .ReallocatedFrom = Site AndAlso (.RoleType = "" OrElse RolesToInclude.Contains(.RoleType)) AndAlso (IncludeOverTime OrElse Not .IsOT) Then TotalMinutesAtSite += .Span.Minutes

          End With 'Me.PaidSplits(Index)
        Next Index
      End Get
    End Property

    Public ReadOnly Property TotalMinutes() As Integer
      Get
        Dim Index, LastIndex As Integer


        TotalMinutes = 0
        LastIndex = Me.PaidSplits.Count - 1
        Index = 0
        While Index <= LastIndex
          TotalMinutes += Me.PaidSplits(Index).Span.Minutes
          Index += 1

        End While
      End Get
    End Property
    ''' <summary>
    ''' There is no OT filter in this overload, so OT minutes are always included.
    ''' </summary>
    Public ReadOnly Property TotalMinutes(ByVal RolesToInclude As List(Of String), ByVal Department As String) As Integer
      Get

        TotalMinutes = 0
        For Index As Integer = 0 To Me.PaidSplits.Count - 1
          With Me.PaidSplits(Index)
            If (.RoleType = "" OrElse RolesToInclude.Contains(.RoleType)) AndAlso (Department = "" OrElse .Department = Department) Then TotalMinutes += .Span.Minutes

          End With 'Me.PaidSplits(Index)
        Next Index
      End Get
    End Property
    Public ReadOnly Property TotalMinutes(ByVal RolesToInclude As List(Of String), ByVal Departments As List(Of String)) As Integer
      Get

        TotalMinutes = 0
        For Index As Integer = 0 To Me.PaidSplits.Count - 1
          With Me.PaidSplits(Index)
            If (.RoleType = "" OrElse RolesToInclude.Contains(.RoleType)) AndAlso (Departments.Count = 0 OrElse Departments.Contains(.Department)) Then TotalMinutes += .Span.Minutes

          End With 'Me.PaidSplits(Index)
        Next Index
      End Get
    End Property

    ''' <summary>
    ''' Leaves out only OT splits. It counts every role and department.
    ''' </summary>
    Public ReadOnly Property TotalNonOTMinutesInclRoles() As Integer
      Get
        Dim Index, LastIndex As Integer


        TotalNonOTMinutesInclRoles = 0

        LastIndex = Me.PaidSplits.Count - 1

        For Index = 0 To LastIndex

          If Me.PaidSplits(Index).IsOT Then Continue For
          TotalNonOTMinutesInclRoles += Me.PaidSplits(Index).Span.Minutes
        Next Index
      End Get
    End Property


    ''' <summary>
    ''' This adds up MinutesInclRoles rather than Span.Minutes, so it can differ from
    ''' TotalMinutes().
    ''' </summary>
    Public ReadOnly Property TotalMinutesInclRoles() As Integer
      Get
        Dim Index, LastIndex As Integer


        TotalMinutesInclRoles = 0
        LastIndex = Me.PaidSplits.Count - 1
        Index = 0
        While Index <= LastIndex
          TotalMinutesInclRoles += Me.PaidSplits(Index).TotalMinutesInclRoles
          Index += 1
        End While
      End Get
    End Property

#End Region 'Minutes

#End Region 'info for display

  End Class 'Day
End Class 'clSubmitted
End Namespace
