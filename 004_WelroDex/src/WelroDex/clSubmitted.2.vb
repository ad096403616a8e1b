' Gathers day-level cost and time totals across every staff row in Rows. HourlyCosts makes two
' passes over one day's paid splits: the first finds the latest span end time, which sets the size
' of the hourly cost table, and the second adds hourly and whole-span wages into that table. The
' two GetSplitColumnDetail overloads total one timesheet column's minutes and wage over all rows
' for a day, filtered by department. HoursToAccrueOn finds a staff member's row and passes the
' work to it.
Namespace WelroDex
Partial Public Class clSubmitted

    Private Function HourlyCosts(ByVal DayIndex As Integer, ByVal ByDepartment As Boolean) As TimeCosts
        ' Starts at 0:00 and only moves later, so with no spans anywhere it stays at midnight.
        Dim ts As New clTime(0, 0)

        For rix As Integer = 0 To Rows.Count - 1
            Dim d As clSubmitted.clDay = Rows(rix).Days(DayIndex)
            For pix As Integer = 0 To d.PaidSplits.Count - 1
                For cix As Integer = 0 To d.PaidSplits(pix).SplitColumnMinutesCount - 1
                    Dim col As clTSCol = Rows(rix).Days(DayIndex).PaidSplits(pix).SplitColumnMinutes(cix)
                    If col.rawSpans IsNot Nothing Then
                        For sd As Integer = 0 To col.rawSpans.Count - 1
                            If col.rawSpans(sd).EndTime > ts Then
                                ts = col.rawSpans(sd).EndTime
                            End If
                        Next
                    End If
                    col = Nothing
                Next
            Next
            d = Nothing
        Next

        ' Minute zero means the last hour is never entered, so 14:00 gives hour 13 while 14:30
        ' gives hour 14.
        Dim HourNow As Integer = ts.Hour
        If ts.Minute = 0 Then
            HourNow -= 1
        End If
        ' The table always reaches at least hour 23: a latest end of 14:00 gives 13, which is
        ' raised to 23.
        If HourNow < 23 Then
            HourNow = 23
        End If

        Dim Costs As New TimeCosts(60, HourNow)
        For rix As Integer = 0 To Rows.Count - 1
            Dim dy As clSubmitted.clDay = Rows(rix).Days(DayIndex)
            For ix As Integer = 0 To dy.PaidSplits.Count - 1
                For cix As Integer = 0 To dy.PaidSplits(ix).SplitColumnMinutesCount - 1
                    Dim W As Single = 0.0
                    ' The returned array is indexed by hour, and W is filled by reference with any
                    ' wage that is not spread across the hours.
                    Dim wags() As Single = dy.PaidSplits(ix).SplitColumnMinutes(cix).rawGetWageHourly(W, HourNow)
                    For iy As Integer = 0 To wags.Count - 1
                        If wags(iy) <> 0 Then
                            Dim dt As clTSCol = dy.PaidSplits(ix).SplitColumnMinutes(cix)
                            ' Hourly entries are added only when the column has at least one raw
                            ' span, even if the wage array holds nonzero values.
                            If dt.rawSpans IsNot Nothing AndAlso dt.rawSpans.Count > 0 Then
                                ' An empty department string when ByDepartment is False keeps
                                ' every entry under one department.
                                Costs.Add(Rows(rix).StaffCode, Rows(rix).PayGroup, iy, wags(iy), If(ByDepartment, Rows(rix).Days(DayIndex).PaidSplits(ix).Department, ""))
                            End If
                            dt = Nothing
                        End If
                    Next
                    ' A positive W is booked once against the whole paid split, from its start to
                    ' its end time, instead of by hour index.
                    If W > 0 Then
                        Dim PS As clSubmitted.clPaidSplit = dy.PaidSplits(ix)
                        Costs.Add(Rows(rix).StaffCode, Rows(rix).PayGroup, PS.Span.StartTime, PS.Span.EndTime, W, If(ByDepartment, PS.Department, ""))
                        PS = Nothing
                    End If
                Next
            Next
            dy = Nothing
        Next
        Return Costs
    End Function

    ''' <summary>
    ''' Both outputs are reset to zero and then summed over every row's paid splits for the day,
    ''' using only column ColIndex; an empty Department matches every split.
    ''' </summary>
    Public Sub GetSplitColumnDetail(ByVal Department As String, ByVal DayIndex As Integer, ByVal ColIndex As Integer, ByRef outMinutes As Single, ByRef outWage As Single)
        Dim Rowmax As Integer
        Dim ColMax As Integer
        Dim psX As clPaidSplit
        outMinutes = 0
        outWage = 0
        Rowmax = Me.Rows.Count - 1
        For RowX As Integer = 0 To Rowmax
            ColMax = Me.Rows(RowX).Days(DayIndex).PaidSplits.Count - 1
            For ColX As Integer = 0 To ColMax
                psX = Rows(RowX).Days(DayIndex).PaidSplits(ColX)
                If psX.Department = Department Or Department = "" Then
                    outMinutes += psX.SplitColumnMinutes(ColIndex).rawGetMinutes
                    outWage += psX.SplitColumnMinutes(ColIndex).rawGetWage
                End If
                psX = Nothing
            Next
        Next
    End Sub

    Public Sub GetSplitColumnDetail(ByVal Departments As List(Of String), ByVal DayIndex As Integer, ByVal ColIndex As Integer, ByRef outMinutes As Single, ByRef outWage As Single)
        Dim Rowmax As Integer
        Dim ColMax As Integer
        Dim psX As clPaidSplit
        outMinutes = 0
        outWage = 0
        Rowmax = Me.Rows.Count - 1
        For RowX As Integer = 0 To Rowmax
            ColMax = Me.Rows(RowX).Days(DayIndex).PaidSplits.Count - 1
            For ColX As Integer = 0 To ColMax
                psX = Rows(RowX).Days(DayIndex).PaidSplits(ColX)
                ' An empty list matches every department, the same as the empty string in the
                ' single-department overload.
                If Departments.Count = 0 OrElse Departments.Contains(psX.Department) Then
                    outMinutes += psX.SplitColumnMinutes(ColIndex).rawGetMinutes
                    outWage += psX.SplitColumnMinutes(ColIndex).rawGetWage
                End If
                psX = Nothing
            Next
        Next
    End Sub

    Public Function HoursToAccrueOn(ByVal StaffCode As String, ByVal payUse As clGroups.clPayGroup, ByVal PayGroupName As String, ByVal AccrualTSColIndex As Integer, ByRef outTSColMinutesToAdd As Single) As Single
        Dim row As Integer = Me.Rows.IndexOf(StaffCode)
        ' An unknown staff code returns zero hours and leaves outTSColMinutesToAdd with the value
        ' the caller passed in.
        If row = -1 Then
            ' No hours to record.
            Return 0
        End If
        Return Me.Rows(row).HoursToAccrueOn(payUse, PayGroupName, AccrualTSColIndex, outTSColMinutesToAdd)

    End Function




End Class

End Namespace
