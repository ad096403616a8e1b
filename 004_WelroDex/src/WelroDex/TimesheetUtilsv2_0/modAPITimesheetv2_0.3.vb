' Merges staff shifts into a target timesheet day by day, taking them from another timesheet, from
' a list of dated shift details, or from roster shift details. Each source split becomes a new
' split whose start and end times are moved by a whole number of days. For each staff code, the
' splits are appended to the first shift with that code on the target day; when there is no such
' shift, a new one is added. An optional staff code limits the merge to that one staff member, and
' an empty string means all staff.
Imports ObsaTo

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetv2_0

#Region "Combine Paid Splits"
    ''' <summary>
    ''' Pairs day N of CombineFrom with day N of CombineInto for 14 days, so both timesheets need
    ''' Days entries for every date in that range. If Into starts 14 days after From, d is 14, and a
    ''' split at 09:00 on From's third day is copied to 09:00 on Into's third day.
    ''' </summary>
    Public Sub CombinePaidSplitsFor4WeeklyOT(ByRef CombineInto As Core.Timesheet, ByVal CombineFrom As Core.Timesheet, Optional ByVal OnlyForStaffCode As String = "")
        Dim dtTemp As Date
        Dim dtInto As Date
        Dim dtFrom As Date
        Dim ts As TimeSpan
        Dim d As Integer

        For iLoop = 0 To 13
            dtTemp = CombineInto.StartDate
            dtTemp = dtTemp.AddDays(iLoop)
            dtInto = dtTemp.Date
            dtTemp = CombineFrom.StartDate
            dtTemp = dtTemp.AddDays(iLoop)
            dtFrom = dtTemp.Date
            ts = dtInto - dtFrom
            ' Both dates were truncated with .Date, so TotalDays is a whole number and CInt is
            ' exact; d is negative when CombineFrom starts later.
            d = CInt(ts.TotalDays)

            For i = 0 To CombineFrom.Days(dtFrom).Shifts.Count - 1
                Dim s As Core.Timesheet.Shift = CombineFrom.Days(dtFrom).Shifts(i)
                'only do the specified staff code
                If OnlyForStaffCode <> "" AndAlso s.StaffCode <> OnlyForStaffCode Then Continue For

                Dim s2 As Core.Timesheet.Shift = Nothing
                ' Only the first shift with a matching staff code takes the splits.
                For a = 0 To CombineInto.Days(dtInto).Shifts.Count - 1
                    'first, find the staffcode entry
                    If CombineInto.Days(dtInto).Shifts(a).StaffCode = s.StaffCode Then
                        s2 = CombineInto.Days(dtInto).Shifts(a)
                        Exit For
                    End If
                Next

                ' An empty shift is still added for the staff member when the source shift has no
                ' splits.
                If s2 Is Nothing Then
                    s2 = New Core.Timesheet.Shift
                    s2.StaffCode = s.StaffCode
                    CombineInto.Days(dtInto).Shifts.Add(s2)
                End If

                For b = 0 To s.Splits.Count - 1
                    Dim f As Core.Timesheet.Split = s.Splits(b)

                    ' Each split is built as a new object instead of adding the source Split, so
                    ' CombineFrom's own split list is left unchanged.
                    Dim f2 As New Core.Timesheet.Split

                    f2.StartTime = f.StartTime.AddDays(d)
                    f2.EndTime = f.EndTime.AddDays(d)
                    f2.Role = f.Role
                    f2.Department = f.Department
                    f2.Job = f.Job
                    f2.IsOT = f.IsOT
                    f2.IsPH = f.IsPH

                    'add the split on
                    s2.Splits.Add(f2)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each target day, scans the whole list and takes every detail whose date is a whole
    ''' number of cycles away from it, before or after. That offset in days is passed on as the time
    ''' shift for the copied splits.
    ''' </summary>
    Public Sub CombinePaidSplitsFor4WeeklyOT(ByVal IsWeekly As Boolean, ByRef CombineInto As Core.Timesheet, ByVal CombineFrom As Core.TimesheetShiftsList, Optional ByVal OnlyForStaffCode As String = "")
        Dim iDayCount As Integer
        Dim dtTemp As Date
        Dim dtEvi As Date
        Dim iCycle As Integer
        Dim ts2 As TimeSpan
        Dim iDayOffset As Integer

        ' iDayCount is the last index, not a count, so the loop covers 7 days or 14 days.
        iDayCount = If(IsWeekly, 6, 13)
        For iLoop = 0 To iDayCount
            dtTemp = CombineInto.StartDate
            dtTemp = dtTemp.AddDays(iLoop)
            dtEvi = dtTemp.Date
            iCycle = If(IsWeekly, 7, 14)

            'each individual shift
            For i = 0 To CombineFrom.Count - 1
                ts2 = CombineFrom.Item(i).Date.Date - dtEvi
                iDayOffset = CInt(ts2.TotalDays)
                ' Weekly example: a detail 14 days after the target day gives an offset of 14, and
                ' 14 Mod 7 = 0, so it matches. A detail 3 days away gives 3 and is skipped.
                If iDayOffset = 0 OrElse Math.Abs(iDayOffset) Mod iCycle = 0 Then
                    AppendDetailShiftToDay(CombineInto, CombineFrom.Item(i), dtEvi, iDayOffset, OnlyForStaffCode)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends each detail shift's splits, moved by iLoop days, to the first shift on dtEvi with
    ''' the same staff code. Shifts created here for unmatched staff copy only the times, role and
    ''' department of each split.
    ''' </summary>
    Private Sub AppendDetailShiftToDay(ByRef WSO As Core.Timesheet, ByVal WSD As Core.TimesheetShiftsDetail, ByVal dtEvi As Date, ByVal iLoop As Integer, ByVal SO As String)
        For i = 0 To WSD.Shifts.Count - 1
            Dim s As Core.TimesheetShift = WSD.Shifts(i)
            'only do the specified staff code
            If SO <> "" AndAlso s.StaffCode <> SO Then Continue For

            Dim bFound As Boolean = False
            For a = 0 To WSO.Days(dtEvi).Shifts.Count - 1
                'first, find the staffcode entry
                If WSO.Days(dtEvi).Shifts(a).StaffCode <> s.StaffCode Then Continue For

                Dim s2 As Core.Timesheet.Shift = WSO.Days(dtEvi).Shifts(a)

                For b = 0 To s.Splits.Count - 1
                    Dim f As Core.TimesheetSplitDetail = s.Splits(b)

                    Dim f2 As New Core.Timesheet.Split

                    f2.StartTime = f.StartTime.AddDays(iLoop)
                    f2.EndTime = f.EndTime.AddDays(iLoop)
                    f2.Role = f.Role
                    f2.Department = f.Department
                    f2.Job = f.Job
                    f2.IsOT = f.IsOT
                    f2.IsPH = f.IsPH

                    'add the split on
                    s2.Splits.Add(f2)
                Next

                bFound = True
                Exit For
            Next

            ' A matching shift counts as found even when no splits were copied. A source shift
            ' with no splits or a blank staff code never creates a target shift.
            If s.Splits.Count <= 0 Then Continue For
            If bFound Then Continue For
            If s.StaffCode = "" Then Continue For

            Dim s3 As New Core.Timesheet.Shift
            s3.StaffCode = s.StaffCode
            For b = 0 To s.Splits.Count - 1
                Dim f As Core.TimesheetSplitDetail = s.Splits(b)

                Dim f2 As New Core.Timesheet.Split

                f2.StartTime = f.StartTime.AddDays(iLoop)
                f2.EndTime = f.EndTime.AddDays(iLoop)
                f2.Role = f.Role
                f2.Department = f.Department

                'add the split on
                s3.Splits.Add(f2)
            Next
            WSO.Days(dtEvi).Shifts.Add(s3)
        Next
    End Sub

    ''' <summary>
    ''' Does the same merge from roster details, copying only times, role and department. Returns
    ''' True when at least one split was added to the target day, whether to an existing shift or a
    ''' new one.
    ''' </summary>
    Private Function AppendRosterShiftToDay(ByRef CombineInto As Core.Timesheet, ByVal CombineFromDetail As Core.RosterShiftsDetail, ByVal dtEvi As Date, ByVal iLoop As Integer, ByVal OnlyForStaffCode As String) As Boolean
        Dim SplitFound As Boolean = False

        For i = 0 To CombineFromDetail.Shifts.Count - 1
            Dim RS As Core.RosterShift = CombineFromDetail.Shifts(i)

            'only do the specified staff code
            If OnlyForStaffCode <> "" AndAlso RS.StaffCode <> OnlyForStaffCode Then Continue For

            Dim ShiftFound As Boolean = False
            For a = 0 To CombineInto.Days(dtEvi).Shifts.Count - 1
                'first, find the staffcode entry
                If CombineInto.Days(dtEvi).Shifts(a).StaffCode = RS.StaffCode Then
                    Dim s2 As Core.Timesheet.Shift = CombineInto.Days(dtEvi).Shifts(a)

                    For b = 0 To RS.Splits.Count - 1
                        Dim D As Core.RosterSplitDetail = RS.Splits(b)

                        Dim D2 As New Core.Timesheet.Split

                        D2.StartTime = D.StartTime.AddDays(iLoop)
                        D2.EndTime = D.EndTime.AddDays(iLoop)
                        D2.Role = D.Role
                        D2.Department = D.Department

                        'add the split on
                        s2.Splits.Add(D2)
                    Next

                    ' A staff match alone does not set SplitFound; at least one split must have
                    ' been copied.
                    If RS.Splits.Count > 0 Then SplitFound = True
                    ShiftFound = True
                    Exit For
                End If
            Next

            If RS.Splits.Count <= 0 Then Continue For
            If ShiftFound Then Continue For
            ' Roster shifts with a blank staff code are dropped here rather than added as a shift
            ' nobody owns.
            If RS.StaffCode = "" Then Continue For

            Dim NewShift As New Core.Timesheet.Shift
            NewShift.StaffCode = RS.StaffCode
            For b = 0 To RS.Splits.Count - 1
                Dim D As Core.RosterSplitDetail = RS.Splits(b)

                Dim D2 As New Core.Timesheet.Split

                D2.StartTime = D.StartTime.AddDays(iLoop)
                D2.EndTime = D.EndTime.AddDays(iLoop)
                D2.Role = D.Role
                D2.Department = D.Department

                'add the split on
                NewShift.Splits.Add(D2)
                SplitFound = True
            Next
            CombineInto.Days(dtEvi).Shifts.Add(NewShift)
        Next

        Return SplitFound
    End Function

#End Region

End Module
End Namespace
