' Rounds clock times to a configured minute step, then limits how far rounding may move them from
' the actual time. AutoAdjustClockTime rounds the time and passes it ByRef to an
' AutoAdjustPreviousNextEntry overload. That overload steps the time back toward the real time
' when rounding exceeds the clock-in, clock-out or break tolerance. The site-settings variants do
' the same stepping with an explicit step size.
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetFillv2_0
#Region "Timesheet"
#Region "Transformation API v0_8"

#End Region

#End Region

#Region "Roster"
    ''' <summary>
    ''' Pairs one shift with its clock entries keyed by time; SortedList keeps keys ascending and
    ''' rejects a duplicate time.
    ''' </summary>
    Private Class ShiftEntryIndex
        Public CurrentShift As Roster.Shift
        Public EntriesByTime As SortedList(Of Date, ClockTimes.Entry)
        Public CurrentEntry As ClockTimes.Entry
        Public Sub New()
            EntriesByTime = New SortedList(Of Date, ClockTimes.Entry)
        End Sub
    End Class
#End Region

#Region "Fill"
    Private Function AutoAdjustClockTime(ByVal ClockTime As Date, ByVal bIsClockIn As Boolean, ByVal bIsBreak As Boolean, ByVal UserSettings As UserSettings) As Date
        'get the new time
        Dim NewTime As Date = ClockTime
        ' Remainder uses the minute of the hour only, so seconds are kept and rounding lands on
        ' step multiples within the hour.
        Dim MinuteRemainder As Single = NewTime.Minute Mod UserSettings.AutoAdjustMins
        Dim X As Single = MinuteRemainder
        If X <> 0 Then
            ' With a 15-minute step, minute 7 gives remainder 7, below 7.5, and rounds down to
            ' :00; minute 8 rounds up by 7 to :15.
            If X < CSng(UserSettings.AutoAdjustMins / 2) Then
                'less than half
                NewTime = NewTime.AddMinutes(-MinuteRemainder)
            Else
                NewTime = NewTime.AddMinutes(UserSettings.AutoAdjustMins - MinuteRemainder)
            End If
        End If

        ' Clock-ins get the overload that undoes over-early rounding; other times get the one that
        ' undoes over-late rounding, using the break tolerance when bIsBreak.
        If bIsClockIn = True Then
            AutoAdjustPreviousNextEntry(ClockTime, NewTime, UserSettings)
        Else
            AutoAdjustPreviousNextEntry(ClockTime, NewTime, bIsBreak, UserSettings)
        End If
        Return NewTime
    End Function

    Private Sub AutoAdjustPreviousNextEntry(ByVal CurrentDate As Date, ByRef ShiftSWTtime As Date, ByVal UserSettings As UserSettings)
        ' Positive when rounding moved the clock-in earlier. With step 15 and tolerance 5, 9:07
        ' rounds to 9:00; 7 exceeds 5, so the loop steps forward to 9:15.
        Dim Diff As TimeSpan = CurrentDate - ShiftSWTtime
        'check if tolerance will kick in
        If CInt(Diff.TotalMinutes) <= UserSettings.Time.DefaultPays.ClockInToler Then Exit Sub
        Do Until ShiftSWTtime >= CurrentDate
            ShiftSWTtime = ShiftSWTtime.AddMinutes(UserSettings.AutoAdjustMins)
        Loop
    End Sub

    Private Sub AutoAdjustPreviousNextSplit(ByVal ShiftEnd As Date, ByRef SplitTime As Date, ByVal iAutoAdj As Integer, ByVal bIsBreak As Boolean, clSite As clSiteSettings)
        ' Positive when SplitTime lies after ShiftEnd; beyond tolerance it is stepped back by
        ' iAutoAdj until at or before ShiftEnd.
        Dim Diff As TimeSpan = SplitTime - ShiftEnd
        Dim DiffMins As Integer = CInt(Diff.TotalMinutes)
        Dim Tolerance As Integer
        Tolerance = clSite.TCP.DefaultPays.ClockOutTolerance
        If bIsBreak = True Then Tolerance = clSite.TCP.DefaultPays.BreakTolerance
        If DiffMins <= Tolerance Then Exit Sub
        Do Until SplitTime <= ShiftEnd
            SplitTime = SplitTime.AddMinutes(0 - iAutoAdj)
        Loop
    End Sub

#End Region

#Region "Autofill"

    ''' <summary>
    ''' Same clock-in correction as the UserSettings version, but tolerance comes from site settings
    ''' and the step is passed in.
    ''' </summary>
    Private Sub AutoAdjustPreviousNextEntry(CurrentDate As Date, ByRef ShiftSWTtime As Date, ByVal iAutoAdj As Integer, Site As clSiteSettings)
        Dim Diff As TimeSpan = CurrentDate - ShiftSWTtime
        'check if tolerance will kick in
        If CInt(Diff.TotalMinutes) <= Site.TCP.DefaultPays.ClockInTolerance Then Exit Sub
        Do Until ShiftSWTtime >= CurrentDate
            ShiftSWTtime = ShiftSWTtime.AddMinutes(iAutoAdj)
        Loop
    End Sub
#End Region

#Region "Autofill v2"

    Private Sub AutoAdjustPreviousNextEntry(CurrentDate As Date, ByRef ShiftSWTtime As Date, ByVal bIsBreak As Boolean, UserSettings As UserSettings)
        ' Positive when rounding moved the time later. With step 15 and tolerance 5, 17:08 rounds
        ' to 17:15; 7 exceeds 5, so it steps back to 17:00.
        Dim Diff As TimeSpan = ShiftSWTtime - CurrentDate
        'check if tolerance will kick in
        Dim DiffMins As Integer = CInt(Diff.TotalMinutes)
        Dim Tolerance As Integer = UserSettings.Time.DefaultPays.ClockOutToler
        If bIsBreak = True Then Tolerance = UserSettings.Time.DefaultPays.BreakToler.Value
        If DiffMins <= Tolerance Then Exit Sub
        Do Until ShiftSWTtime <= CurrentDate
            ShiftSWTtime = ShiftSWTtime.AddMinutes(0 - UserSettings.AutoAdjustMins)
        Loop
    End Sub
#End Region


End Module
End Namespace
