' A clPeriod holds a start and an end clTime and measures, compares, shifts and intersects that
' span in minutes. Every length is a clTime subtraction that yields minutes, and every shift adds
' or subtracts an integer from a clTime, so Minutes, OverlapMinutes, MinutesBefore and
' MinutesAfter all rest on those two operations.
Namespace WelroDex
<Serializable()> _
Public Class clPeriod

    Public StartTime As clTime
    Public EndTime As clTime

    ''' <summary>
    ''' Leaves both times Nothing, so they must be assigned before any member that reads them is
    ''' used.
    ''' </summary>
    Sub New()
    End Sub

    Sub New(ByVal StartHour As Integer, ByVal StartMinute As Integer, _
            ByVal EndHour As Integer, ByVal EndMinute As Integer)
        Me.StartTime = New clTime(StartHour, StartMinute)
        Me.EndTime = New clTime(EndHour, EndMinute)
    End Sub

    Sub New(ByVal StartTime As clTime, ByVal EndTime As clTime)
        Me.StartTime = New clTime(StartTime)
        Me.EndTime = New clTime(EndTime)
    End Sub

    Sub New(ByVal [DateTime] As Date, ByVal StartTime As Date, ByVal EndTime As Date)
        Me.StartTime = New clTime([DateTime], StartTime)
        Me.EndTime = New clTime([DateTime], EndTime)
    End Sub

    ''' <summary>A copy of Span, with times of its own.</summary>
    Sub New(ByVal Span As clPeriod)
        Me.New(Span.StartTime, Span.EndTime)
    End Sub

    Public Shared Operator =(ByVal p1 As clPeriod, ByVal p2 As clPeriod) As Boolean
        ' Two periods are equal only when both ends match under clTime's own equality.
        Return p1.StartTime = p2.StartTime AndAlso p1.EndTime = p2.EndTime
    End Operator

    Public Shared Operator <>(ByVal p1 As clPeriod, ByVal p2 As clPeriod) As Boolean
        ' True as soon as either end differs, the exact negation of the equality above.
        If p1.StartTime <> p2.StartTime Then Return True
        Return p1.EndTime <> p2.EndTime
    End Operator

    Public Shared Operator +(ByVal BasePeriod As clPeriod, ByVal Minutes As Integer) As clPeriod
        ' Both ends shift by the same amount, so the length stays the same; a negative count moves
        ' the period earlier.
        Return New clPeriod(BasePeriod.StartTime + Minutes, BasePeriod.EndTime + Minutes)
    End Operator

    Public Shared Operator -(ByVal BasePeriod As clPeriod, ByVal Minutes As Integer) As clPeriod
        Return New clPeriod(BasePeriod.StartTime - Minutes, BasePeriod.EndTime - Minutes)
    End Operator

    'Returns minutes overlapping with another period
    Public Function OverlapMinutes(ByVal CheckPeriod As clPeriod) As Integer
        ' Example: Me 10:30–12:00 and CheckPeriod 10:00–11:00 gives 11:00 − 10:30 = 30. Bounds are
        ' inclusive, so periods that only touch at one instant return 0.
        If CheckPeriod.Contains(Me.StartTime, True) = True Then
            If CheckPeriod.Contains(Me.EndTime, True) = True Then
                Return Me.Minutes
            Else
                Return (CheckPeriod.EndTime - Me.StartTime)
            End If
        ElseIf CheckPeriod.Contains(Me.EndTime, True) = True Then
            Return (Me.EndTime - CheckPeriod.StartTime)
        ElseIf Me.Contains(CheckPeriod.StartTime, True) = True AndAlso Me.Contains(CheckPeriod.EndTime, True) = True Then
            Return CheckPeriod.Minutes
        Else : Return 0
        End If
    End Function

    'returns the number of minutes before NOW
    Public Function MinutesBefore(ByVal Checktime As clTime) As Integer
        ' Example: period 9:00–10:00 with Checktime 9:20 gives 20, and any time after 10:00 gives
        ' the full 60.
        If Checktime < Me.StartTime Then
            Return 0
        ElseIf Checktime <= Me.EndTime Then
            Return Checktime - Me.StartTime
        Else
            Return Me.Minutes
        End If

    End Function

    'returns the number of minutes after NOW
    Public Function MinutesAfter(ByVal Checktime As clTime) As Integer
        ' Mirror of MinutesBefore: 9:20 in 9:00–10:00 gives 40, and any time before 9:00 gives the
        ' full 60.
        If Checktime > Me.EndTime Then
            Return 0
        ElseIf Checktime >= Me.StartTime Then
            Return Me.EndTime - Checktime
        Else
            Return Me.Minutes
        End If
    End Function

    Public Function Move(ByVal NumMinutes As Integer) As clPeriod
        ' Same result as the + operator; a new period is returned and this one is left unchanged.
        Return New clPeriod(Me.StartTime + NumMinutes, Me.EndTime + NumMinutes)
    End Function

    Public Overloads Function ToString() As String
        Return Me.StartTime.ToString(True, False) & " to " & Me.EndTime.ToString(True, False)
    End Function

    Public Overloads Function ToString(ByVal ShortTimes As Boolean) As String
        Return Me.StartTime.ToString(ShortTimes, False) & " to " & Me.EndTime.ToString(ShortTimes, False)
    End Function

    Public ReadOnly Property Minutes() As Integer
        Get
            Return Me.EndTime - Me.StartTime
        End Get
    End Property

    Public Function Contains(ByVal Checktime As clTime, ByVal IncludeBounds As Boolean) As Boolean
        ' True selects a closed range that counts the ends, and False an open range that excludes
        ' them.
        If IncludeBounds Then
            Return Checktime >= Me.StartTime AndAlso Checktime <= Me.EndTime
        Else
            Return Checktime > Me.StartTime AndAlso Checktime < Me.EndTime
        End If
    End Function

    Public Function Contains(ByVal CheckSpan As clPeriod, ByVal IncludeBounds As Boolean) As Boolean
        If IncludeBounds Then
            Return CheckSpan.StartTime >= Me.StartTime AndAlso CheckSpan.EndTime <= Me.EndTime
        Else
            Return CheckSpan.StartTime > Me.StartTime AndAlso CheckSpan.EndTime < Me.EndTime
        End If
    End Function

    Public Sub SetLengthFromStart(ByVal Minutes As Integer)
        ' Keeps the start and moves the end, and SetLengthFromEnd below keeps the end and moves
        ' the start.
        Me.EndTime = Me.StartTime + Minutes
    End Sub
    Public Sub SetLengthFromEnd(ByVal Minutes As Integer)
        Me.StartTime = Me.EndTime - Minutes
    End Sub

End Class
End Namespace
