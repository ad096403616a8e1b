' Works out split lengths, overlap with a time window, conversion to clPeriod, and moving a split
' to another day. Minute counts come from a TimeSpan that CInt rounds to whole minutes.
' MoveToNewDay keeps each clock time and shifts only the calendar date.
Option Strict On
Option Explicit On

Imports SolriNia.Core

Namespace WelroDex.RosterUtilsv1_0._Split
Public Module modAPISplit
    Public Function Minutes(Split As Split) As Integer
        Dim TS As TimeSpan = Split.EndTime - Split.StartTime
        ' CInt rounds fractional minutes to the nearest whole number, with halves going to the
        ' even number.
        Return CInt(TS.TotalMinutes)
    End Function
    Public Function OverlapMinutes(Split As Split, CheckStart As Date, CheckEnd As Date) As Integer
        Dim Minutes As Integer
        Dim TS As TimeSpan
        ' Four cases are checked in turn: the split starts inside the window, the split ends
        ' inside it, the window lies wholly inside the split, or there is no overlap, which gives
        ' zero.
        If Split.StartTime >= CheckStart AndAlso Split.StartTime <= CheckEnd Then
            If Split.EndTime >= CheckStart AndAlso Split.EndTime <= CheckEnd Then
                TS = Split.EndTime - Split.StartTime
                Minutes = CInt(TS.TotalMinutes)
            Else
                TS = CheckEnd - Split.StartTime
                Minutes = CInt(TS.TotalMinutes)
            End If
        ElseIf Split.EndTime >= CheckStart AndAlso Split.EndTime <= CheckEnd Then
            ' Example: a split from 09:00 to 17:00 and a window from 12:00 to 20:00 give 17:00
            ' minus 12:00, which is 300 minutes.
            TS = Split.EndTime - CheckStart
            Minutes = CInt(TS.TotalMinutes)
        ElseIf CheckStart >= Split.StartTime AndAlso CheckStart <= Split.EndTime AndAlso CheckEnd >= Split.StartTime AndAlso CheckEnd <= Split.EndTime Then
            TS = CheckEnd - CheckStart
            Minutes = CInt(TS.TotalMinutes)
        Else : Minutes = 0
        End If
        Return Minutes
    End Function
    ''' <summary>
    ''' Convert this split to a clPeriod.
    ''' </summary>
    Public Function ConvertToclPeriod(Split As Split, [DateTime] As DateTime) As clPeriod
        Dim tSpan As New clTime([DateTime], Split.StartTime)
        Dim tEnd As New clTime([DateTime], Split.EndTime)
        Return New clPeriod(tSpan, tEnd)
    End Function
    Public Function MoveToNewDay(Split As Split, FromDate As Date, ToDate As Date) As Split
        Dim ToSplit As Split = Clone(Split)
        With Split
            ' Going through ToShortDateString drops the time of day, so the offset counts calendar
            ' days. A split ending at 02:00 the day after FromDate gets EndDays 1.
            Dim StartDays As Integer = CInt((CDate(.StartTime.ToShortDateString) - CDate(FromDate.ToShortDateString)).TotalDays)
            Dim startDate As Date = ToDate.AddDays(StartDays)
            Dim EndDays As Integer = CInt((CDate(.EndTime.ToShortDateString) - CDate(FromDate.ToShortDateString)).TotalDays)
            Dim EndDate As Date = ToDate.AddDays(EndDays)
            ' Hour, minute and second come from the original split, and any milliseconds are
            ' dropped.
            ToSplit.StartTime = New Date(startDate.Year, startDate.Month, startDate.Day, .StartTime.Hour, .StartTime.Minute, .StartTime.Second)
            ToSplit.EndTime = New Date(EndDate.Year, EndDate.Month, EndDate.Day, .EndTime.Hour, .EndTime.Minute, .EndTime.Second)
        End With
        Return ToSplit
    End Function
End Module
End Namespace
