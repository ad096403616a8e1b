' Builds fourteen daily shift lists for one row of a submitted timesheet from the row's paid
' splits, and measures the breaks inside and between those shifts. DailyShiftList.ProcessDays
' picks one of three shift-building methods for each day. It then sorts and joins each shift's
' splits, and removes split pieces in a day's last shift that the next day's first shift has
' already pulled across midnight. ShiftList holds one day's shifts, totals their minutes and finds
' the longest break. clShiftStruct keeps a shift's splits together with a per-role minute tally in
' LabelCount entries, which AddMinutes updates in step with the split list.
Option Explicit On
Option Strict On

Imports ObsaTo.Core
Imports WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0
Imports WelroDex.LochAPI.modAPIv4_0_ResponseHandling
Imports WelroDex.LochAPI.modAPIv4_0_Utilities
Imports System.Math

Namespace WelroDex
Partial Public Module modSubmitted

    Partial Public Class DailyShiftList
        Public Days() As ShiftList

        ''' <summary>
        ''' Fills ShiftListToUse(0..13) from useSubmit.Rows(RowIndex).Days(0..13), so both need at
        ''' least fourteen entries, and earlier contents of ShiftListToUse are replaced. Each
        ''' submitted day is also sorted in place with SortPaidSplits. Every day's splits, and its
        ''' neighbours' splits, go through FilterCountableSplits with RolesToExcludeFromExceptions
        ''' before shifts are built.
        ''' </summary>
        Private Sub ProcessDays(ByRef ShiftListToUse() As ShiftList, ByRef useSubmit As clSubmitted, RowIndex As Integer, grpUse As clGroups.clPayGroup, LastDayOfPreviousTimesheet As clSubmitted.clDay, JoinDifferentDepartments As Boolean, isWeekly As Boolean, RolesToExcludeFromExceptions As List(Of String))
            For d As Integer = 0 To 13
                ShiftListToUse(d) = New ShiftList
            Next
            For d As Integer = 0 To 13
                useSubmit.Rows(RowIndex).Days(d).SortPaidSplits()

                ' Next-day splits are supplied only up to day 5 for a weekly sheet or day 12
                ' otherwise. For example, with isWeekly and d = 6, NextDay is Nothing.
                Dim NextDay As List(Of clSubmitted.clPaidSplit) = If(d < If(isWeekly, 6, 13), FilterCountableSplits(useSubmit.Rows(RowIndex).Days(d + 1).PaidSplits, RolesToExcludeFromExceptions), Nothing)
                ' Business hours are turned into Time values only for the 24-hour span check
                ' below.
                Dim BusinessHoursStart As New ObsaTo.Core.Time(GarviDex.BusinessHours.Span.StartTime.Hour, GarviDex.BusinessHours.Span.StartTime.Minute)
                Dim BusinessHoursEnd As New ObsaTo.Core.Time(GarviDex.BusinessHours.Span.EndTime.Hour, GarviDex.BusinessHours.Span.EndTime.Minute)
                'Call the correct method for creating shifts from split details
                If GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.BusinessHoursSpanAtLeast24Hours(BusinessHoursStart, BusinessHoursEnd) AndAlso grpUse.Shifts24Hr Then
                    'Is this the first day in the timesheet
                    If d = 0 Then
                        ' Day 0 has no earlier day in this sheet, so it looks back to the last day
                        ' of the previous timesheet, or passes Nothing when none was given.
                        Dim PreviousDaySplits As List(Of clSubmitted.clPaidSplit) = If(LastDayOfPreviousTimesheet Is Nothing, Nothing, FilterCountableSplits(LastDayOfPreviousTimesheet.PaidSplits, RolesToExcludeFromExceptions))
                        ShiftListToUse(d) = GetShiftDetailsFromSplitDetails(FilterCountableSplits(useSubmit.Rows(RowIndex).Days(d).PaidSplits, RolesToExcludeFromExceptions), PreviousDaySplits, NextDay)
                    Else
                        ShiftListToUse(d) = GetShiftDetailsFromSplitDetails(FilterCountableSplits(useSubmit.Rows(RowIndex).Days(d).PaidSplits, RolesToExcludeFromExceptions), FilterCountableSplits(useSubmit.Rows(RowIndex).Days(d - 1).PaidSplits, RolesToExcludeFromExceptions), NextDay)
                    End If
                ElseIf grpUse.Shifts24Hr Then
                    ' Shifts24Hr with business hours under 24 hours still uses the split-detail
                    ' method, but no previous-day splits are supplied.
                    ShiftListToUse(d) = GetShiftDetailsFromSplitDetails(FilterCountableSplits(useSubmit.Rows(RowIndex).Days(d).PaidSplits, RolesToExcludeFromExceptions), Nothing, NextDay)
                Else
                    ' Groups without Shifts24Hr build shifts from the day's splits alone.
                    ShiftListToUse(d) = GetShiftDetailsFromEntireDay(FilterCountableSplits(useSubmit.Rows(RowIndex).Days(d).PaidSplits, RolesToExcludeFromExceptions))
                End If
                ' Sorting must come first because JoinContainedSplits only merges neighbours in
                ' list order.
                ShiftListToUse(d).SortContainedSplits()
                ShiftListToUse(d).JoinContainedSplits(JoinDifferentDepartments)
            Next
            ' This pass runs only after all fourteen days exist, because clearing a piece from day
            ' d-1 needs day d's finished first shift.
            For d As Integer = 0 To 13
                ShiftListToUse(d).JoinContainedSplits(JoinDifferentDepartments)
                'Join first split and remove midnight split
                If d > 0 AndAlso ShiftListToUse(d).Count > 0 AndAlso ShiftListToUse(d - 1).Count > 0 Then
                    'find a contained start at midnight
                    For i As Integer = 0 To ShiftListToUse(d)(0).ContainedSplits.Count - 1
                        With ShiftListToUse(d)(0).ContainedSplits(i)
                            ' A start below zero minutes since midnight marks a split that began
                            ' on the previous evening and sits in this day's first shift.
                            If .Span.StartTime.MinutesSinceMidnight < 0 Then
                                For u As Integer = ShiftListToUse(d - 1)(ShiftListToUse(d - 1).Count - 1).ContainedSplits.Count - 1 To 0 Step -1
                                    ' Example: a span of -120 to 360 plus 1440 is 1320 to 1800; if
                                    ' its capped copy equals a split in the previous day's last
                                    ' shift, that piece is removed there. The walk runs backwards
                                    ' so RemoveAt doesn't skip an index.
                                    If CopyPeriodCappedAtMidnight(.Span + 1440) = ShiftListToUse(d - 1)(ShiftListToUse(d - 1).Count - 1).ContainedSplits(u).Span Then
                                        ShiftListToUse(d - 1)(ShiftListToUse(d - 1).Count - 1).ContainedSplits.RemoveAt(u)
                                    End If
                                Next
                            End If
                        End With
                    Next
                    ' A last shift left with no splits is dropped, so day d-1 keeps no empty
                    ' shift.
                    If ShiftListToUse(d - 1)(ShiftListToUse(d - 1).Count - 1).ContainedSplits.Count = 0 Then
                        ShiftListToUse(d - 1).RemoveAt(ShiftListToUse(d - 1).Count - 1)
                    End If
                End If
            Next
        End Sub


    End Class

    <Serializable> Partial Public Class ShiftList
        Inherits List(Of clShiftStruct)
#Region "Work variables"
#End Region
#Region "Accessors"
#End Region
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub SortContainedSplits()
            For i As Integer = 0 To Count - 1
                Me(i).SortContainedSplits()
            Next
        End Sub

        Public Sub JoinContainedSplits(JoinDifferentDepartments As Boolean)
            For i As Integer = 0 To Count - 1
                Me(i).JoinContainedSplits(JoinDifferentDepartments)
            Next
        End Sub

        ''' <summary>
        ''' Returns the index of the first shift, in list order, whose EntireShift contains Span
        ''' under clPeriod.Contains with True, or -1 when none does.
        ''' </summary>
        Public Function ShiftSpanning(Span As clPeriod) As Integer
            For i As Integer = 0 To Count - 1
                If Me(i).EntireShift.Contains(Span, True) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Uses each shift's default Minutes property, so minutes with an empty role always count
        ''' and others only when listed in IncludeRoles.
        ''' </summary>
        Public Overloads Function TotalMinutes(IncludeRoles As List(Of String)) As Integer
            Dim TempTotal As Integer = 0
            For i As Integer = 0 To Count - 1
                TempTotal += Me(i).Minutes(IncludeRoles)
            Next
            Return TempTotal
        End Function

        ''' <summary>
        ''' Returns the largest gap between adjacent splits inside any one shift, but only gaps
        ''' above GarviDex.SplitBreakDifferential count. Example: with a differential of 60 and gaps
        ''' of 30 and 90, it returns 90. With no gap above the limit, it returns 0.
        ''' </summary>
        Public Overloads Function BrokenShiftBreakMinutes(WorkedRoles As List(Of String), CheckRolesAreWorked As Boolean) As Integer
            Dim LargestBreakDifferential As Integer = 0
            For i As Integer = 0 To Count - 1
                ' Role filtering removes entries from the list returned by Clone, not from
                ' ContainedSplits itself.
                Dim ShiftSplits As List(Of clRoster.clSplit) = Clone(Me(i).ContainedSplits)
                If CheckRolesAreWorked Then
                    For s As Integer = ShiftSplits.Count - 1 To 0 Step -1
                        ' Splits with an empty role are always kept; only named roles missing from
                        ' WorkedRoles are dropped.
                        If ShiftSplits(s).RoleType <> "" AndAlso Not WorkedRoles.Contains(ShiftSplits(s).RoleType) Then
                            ShiftSplits.RemoveAt(s)
                        End If
                    Next
                End If
                ' Gaps are measured between list neighbours, so the result depends on
                ' SortContainedSplits having run. A shift with fewer than two splits adds nothing.
                For a As Integer = 0 To ShiftSplits.Count - 2
                    Dim ThisOneBreak As Integer = ShiftSplits(a + 1).Span.StartTime - ShiftSplits(a).Span.EndTime
                    If ThisOneBreak > GarviDex.SplitBreakDifferential AndAlso ThisOneBreak > LargestBreakDifferential Then
                        LargestBreakDifferential = ThisOneBreak
                    End If
                Next
            Next
            Return LargestBreakDifferential
        End Function

        ''' <summary>
        ''' Measures breaks between consecutive shifts rather than inside them: from the end of the
        ''' last qualifying split of one shift to the start of the first qualifying split of the
        ''' next. With fewer than two shifts the result is 0.
        ''' </summary>
        Public Overloads Function BrokenShiftBreakMinutes24Hour(WorkedRoles As List(Of String), CheckRolesAreWorked As Boolean) As Integer
            Dim LargestBreakDifferential As Integer = 0
            'Compare contained Splits
            For i As Integer = 0 To Count - 2
                'find start of next shift
                Dim StartTime As clTime = Nothing
                For s As Integer = 0 To Me(i + 1).ContainedSplits.Count - 1
                    ' A split qualifies when role checking is off, its role is empty, or its role
                    ' is in WorkedRoles.
                    If Not CheckRolesAreWorked OrElse Me(i + 1).ContainedSplits(s).RoleType = "" OrElse WorkedRoles.Contains(Me(i + 1).ContainedSplits(s).RoleType) Then
                        StartTime = Me(i + 1).ContainedSplits(s).Span.StartTime
                        Exit For
                    End If
                Next
                ' A pair of shifts is skipped when either side has no qualifying split.
                If (StartTime Is Nothing) Then
                    Continue For
                End If
                'find end of this shift
                Dim EndTime As clTime = Nothing
                For s As Integer = Me(i).ContainedSplits.Count - 1 To 0 Step -1
                    If Not CheckRolesAreWorked OrElse Me(i).ContainedSplits(s).RoleType = "" OrElse WorkedRoles.Contains(Me(i).ContainedSplits(s).RoleType) Then
                        EndTime = Me(i).ContainedSplits(s).Span.EndTime
                        Exit For
                    End If
                Next
                If (EndTime Is Nothing) Then
                    Continue For
                End If
                Dim ThisOneBreak As Integer = StartTime - EndTime
                If ThisOneBreak > GarviDex.SplitBreakDifferential AndAlso ThisOneBreak > LargestBreakDifferential Then
                    LargestBreakDifferential = ThisOneBreak
                End If
            Next
            Return LargestBreakDifferential
        End Function
    End Class
#Region "Working Classes"
    <Serializable> Partial Public Class clShiftStruct
        ''' <summary>
        ''' Set from the first split's span in the constructor; AddMinutes does not change it.
        ''' </summary>
        Public EntireShift As clPeriod
        Public ContainedSplits As List(Of clRoster.clSplit)
#Region "Working Variables"
        Private _roleMinutes As List(Of LabelCount)
#End Region
#Region "Accessors"
        Public Sub SortContainedSplits()
            ' List.Sort is not stable, so splits with equal start times may end up in any order.
            ContainedSplits.Sort(Function(s1, s2) s1.Span.StartTime.CompareTo(s2.Span.StartTime))
        End Sub

        ''' <summary>
        ''' Merges touching splits of the same role, and of the same department unless
        ''' JoinDifferentDepartments is set. It walks backwards so chains collapse: 8–10, 10–12 and
        ''' 12–14 become 10–14 first, then 8–14. The kept split keeps the earlier department, and
        ''' _roleMinutes is untouched, so minute totals don't change.
        ''' </summary>
        Public Sub JoinContainedSplits(JoinDifferentDepartments As Boolean)
            For i As Integer = ContainedSplits.Count - 1 To 1 Step -1
                'do the roles match?
                If ContainedSplits(i).RoleType = ContainedSplits(i - 1).RoleType AndAlso (ContainedSplits(i).Department = ContainedSplits(i - 1).Department OrElse JoinDifferentDepartments) Then
                    'are the spans contiguous?
                    If ContainedSplits(i).Span.StartTime = ContainedSplits(i - 1).Span.EndTime Then
                        ContainedSplits(i - 1).Span.EndTime = New clTime(ContainedSplits(i).Span.EndTime)
                        ContainedSplits.RemoveAt(i)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sums the role tallies whose label is empty or is listed in IncludeRoles. An empty
        ''' IncludeRoles still counts the unlabelled minutes.
        ''' </summary>
        Default Public ReadOnly Property Minutes(IncludeRoles As List(Of String)) As Integer
            Get
                Dim TempTotal As Integer = 0
                For i As Integer = 0 To _roleMinutes.Count - 1
                    If _roleMinutes(i).Label = "" OrElse IncludeRoles.Contains(_roleMinutes(i).Label) Then
                        TempTotal += _roleMinutes(i).Count
                    End If
                Next
                Return TempTotal
            End Get
        End Property

        ''' <summary>
        ''' Same role filter as Minutes, but sums only the minutes that AddMinutes recorded as
        ''' coming from the previous day.
        ''' </summary>
        ReadOnly Property MinutesFromPreviousDay(IncludeRoles As List(Of String)) As Integer
            Get
                Dim TempTotal As Integer = 0
                For i As Integer = 0 To _roleMinutes.Count - 1
                    If _roleMinutes(i).Label = "" OrElse IncludeRoles.Contains(_roleMinutes(i).Label) Then
                        TempTotal += _roleMinutes(i).PreviousDayMinutes
                    End If
                Next
                Return TempTotal
            End Get
        End Property

        ''' <summary>
        ''' Sums every role tally with no role filter.
        ''' </summary>
        Public ReadOnly Property TotalMinutes As Integer
            Get
                Dim TempTotal As Integer = 0

                For i As Integer = 0 To _roleMinutes.Count - 1

                    TempTotal += _roleMinutes(i).Count

                Next

                Return TempTotal

            End Get

        End Property

#End Region
#Region "Constructor(s)"
        ''' <summary>
        ''' The first split sets EntireShift and is always counted as a same-day split.
        ''' </summary>
        Public Sub New(Split As clSubmitted.clPaidSplit)
            ContainedSplits = New List(Of clRoster.clSplit)
            EntireShift = New clPeriod(Split.Span)
            _roleMinutes = New List(Of LabelCount)
            AddMinutes(Split, False)
        End Sub
#End Region
#Region "Mutators"
        ''' <summary>
        ''' Splits from the previous day go to the front of ContainedSplits, and others go to the
        ''' end. Tallies are keyed by exact RoleType. Example: adding 120 same-day minutes and then
        ''' 60 previous-day minutes, both with role A, gives Count 180 and PreviousDayMinutes 60.
        ''' </summary>
        Public Sub AddMinutes(Split As clSubmitted.clPaidSplit, CameFromPreviousDay As Boolean)
            If CameFromPreviousDay Then
                ContainedSplits.Insert(0, New clRoster.clSplit(Split.Span, Split.RoleType, Split.Department, modEnums.enmSplitEnds.NORMAL, Nothing))
            Else
                ContainedSplits.Add(New clRoster.clSplit(Split.Span, Split.RoleType, Split.Department, modEnums.enmSplitEnds.NORMAL, Nothing))
            End If
            Dim FoundRole As Integer = -1
            For i As Integer = 0 To _roleMinutes.Count - 1
                If _roleMinutes(i).Label = Split.RoleType Then
                    FoundRole = i
                    Exit For
                End If
            Next
            If FoundRole > -1 Then
                _roleMinutes(FoundRole).Count += Split.Span.Minutes
                If CameFromPreviousDay Then
                    _roleMinutes(FoundRole).PreviousDayMinutes += Split.Span.Minutes
                End If
            Else
                _roleMinutes.Add(New LabelCount(Split.RoleType, Split.Span.Minutes) With {.PreviousDayMinutes = If(CameFromPreviousDay, Split.Span.Minutes, 0)})
            End If
        End Sub
#End Region
    End Class

    <Serializable> Partial Private Class LabelCount
        ''' <summary>
        ''' Label holds a RoleType, Count holds all its minutes in the shift, and PreviousDayMinutes
        ''' holds the part of Count that came from the previous day.
        ''' </summary>
        Public Label As String
        Public Count As Integer
        Public PreviousDayMinutes As Integer
    End Class
#End Region '/Working Classes

End Module
End Namespace
