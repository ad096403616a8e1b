' Holds a time of day as an hour and a minute, where the hour may fall below 0 or run past 23 to
' reach into the previous or following days, so a span across midnight stays in order. The
' minute-count constructors, the +/- minute operators and the date-pair constructor all go through
' the MinutesSinceMidnight setter, which splits a total into an hour and a minute of 0 to 59.
' Comparisons and differences work on hour, then minute. ToString renders a 12-hour clock, and
' ToDate parses that text back onto a calendar day before shifting it by the days the hour spans.
Option Explicit On

Namespace WelroDex
<Serializable()> Public Class clTime

    ''' <summary>
    ''' May be negative or 24 and above; ToString and ToDate treat each 24 hours as one day away
    ''' from the base day.
    ''' </summary>
    Private miHour As Integer
    ''' <summary>
    ''' The Minute setter rejects values above 59, and the MinutesSinceMidnight setter leaves it at
    ''' 0 or above.
    ''' </summary>
    Private miMinute As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores both parts as given with no carry between them; a Minute above 59 raises through the
    ''' Minute setter.
    ''' </summary>
    Public Sub New(ByVal Hour As Integer, ByVal Minute As Integer)
        Me.Hour = Hour
        Me.Minute = Minute
    End Sub

    Public Sub New(ByVal MinutesSinceMidnight As Integer)
        Me.MinutesSinceMidnight = MinutesSinceMidnight
    End Sub

    Public Sub New(ByVal Newtime As clTime)
        Hour = Newtime.Hour
        Minute = Newtime.Minute
    End Sub

    ''' <summary>
    ''' The time of Moment counted from midnight of BaseDate, the reverse of ToDate: the next day's
    ''' 01:30 gives 25:30.
    ''' </summary>
    Public Sub New(ByVal BaseDate As Date, ByVal Moment As Date)
        ' Floor drops any seconds. A Moment on the day before BaseDate gives a negative total:
        ' 23:00 the previous evening is -60, stored as hour -1, minute 0.
        Me.MinutesSinceMidnight = CInt(Math.Floor((Moment - BaseDate.Date).TotalMinutes))
    End Sub

    Public Function CompareTo(ByVal Compare As clTime) As Integer
        ' Orders by total minutes, so 24:10 sorts after 23:50.
        Return MinutesSinceMidnight.CompareTo(Compare.MinutesSinceMidnight)
    End Function

    Public Shared Operator +(ByVal Basetime As clTime, ByVal Minutes As Integer) As clTime
        ' The sum is split again by the MinutesSinceMidnight setter, so 23:50 + 20 carries to
        ' 24:10 rather than wrapping to 00:10.
        Return New clTime(Basetime.MinutesSinceMidnight + Minutes)
    End Operator

    Public Shared Operator -(ByVal Basetime As clTime, ByVal Minutes As Integer) As clTime
        Return New clTime(Basetime.MinutesSinceMidnight - Minutes)
    End Operator

    Public Shared Operator <(ByVal t1 As clTime, ByVal t2 As clTime) As Boolean
        ' Hour decides first and Minute only breaks a tie, which matches CompareTo while Minute
        ' stays within 0 to 59.
        If t1.Hour < t2.Hour Then Return True
        If t1.Hour = t2.Hour Then
            If t1.Minute < t2.Minute Then Return True
        End If
        Return False
    End Operator

    Public Shared Operator >(ByVal t1 As clTime, ByVal t2 As clTime) As Boolean
        If t1.Hour > t2.Hour Then Return True
        If t1.Hour = t2.Hour Then
            If t1.Minute > t2.Minute Then Return True
        End If
        Return False
    End Operator

    Public Shared Operator >=(ByVal t1 As clTime, ByVal t2 As clTime) As Boolean
        If t1.Hour > t2.Hour Then Return True
        If t1.Hour = t2.Hour Then
            If t1.Minute >= t2.Minute Then Return True
        End If
        Return False
    End Operator

    Public Shared Operator <=(ByVal t1 As clTime, ByVal t2 As clTime) As Boolean
        If t1.Hour < t2.Hour Then Return True
        If t1.Hour = t2.Hour Then
            If t1.Minute <= t2.Minute Then Return True
        End If
        Return False
    End Operator

    Public Shared Operator =(ByVal t1 As clTime, ByVal t2 As clTime) As Boolean
        ' Compares the two fields, not the object references.
        If t1.Hour = t2.Hour Then
            If t1.Minute = t2.Minute Then Return True
        End If
        Return False
    End Operator

    Public Shared Operator <>(ByVal t1 As clTime, ByVal t2 As clTime) As Boolean
        If t1.Hour = t2.Hour Then
            If t1.Minute = t2.Minute Then Return False
            Return True
        Else
            Return True
        End If
    End Operator

    ''' <summary>
    ''' Gives t1 minus t2 in minutes. For 10:15 - 08:45 the result is (10-8-1)*60 = 60, plus the 15
    ''' left in t2's hour (60-45), plus t1's 15, for 90 in total; the other branch swaps the roles
    ''' and negates, so 08:45 - 10:15 gives -90.
    ''' </summary>
    Public Shared Operator -(ByVal t1 As clTime, ByVal t2 As clTime) As Integer
        Dim Result As Integer
        Dim HourResidue As Integer
        Dim MinuteResidue As Integer

        Result = 0
        If t1.Hour = t2.Hour Then
            Result = t1.Minute - t2.Minute
        Else
            If t1.Hour > t2.Hour Then
                Result = (t1.Hour - t2.Hour - 1) * 60
                MinuteResidue = 60 - t2.Minute
                Result += MinuteResidue + t1.Minute
            Else
                Result = (t2.Hour - t1.Hour - 1) * 60
                HourResidue = 60 - t1.Minute
                Result += HourResidue + t2.Minute
                Result = Result * -1
            End If
        End If

        Return Result
    End Operator

    ''' <summary>A time read as text, as ToString() writes it.</summary>
    Public Shared Widening Operator CType(ByVal t As clTime) As String
        Return t.ToString()
    End Operator

    ''' <summary>A time read as a date: the time of day on the first day (1/1/0001).</summary>
    Public Shared Widening Operator CType(ByVal t As clTime) As Date
        Return New Date(1, 1, 1).AddMinutes(t.MinutesSinceMidnight)
    End Operator

    ''' <summary>A time read as a number: its minutes since midnight.</summary>
    Public Shared Widening Operator CType(ByVal t As clTime) As Integer
        Return t.MinutesSinceMidnight
    End Operator

    'Using the basic settings, display this time as a string
    Public Overloads Function ToString() As String
        ' Uses the short suffixes and trims whole hours, so 09:00 gives "09a" and 13:05 gives
        ' "01:05p".
        Return ToString(True, True)
    End Function

    Public Overloads Function ToString(ByVal ShortTime As Boolean, Optional ByVal TrimIfNoMinutes As Boolean = False) As String
        Dim ReturnString As String
        Dim TimeType As String
        Dim Minutes As String
        Dim Value As Integer
        Dim Midday As String

        TimeType = "AM"
        Midday = "PM"

        If ShortTime Then
            TimeType = "a"
            Midday = "p"
        End If

        ' Pads the minutes to two digits, so 5 becomes ":05".
        Minutes = ":" & Format(miMinute, "00")

        If TrimIfNoMinutes Then
            If miMinute = 0 Then
                Minutes = ""
            End If
        End If

        Value = miHour

        ' Cases are tried top to bottom and the first match wins, so the exact values -24, 0/24/48
        ' and 12/36 must come before the ranges that would also catch them. Hours past 24 fold
        ' back by 24 or 36: 25 gives "01" with the AM suffix and 37 gives "01" with PM. Negative
        ' hours add 12, 24, 36 or 48, so -1 gives "11" with PM.
        Select Case Value
            Case Is <= -36
                ReturnString = Format(48 + miHour, "00") & Minutes & Midday
            Case -24
                ReturnString = "12" & Minutes & TimeType
            Case Is <= -24
                ReturnString = Format(36 + miHour, "00") & Minutes & Midday
            Case Is <= -13
                ReturnString = Format(24 + miHour, "00") & Minutes & TimeType
            Case Is <= -12
                ReturnString = Format(24 + miHour, "00") & Minutes & Midday
            Case Is < 0
                ReturnString = Format(12 + miHour, "00") & Minutes & Midday
            Case 0, 24, 48
                ReturnString = "12" & Minutes & TimeType
            Case 12, 36
                ReturnString = "12" & Minutes & Midday
            Case Is > 36
                ReturnString = Format(miHour - 36, "00") & Minutes & Midday
            Case Is > 24
                ReturnString = Format(miHour - 24, "00") & Minutes & TimeType
            Case Is > 12
                ReturnString = Format(miHour - 12, "00") & Minutes & Midday
            Case Else
                ReturnString = Format(miHour, "00") & Minutes & TimeType
        End Select

        Return ReturnString
    End Function

    Public Overloads Function ToDate(ByVal DateTime As Date, Optional ByVal IncludeSeconds As Boolean = False) As Date
        Dim Result As Date

        ' Builds 12-hour text with AM/PM and passes it, with the short date, to CDate, so the
        ' parse follows the current culture's formats. For hour 25 the text reads "01:30AM" on
        ' DateTime's own day.
        Result = CDate(DateTime.ToShortDateString & " " & Me.ToString(False, False))

        ' The parsed text carries only a time within one day, so the day offset is applied here.
        ' One day is added for hours 24 to 47, two days for 48 and above, and one day is
        ' subtracted for any negative hour.
        Select Case Hour
            Case Is >= 0
                If Hour >= 48 Then
                    Result = Result.AddDays(2)
                ElseIf Hour >= 24 Then
                    Result = Result.AddDays(1)
                End If
            Case Else
                Result = Result.AddDays(-1)
        End Select

        Return Result
    End Function

    Public Property Hour() As Integer
        Get
            Return miHour
        End Get
        Set(ByVal value As Integer)
            miHour = value
        End Set
    End Property

    Public Property Minute() As Integer
        Get
            Return miMinute
        End Get
        Set(ByVal value As Integer)
            If value > 59 Then
                ' Raises through the VB Err object; values below 0 are not checked here.
                Err.Raise(vbObjectError + 1, , "Time: Minutes cannot exceed 59")
            Else
                miMinute = value
            End If
        End Set
    End Property

    Public Property MinutesSinceMidnight() As Integer
        Get
            Return (Hour * 60) + Minute
        End Get
        Set(ByVal value As Integer)
            ' VB's Mod keeps the sign of the dividend, so -30 first gives minute -30 and hour 0.
            ' The step below turns that into hour -1, minute 30, which still totals -30. The
            ' division is exact because value minus Minute is always a multiple of 60.
            Me.Minute = value Mod 60
            Me.Hour = CInt(Math.Round((value - Me.Minute) / 60))

            ' Adjust for negative time
            If Me.Minute < 0 Then
                Me.Hour -= 1
                Me.Minute = 60 + Me.Minute
            End If
        End Set
    End Property

End Class
End Namespace
