' Checks the form's five shift rows and five break rows against business hours and a minimum shift
' length. Each function walks rows 1 to 5, finding each row's pickers and checkbox either by name
' plus row number or through the named fields. It stops at the first row that fails, moves focus
' to a picker in that row and returns False. True means every row passed. Break times are tested
' against the business start, shift times against the business end, and shift lengths against the
' value in _comodFiles.LocOpts.
Namespace WelroDex
Partial Public Class frmTimePicker
    Inherits System.Windows.Forms.Form

    Private Function ValidateStartTimes() As Boolean
        ' The business start is put on today's date first.
        Dim bsTime As Date = GarviDex.BusinessHours.Span.StartTime.ToDate(Now, False)
        ' A start at hour 0 is put on yesterday's date instead, so it lies before any time today.
        If GarviDex.BusinessHours.Span.StartTime.Hour = 0 Then
            bsTime = GarviDex.BusinessHours.Span.StartTime.ToDate(Now.AddDays(-1), False)
        End If
        For n As Integer = 1 To 5
            ' Controls are found by name plus row number, so the form needs dtpBreaksStart1 to 5,
            ' dtpBreaksEnd1 to 5 and chkBreakNextDay1 to 5 directly on it.
            Dim bstart As DateTimePicker = Me.Controls("dtpBreaksStart" & n)
            Dim bend As DateTimePicker = Me.Controls("dtpBreaksEnd" & n)
            Dim chknext As CheckBox = Me.Controls("chkBreakNextDay" & n)
            ' A row whose start and end give the same text, date included, is skipped.
            If bstart.Value.ToString <> bend.Value.ToString Then
                ' A positive minute difference means the break starts before business start. For
                ' example, 07:30 against 08:00 gives 30, which fails unless WithinMidnightEnd
                ' holds for the time and the row's next-day flag.
                If DateDiff(DateInterval.Minute, bstart.Value, bsTime) > 0 AndAlso Not WithinMidnightEnd(bstart.Value, chknext.Checked) Then
                    bstart.Focus()
                    Return False
                End If
                ' The break end gets the same test against business start.
                If DateDiff(DateInterval.Minute, bend.Value, bsTime) > 0 AndAlso Not WithinMidnightEnd(bend.Value, chknext.Checked) Then
                    bstart.Focus()
                    Return False
                End If
            End If
        Next
        Return True
    End Function

#Region "Within..."

    Private Function ValidateStartAndEndTimes() As Boolean

        ' The business end stays on today's date, with no midnight adjustment.
        Dim be As Date = GarviDex.BusinessHours.Span.EndTime.ToDate(Now, False)

        If chkNextDay1.Checked AndAlso dtpEndTime1.Value.ToString("") = "" Then
            Return False
        End If
        If chkNextDay2.Checked AndAlso dtpEndTime2.Value.ToString("") = "" Then
            Return False
        End If
        If chkNextDay3.Checked AndAlso dtpEndTime3.Value.ToString("") = "" Then
            Return False
        End If
        If chkNextDay4.Checked AndAlso dtpEndTime4.Value.ToString("") = "" Then
            Return False
        End If
        If chkNextDay5.Checked AndAlso dtpEndTime5.Value.ToString("") = "" Then
            Return False
        End If

        Dim st1 As Date = dtpStartTime1.Value
        Dim et1 As Date = dtpEndTime1.Value

        'Check the first start and end time against the end of the day
        If WithinMidnightEnd(st1, chkNextDay1.Checked) AndAlso st1.Date <= Now.Date Then
            st1 = st1.AddDays(1)
        End If
        ' An end that passes WithinMidnightEnd always moves forward a day; one that passes only
        ' GreaterThanMidnightEnd moves only while its date is today or earlier.
        If WithinMidnightEnd(et1, chkNextDay1.Checked) Then
            et1 = et1.AddDays(1)
        ElseIf GreaterThanMidnightEnd(et1, chkNextDay1.Checked) AndAlso et1.Date <= Now.Date Then
            et1 = et1.AddDays(1)
        End If
        ' A negative difference means the time falls after the business end. For example, 17:30
        ' against 17:00 gives -30 and the row fails.
        If DateDiff(DateInterval.Minute, st1, be) < 0 OrElse DateDiff(DateInterval.Minute, et1, be) < 0 Then
            dtpStartTime1.Focus()
            Return False
        End If

        ' Rows 2 to 5 repeat row 1's adjustment and test, each with its own pickers and checkbox.
        Dim st2 As Date = dtpStartTime2.Value
        Dim et2 As Date = dtpEndTime2.Value

        'Check the second start and end time
        If WithinMidnightEnd(st2, chkNextDay2.Checked) AndAlso st2.Date <= Now.Date Then
            st2 = st2.AddDays(1)
        End If
        If WithinMidnightEnd(et2, chkNextDay2.Checked) Then
            et2 = et2.AddDays(1)
        ElseIf GreaterThanMidnightEnd(et2, chkNextDay2.Checked) AndAlso et2.Date <= Now.Date Then
            et2 = et2.AddDays(1)
        End If
        If DateDiff(DateInterval.Minute, st2, be) < 0 OrElse DateDiff(DateInterval.Minute, et2, be) < 0 Then
            dtpStartTime2.Focus()
            Return False
        End If

        Dim st3 As Date = dtpStartTime3.Value
        Dim et3 As Date = dtpEndTime3.Value

        'Check the third start and end time
        If WithinMidnightEnd(st3, chkNextDay3.Checked) AndAlso st3.Date <= Now.Date Then
            st3 = st3.AddDays(1)
        End If
        If WithinMidnightEnd(et3, chkNextDay3.Checked) Then
            et3 = et3.AddDays(1)
        ElseIf GreaterThanMidnightEnd(et3, chkNextDay3.Checked) AndAlso et3.Date <= Now.Date Then
            et3 = et3.AddDays(1)
        End If
        If DateDiff(DateInterval.Minute, st3, be) < 0 OrElse DateDiff(DateInterval.Minute, et3, be) < 0 Then
            dtpStartTime3.Focus()
            Return False
        End If

        Dim st4 As Date = dtpStartTime4.Value
        Dim et4 As Date = dtpEndTime4.Value

        'Check the fourth start and end time
        If WithinMidnightEnd(st4, chkNextDay4.Checked) AndAlso st4.Date <= Now.Date Then
            st4 = st4.AddDays(1)
        End If
        If WithinMidnightEnd(et4, chkNextDay4.Checked) Then
            et4 = et4.AddDays(1)
        ElseIf GreaterThanMidnightEnd(et4, chkNextDay4.Checked) AndAlso et4.Date <= Now.Date Then
            et4 = et4.AddDays(1)
        End If
        If DateDiff(DateInterval.Minute, st4, be) < 0 OrElse DateDiff(DateInterval.Minute, et4, be) < 0 Then
            dtpStartTime4.Focus()
            Return False
        End If

        Dim st5 As Date = dtpStartTime5.Value
        Dim et5 As Date = dtpEndTime5.Value

        'Check the fifth start and end time
        If WithinMidnightEnd(st5, chkNextDay5.Checked) AndAlso st5.Date <= Now.Date Then
            st5 = st5.AddDays(1)
        End If
        If WithinMidnightEnd(et5, chkNextDay5.Checked) Then
            et5 = et5.AddDays(1)
        ElseIf GreaterThanMidnightEnd(et5, chkNextDay5.Checked) AndAlso et5.Date <= Now.Date Then
            et5 = et5.AddDays(1)
        End If
        If DateDiff(DateInterval.Minute, st5, be) < 0 OrElse DateDiff(DateInterval.Minute, et5, be) < 0 Then
            dtpStartTime5.Focus()
            Return False
        End If

        ' Reached only when all five rows pass.
        Return True
    End Function

#End Region


    ''' <summary>
    ''' Every shift row in use (start and end differ) must last at least the minimum shift length
    ''' the rosters draw; an end marked next day, or earlier than its start, falls on the next day.
    ''' </summary>
    Private Function IsShiftLengthValid() As Boolean
        For n As Integer = 1 To 5
            Dim startPicker As DateTimePicker = CType(Me.Controls("dtpStartTime" & n), DateTimePicker)
            Dim endPicker As DateTimePicker = CType(Me.Controls("dtpEndTime" & n), DateTimePicker)
            Dim nextDay As CheckBox = CType(Me.Controls("chkNextDay" & n), CheckBox)
            If startPicker.Value.ToString <> endPicker.Value.ToString Then
                ' Only times of day are subtracted, so any date part of the pickers is ignored.
                Dim minutes As Double = (endPicker.Value.TimeOfDay - startPicker.Value.TimeOfDay).TotalMinutes
                ' 22:00 to 06:00 gives -960, plus 1440 is 480 minutes. A checked box adds the day
                ' even when the end is later, so 09:00 to 10:00 gives 1500.
                If nextDay.Checked OrElse minutes < 0 Then minutes += 24 * 60
                ' A length equal to the minimum passes; only a shorter one fails.
                If minutes < _comodFiles.LocOpts.MinShiftMinutes Then
                    startPicker.Focus()
                    Return False
                End If
            End If
        Next
        Return True
    End Function
End Class
End Namespace
