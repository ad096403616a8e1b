' Checks up to five shift rows on a time-picker form, each made of a start picker, an end picker
' and a next-day check box, and reports whether any row is out of order. Each row with distinct
' start and end values is first turned into two comparable DateTime values on the current date.
' Days are then added or subtracted according to the check box, the midnight helpers and the
' pickers' formatted text. The pairs are checked for an end before its start, then each row
' against the next for a start before the previous end on the same date; the first failure focuses
' that row's start picker and ends the method.
Namespace WelroDex
    Partial Public Class frmTimePicker
        Inherits Form

        ''' <summary>
        ''' Returns True as soon as any row or adjacent pair fails a check, after moving focus to
        ''' the failing row's start picker, and False only when every check passes, so callers must
        ''' treat True as the error result.
        ''' </summary>
        Private Function CheckTimeRangesValid() As Boolean
            ' A row whose start and end pickers show the same value never assigns its pair, so
            ' both keep the DateTime default; their minute difference is then zero and their
            ' ToString values match, which lets such a row pass both kinds of check below.
            Dim Start1 As DateTime
            Dim End1 As DateTime
            Dim Start2 As DateTime
            Dim End2 As DateTime
            Dim Start3 As DateTime
            Dim End3 As DateTime
            Dim Start4 As DateTime
            Dim End4 As DateTime
            Dim Start5 As DateTime
            Dim End5 As DateTime

            '###############################################################
            ' Day 1

            If dtpStartTime1.Value.ToString <> dtpEndTime1.Value.ToString Then
                ' The start is rebuilt on today's date from two pieces of the picker's formatted
                ' text, converted with CInt and passed as hour and minute. Seconds are forced to 0
                ' so that all later comparisons work in whole minutes.
                Start1 = New DateTime(Now.Year, Now.Month, Now.Day, CInt(dtpStartTime1.Value.ToString(StringTable.StringTable.GetMessageText(231102))), CInt(dtpStartTime1.Value.ToString(StringTable.StringTable.GetMessageText(231110))), 0)

                ' The start moves forward a day only when the next-day box is ticked and the
                ' shared helper on _comodMain also accepts the value. Otherwise the two tests
                ' below may pull it back a day instead.
                If _comodMain.WithinMidnightEnd(dtpStartTime1.Value, chkNextDay1.Checked) AndAlso chkNextDay1.Checked Then
                    Start1 = Start1.AddDays(1)
                ElseIf dtpStartTime1.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpStartTime1.Value.Hour = 12 Then
                    Start1 = Start1.AddDays(-1)
                ElseIf dtpStartTime1.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpStartTime1.Value.Hour = 0 Then
                    Start1 = Start1.AddDays(-1)
                End If

                ' The end is built exactly like the start, from the end picker's formatted hour
                ' and minute, on today's date with zero seconds.
                End1 = New DateTime(Now.Year, Now.Month, Now.Day, CInt(dtpEndTime1.Value.ToString(StringTable.StringTable.GetMessageText(231102))), CInt(dtpEndTime1.Value.ToString(StringTable.StringTable.GetMessageText(231110))), 0)

                ' Unlike the start, the end moves forward a day whenever the helper accepts it,
                ' whether or not the box is ticked; the helper still receives the box state and
                ' may use it.
                If _comodMain.WithinMidnightEnd(dtpEndTime1.Value, chkNextDay1.Checked) Then
                    End1 = End1.AddDays(1)
                ElseIf GreaterThanMidnightEnd(dtpEndTime1.Value, chkNextDay1.Checked) AndAlso chkNextDay1.Checked Then
                    End1 = End1.AddDays(1)
                ElseIf dtpEndTime1.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpEndTime1.Value.Hour = 0 AndAlso chkNextDay1.Checked Then
                    End1 = End1.AddDays(1)
                ElseIf dtpEndTime1.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpEndTime1.Value.Hour = 0 Then
                    End1 = End1.AddDays(-1)
                End If
            End If

            '###############################################################
            ' Day 2

            If dtpStartTime2.Value.ToString <> dtpEndTime2.Value.ToString Then
                ' Rows 2 to 5 repeat the row-1 rules with their own pickers and check box. A
                ' change to one row's date logic has to be copied to the other four, or the rows
                ' will be judged by different rules.
                Start2 = New DateTime(Now.Year, Now.Month, Now.Day, CInt(dtpStartTime2.Value.ToString(StringTable.StringTable.GetMessageText(231102))), CInt(dtpStartTime2.Value.ToString(StringTable.StringTable.GetMessageText(231110))), 0)

                If _comodMain.WithinMidnightEnd(dtpStartTime2.Value, chkNextDay2.Checked) AndAlso chkNextDay2.Checked Then
                    Start2 = Start2.AddDays(1)
                ElseIf dtpStartTime2.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpStartTime2.Value.Hour = 12 Then
                    Start2 = Start2.AddDays(-1)
                ElseIf dtpStartTime2.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpStartTime2.Value.Hour = 0 Then
                    Start2 = Start2.AddDays(-1)
                End If

                End2 = New DateTime(Now.Year, Now.Month, Now.Day, CInt(dtpEndTime2.Value.ToString(StringTable.StringTable.GetMessageText(231102))), CInt(dtpEndTime2.Value.ToString(StringTable.StringTable.GetMessageText(231110))), 0)

                If _comodMain.WithinMidnightEnd(dtpEndTime2.Value, chkNextDay2.Checked) Then
                    End2 = End2.AddDays(1)
                ElseIf GreaterThanMidnightEnd(dtpEndTime2.Value, chkNextDay2.Checked) AndAlso chkNextDay2.Checked Then
                    End2 = End2.AddDays(1)
                ElseIf dtpEndTime2.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpEndTime2.Value.Hour = 0 AndAlso chkNextDay2.Checked Then
                    End2 = End2.AddDays(1)
                ElseIf dtpEndTime2.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpEndTime2.Value.Hour = 0 Then
                    End2 = End2.AddDays(-1)
                End If
            End If

            '###############################################################
            ' Day 3

            If dtpStartTime3.Value.ToString <> dtpEndTime3.Value.ToString Then
                Start3 = New DateTime(Now.Year, Now.Month, Now.Day, CInt(dtpStartTime3.Value.ToString(StringTable.StringTable.GetMessageText(231102))), CInt(dtpStartTime3.Value.ToString(StringTable.StringTable.GetMessageText(231110))), 0)

                If _comodMain.WithinMidnightEnd(dtpStartTime3.Value, chkNextDay3.Checked) AndAlso chkNextDay3.Checked Then
                    Start3 = Start3.AddDays(1)
                ElseIf dtpStartTime3.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpStartTime3.Value.Hour = 12 Then
                    Start3 = Start3.AddDays(-1)
                ElseIf dtpStartTime3.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpStartTime3.Value.Hour = 0 Then
                    Start3 = Start3.AddDays(-1)
                End If

                End3 = New DateTime(Now.Year, Now.Month, Now.Day, CInt(dtpEndTime3.Value.ToString(StringTable.StringTable.GetMessageText(231102))), CInt(dtpEndTime3.Value.ToString(StringTable.StringTable.GetMessageText(231110))), 0)

                If _comodMain.WithinMidnightEnd(dtpEndTime3.Value, chkNextDay3.Checked) Then
                    End3 = End3.AddDays(1)
                ElseIf GreaterThanMidnightEnd(dtpEndTime3.Value, chkNextDay3.Checked) AndAlso chkNextDay3.Checked Then
                    End3 = End3.AddDays(1)
                ElseIf dtpEndTime3.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpEndTime3.Value.Hour = 0 AndAlso chkNextDay3.Checked Then
                    End3 = End3.AddDays(1)
                ElseIf dtpEndTime3.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpEndTime3.Value.Hour = 0 Then
                    End3 = End3.AddDays(-1)
                End If
            End If

            '###############################################################
            ' Day 4

            If dtpStartTime4.Value.ToString <> dtpEndTime4.Value.ToString Then
                Start4 = New DateTime(Now.Year, Now.Month, Now.Day, CInt(dtpStartTime4.Value.ToString(StringTable.StringTable.GetMessageText(231102))), CInt(dtpStartTime4.Value.ToString(StringTable.StringTable.GetMessageText(231110))), 0)

                If _comodMain.WithinMidnightEnd(dtpStartTime4.Value, chkNextDay4.Checked) AndAlso chkNextDay4.Checked Then
                    Start4 = Start4.AddDays(1)
                ElseIf dtpStartTime4.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpStartTime4.Value.Hour = 12 Then
                    Start4 = Start4.AddDays(-1)
                ElseIf dtpStartTime4.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpStartTime4.Value.Hour = 0 Then
                    Start4 = Start4.AddDays(-1)
                End If

                End4 = New DateTime(Now.Year, Now.Month, Now.Day, CInt(dtpEndTime4.Value.ToString(StringTable.StringTable.GetMessageText(231102))), CInt(dtpEndTime4.Value.ToString(StringTable.StringTable.GetMessageText(231110))), 0)

                If _comodMain.WithinMidnightEnd(dtpEndTime4.Value, chkNextDay4.Checked) Then
                    End4 = End4.AddDays(1)
                ElseIf GreaterThanMidnightEnd(dtpEndTime4.Value, chkNextDay4.Checked) AndAlso chkNextDay4.Checked Then
                    End4 = End4.AddDays(1)
                ElseIf dtpEndTime4.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpEndTime4.Value.Hour = 0 AndAlso chkNextDay4.Checked Then
                    End4 = End4.AddDays(1)
                ElseIf dtpEndTime4.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpEndTime4.Value.Hour = 0 Then
                    End4 = End4.AddDays(-1)
                End If
            End If

            '###############################################################
            ' Day 5

            If dtpStartTime5.Value.ToString <> dtpEndTime5.Value.ToString Then
                Start5 = New DateTime(Now.Year, Now.Month, Now.Day, CInt(dtpStartTime5.Value.ToString(StringTable.StringTable.GetMessageText(231102))), CInt(dtpStartTime5.Value.ToString(StringTable.StringTable.GetMessageText(231110))), 0)

                If _comodMain.WithinMidnightEnd(dtpStartTime5.Value, chkNextDay5.Checked) AndAlso chkNextDay5.Checked Then
                    Start5 = Start5.AddDays(1)
                ElseIf dtpStartTime5.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpStartTime5.Value.Hour = 12 Then
                    Start5 = Start5.AddDays(-1)
                ElseIf dtpStartTime5.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpStartTime5.Value.Hour = 0 Then
                    Start5 = Start5.AddDays(-1)
                End If

                End5 = New DateTime(Now.Year, Now.Month, Now.Day, CInt(dtpEndTime5.Value.ToString(StringTable.StringTable.GetMessageText(231102))), CInt(dtpEndTime5.Value.ToString(StringTable.StringTable.GetMessageText(231110))), 0)

                If _comodMain.WithinMidnightEnd(dtpEndTime5.Value, chkNextDay5.Checked) Then
                    End5 = End5.AddDays(1)
                ElseIf GreaterThanMidnightEnd(dtpEndTime5.Value, chkNextDay5.Checked) AndAlso chkNextDay5.Checked Then
                    End5 = End5.AddDays(1)
                ElseIf dtpEndTime5.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpEndTime5.Value.Hour = 0 AndAlso chkNextDay5.Checked Then
                    End5 = End5.AddDays(1)
                ElseIf dtpEndTime5.Value.ToString(StringTable.StringTable.GetMessageText(231084)) = StringTable.StringTable.GetMessageText(231118) AndAlso dtpEndTime5.Value.Hour = 0 Then
                    End5 = End5.AddDays(-1)
                End If
            End If

            '###############################################################
            ' A shift must not end before it starts

            If DateDiff(DateInterval.Minute, Start1, End1) < 0 Then
                ' Example: a start of 22:00 and an end of 02:00 left on the same date give a
                ' DateDiff of -1200 minutes and fail here. If an end branch moved the end to the
                ' next day, the difference is +240 and the row passes. Equal times give 0 and are
                ' allowed.
                dtpStartTime1.Focus()
                Return True
            End If

            ' Rows are checked strictly in order, so when several rows are bad, focus lands on the
            ' lowest-numbered one.
            If DateDiff(DateInterval.Minute, Start2, End2) < 0 Then
                dtpStartTime2.Focus()
                Return True
            End If

            If DateDiff(DateInterval.Minute, Start3, End3) < 0 Then
                dtpStartTime3.Focus()
                Return True
            End If

            If DateDiff(DateInterval.Minute, Start4, End4) < 0 Then
                dtpStartTime4.Focus()
                Return True
            End If

            ' Row 5 is checked last among the per-row tests. Any failure in an earlier row has
            ' already returned before this point.
            If DateDiff(DateInterval.Minute, Start5, End5) < 0 Then
                dtpStartTime5.Focus()
                Return True
            End If

            '###############################################################
            ' A shift must not start before the previous one has ended on the same day

            If Start1.ToString <> End1.ToString AndAlso Start2.ToString <> End2.ToString AndAlso Start2.Date = End1.Date Then
                ' The overlap test runs only when both rows hold a span with differing start and
                ' end and row 2 starts on the same calendar date as row 1 ends. A row 2 start on a
                ' later date is accepted without any minute comparison. Example: row 1 ends at
                ' 18:00 and row 2 starts at 17:30 on the same date, giving -30, so focus goes to
                ' row 2's start picker. A start equal to the previous end gives 0 and passes.
                If DateDiff(DateInterval.Minute, End1, Start2) < 0 Then
                    dtpStartTime2.Focus()
                    Return True
                End If
            End If

            ' Each pair compares a row only with the row directly before it. An empty row 2
            ' therefore skips this test and the one above, and row 3 is never compared with row 1.
            If Start2.ToString <> End2.ToString AndAlso Start3.ToString <> End3.ToString AndAlso Start3.Date = End2.Date Then
                If DateDiff(DateInterval.Minute, End2, Start3) < 0 Then
                    dtpStartTime3.Focus()
                    Return True
                End If
            End If

            ' The same-date condition relies on the day shifts applied earlier. Moving either
            ' value by a day can turn this test on or off, even when the clock times are
            ' unchanged.
            If Start3.ToString <> End3.ToString AndAlso Start4.ToString <> End4.ToString AndAlso Start4.Date = End3.Date Then
                If DateDiff(DateInterval.Minute, End3, Start4) < 0 Then
                    dtpStartTime4.Focus()
                    Return True
                End If
            End If

            ' This is the last adjacent pair. Row 5 is only compared with row 4, and there is no
            ' test that wraps back to row 1.
            If Start4.ToString <> End4.ToString AndAlso Start5.ToString <> End5.ToString AndAlso Start5.Date = End4.Date Then
                If DateDiff(DateInterval.Minute, End4, Start5) < 0 Then
                    dtpStartTime5.Focus()
                    Return True
                End If
            End If

            ' Reached only after every row and every adjacent pair has passed. This includes the
            ' case where all five rows have matching start and end values and so hold no span at
            ' all.
            Return False
        End Function

    End Class
End Namespace
