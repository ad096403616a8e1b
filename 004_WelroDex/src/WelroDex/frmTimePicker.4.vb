' Validates the working-hours pickers on the form by walking five start and end pairs and
' rejecting the first day whose shift is shorter than the configured minimum length.
Namespace WelroDex

Partial Public Class frmTimePicker
    Inherits System.Windows.Forms.Form

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Description:   Check that each changed shift of days 1 to 5 lasts at least the minimum shift length
    'Parameters:    None
    'Returns:       True if OK
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function CheckSunFriEndIsAfterStartTime() As Boolean
        Dim InstanceDate As DateTime
        For lWHCnt As Integer = 1 To 5
            InstanceDate = DirectCast(MyBase.Controls("startDTP" & lWHCnt), DateTimePicker).Value
            ' The start value is kept as text because InstanceDate is reused for the end picker on
            ' the next line.
            Dim StartText As String = InstanceDate.ToString
            InstanceDate = DirectCast(MyBase.Controls("endDTP" & lWHCnt), DateTimePicker).Value
            ' A day whose start and end show the same text is skipped as unset.
            If StartText <> InstanceDate.ToString Then
                ' Math.Abs ignores order, so 17:00 to 08:00 counts as 540 minutes; with a
                ' 60-minute minimum, 08:00 to 08:30 fails.
                If Math.Abs(DateDiff(DateInterval.Minute, DirectCast(MyBase.Controls("startDTP" & lWHCnt), DateTimePicker).Value,
                   DirectCast(MyBase.Controls("endDTP" & lWHCnt), DateTimePicker).Value, FirstDayOfWeek.Sunday,
                   FirstWeekOfYear.Jan1)) < _comodFiles.LocOpts.MinShiftMinutes Then
                    ' Focusing the failing start picker points the user at it, and later days are
                    ' not checked.
                    DirectCast(MyBase.Controls("startDTP" & lWHCnt), DateTimePicker).Focus()
                    Return False
                End If
            End If
        Next
        Return True
    End Function

End Class
End Namespace
