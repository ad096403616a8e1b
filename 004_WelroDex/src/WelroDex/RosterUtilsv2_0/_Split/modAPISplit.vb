' Measures roster splits in minutes and moves a split to another day. OverlapMinutes compares a
' split with an inclusive check window. MoveToNewDay shifts the start and end by whole-day offsets
' from FromDate to ToDate and keeps the time of day.
Namespace WelroDex.RosterUtilsv2_0._Split
Public Module modAPISplit

    Public Function Minutes(Split As ObsaTo.Core.Roster.Split) As Integer
        ' Math.Round uses banker's rounding by default, so 30.5 minutes becomes 30 and 31.5
        ' becomes 32.
        Return Math.Round((Split.EndTime - Split.StartTime).TotalMinutes)
    End Function

    Public Function OverlapMinutes(Split As ObsaTo.Core.Roster.Split, CheckStart As Date, CheckEnd As Date) As Integer
        Dim rv As Integer
        ' The branches depend on whether the split's start falls inside the inclusive window
        ' [CheckStart, CheckEnd].
        If Split.StartTime < CheckStart OrElse Split.StartTime > CheckEnd Then
            'this split starts outside the check period
            If Split.EndTime >= CheckStart AndAlso Split.EndTime <= CheckEnd Then
                'this split ends within the check period
                Dim Duration As TimeSpan = (Split.EndTime - CheckStart)
                rv = Duration.TotalMinutes

            ElseIf CheckStart >= Split.StartTime AndAlso CheckStart <= Split.EndTime AndAlso CheckEnd >= Split.StartTime AndAlso CheckEnd <= Split.EndTime Then
                'this split starts before check start and ends after check end
                Dim Duration As TimeSpan = (CheckEnd - CheckStart)
                ' The split covers the whole window. For example, a split from 08:00 to 17:00
                ' checked against 09:00–10:00 gives 60.
                rv = Duration.TotalMinutes

            Else
                rv = 0
            End If
        Else
            'this split starts after check start and before check end
            If Split.EndTime >= CheckStart AndAlso Split.EndTime <= CheckEnd Then
                Dim Duration As TimeSpan = (Split.EndTime - Split.StartTime)
                rv = Duration.TotalMinutes

            Else
                ' The split starts inside the window but ends after CheckEnd, so only the part up
                ' to CheckEnd counts.
                Dim Duration As TimeSpan = (CheckEnd - Split.StartTime)
                rv = Duration.TotalMinutes
            End If
        End If
        Return rv
    End Function

    Public Function ConvertToclPeriod(Split As ObsaTo.Core.Roster.Split, DateTime As Date) As clPeriod
        Dim StartTime As New clTime(DateTime, Split.StartTime)
        Dim EndTime As New clTime(DateTime, Split.EndTime)
        Return New clPeriod(StartTime, EndTime)
    End Function

    Public Function MoveToNewDay(Split As ObsaTo.Core.Roster.Split, FromDate As Date, ToDate As Date) As ObsaTo.Core.Roster.Split
        Dim rv As ObsaTo.Core.Roster.Split = Clone(Of ObsaTo.Core.Roster.Split)(Split)
        With Split
            ' The short-date round trip drops the time of day, so the offsets count calendar days.
            ' A split from 22:00 to 06:00 next day gives offsets 0 and 1, which keeps it overnight
            ' on ToDate.
            Dim StartDayOffset As Integer = (CDate(.StartTime.ToShortDateString()) - CDate(FromDate.ToShortDateString())).TotalDays
            Dim NewStartDate As Date = ToDate.AddDays(StartDayOffset)
            Dim EndDayOffset As Integer = (CDate(.EndTime.ToShortDateString()) - CDate(FromDate.ToShortDateString())).TotalDays
            Dim NewEndDate As Date = ToDate.AddDays(EndDayOffset)
            ' Milliseconds are not carried over.
            rv.StartTime = New Date(NewStartDate.Year, NewStartDate.Month, NewStartDate.Day, .StartTime.Hour, .StartTime.Minute, .StartTime.Second)
            rv.EndTime = New Date(NewEndDate.Year, NewEndDate.Month, NewEndDate.Day, .EndTime.Hour, .EndTime.Minute, .EndTime.Second)
        End With
        Return rv
    End Function

End Module
End Namespace
