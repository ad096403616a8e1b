' Helpers of the award interpreter that share out a pay spread's minutes over a fortnight and
' across departments, adjust collated timesheet rows against each pay group's rounding, minimum
' and maximum hours, and rate every split of a collated row. All day indexes run 0 to 13 from the
' Monday date, and the first seven days alone are used when weekend or islands overtime narrows
' the range to one week. ApplyShiftSplits makes the per-day changes itself and hands per-week and
' per-pay limits to AdjustMinimumHours and AdjustMaximumHours. All of these read the pay group
' settings from _timesheet.PayGroups.Columns and write through the first split of a shift's
' TSColumns. ProcessCollatedRow rates each split with SetWeeklyShiftRate before it calls
' ApplyAdjustmentRates.
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0
Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0
    Partial Public Class Interpreter
        ''' <summary>
        ''' Returns one DepartmentSpread per department label, holding the amount for each of the 14
        ''' days. The input is first shared over days, in proportion to the pay spread's own daily
        ''' minutes or evenly. Each day's share is then split over departments by GetAllDeptMins.
        ''' With no pay spread, a single unlabelled row gets the even daily shares.
        ''' </summary>
        Private Function SpreadMinutesByDepartment(ByVal PaySpread As modAPIAwardPaySpreadv2_0.PaySpread.Row, ByVal MinutesToCalculate As Single, ByVal IsOverTimeWeekend As Boolean, ByVal IsOverTime As Boolean, ByVal Roles As List(Of String), ByVal allOTpaygroups As List(Of String), ByVal IsOvertimeIslands As Boolean) As List(Of DepartmentSpread)
            ' The input is multiplied by 60 into the working total, and MinutesPerDay has 14
            ' slots, indexes 0 to 13.
            Dim MinutesRemaining As Single = MinutesToCalculate * 60.0
            Dim MinutesPerDay(13) As Single
            ' Weekend overtime outside islands doubles the total to share out.
            If IsOverTimeWeekend = True AndAlso IsOvertimeIslands = False Then
                MinutesRemaining *= 2
            End If
            Dim MinutesToUse As Single = MinutesRemaining
            ' Default number of days to spread over: 14, or 7 for islands overtime. It is used
            ' when there is no pay spread or the pay spread reports no days.
            Dim daysWorkedCount As Integer = CInt(IIf(IsOvertimeIslands = False, 14, 7))
            Dim controlled As Boolean = False
            Dim all As Boolean = False
            Dim All_Used_Roles As New List(Of String)
            If Roles IsNot Nothing Then
                All_Used_Roles.AddRange(Roles)
            End If
            ' hasRoles is taken before Roles is replaced by an empty list, so a missing role list
            ' still counts as "no roles" below.
            Dim hasRoles As Boolean = Roles IsNot Nothing
            If Roles Is Nothing Then
                Roles = New List(Of String)
            End If
            All_Used_Roles.AddRange(allOTpaygroups)
            Dim CleanedList As List(Of String) = _comodMain.Clone(Of List(Of String))(All_Used_Roles)
            If Roles IsNot Nothing Then
                For i As Integer = (CleanedList.Count - 1) To 0 Step -1
                    If Roles.Contains(CleanedList(i)) = True Then
                        CleanedList.RemoveAt(i)
                    End If
                Next
            End If

            If PaySpread IsNot Nothing Then
                ' With roles or overtime, the spread is weighted by minutes outside any role. If
                ' there are none, it falls back to minutes inside roles, and all switches the
                ' per-day lookup further down. Minutes of roles other than those given are taken
                ' off the total to share.
                If hasRoles OrElse IsOverTime = True Then
                    MinutesToUse = PaySpread.MinutesNotInARole
                    daysWorkedCount = PaySpread.DaysWithAtLeastOneSplitNotInARole
                    If MinutesToUse = 0 Then
                        all = True
                        MinutesToUse = PaySpread.MinutesInARole
                        daysWorkedCount = PaySpread.DaysInARole
                    End If
                    MinutesRemaining -= PaySpread.RoleMinutesExcept(Roles)
                Else
                    MinutesToUse = PaySpread.Minutes
                    daysWorkedCount = PaySpread.DaysWorked
                End If
                ' A pay spread with no matching days falls back to an even split over 14 or 7
                ' days, flagged by controlled.
                If daysWorkedCount = 0 Then
                    controlled = True
                    daysWorkedCount = CInt(IIf(IsOvertimeIslands = False, 14, 7))
                End If
            End If
            ' ratio scales each day's own minutes so the days add up to MinutesRemaining. For
            ' example, 600 to share over days totalling 400 minutes gives 1.5. When there is
            ' nothing to weigh by, 1 is used.
            Dim ratio As Single = 0.0
            If MinutesToUse = 0 Then
                ratio = 1.0
            Else
                ratio = (MinutesRemaining / MinutesToUse)
            End If
            Dim minutesAddedToMinutesPerDay As Single = 0.0
            Dim daysWorkedActual As Integer = 0
            ' Islands overtime looks at days 0 to 6 only, and later days stay 0.
            For dayNumber As Integer = 0 To CInt(IIf(IsOvertimeIslands = False, 13, 6))
                Dim minutesToEnter As Single = 0.0
                If PaySpread Is Nothing OrElse controlled = True Then
                    minutesToEnter = (MinutesRemaining / daysWorkedCount)
                Else
                    If all = True Then
                        minutesToEnter = (PaySpread.Days(dayNumber).MinutesInARole() * ratio)
                    Else
                        minutesToEnter = (PaySpread.Days(dayNumber).MinutesNotInARole() * ratio)
                    End If
                End If
                If minutesToEnter > 0 Then
                    ' Rounds the share to hundredths of an hour and converts back to minutes. For
                    ' example, 125 minutes is 2.0833 h, which becomes 2.08 h, or 124.8 minutes.
                    minutesToEnter = CInt(Math.Round(minutesToEnter / 60.0F, 2, MidpointRounding.AwayFromZero) * 100) / 100 * 60
                    daysWorkedActual += 1
                    ' The day that reaches the expected day count takes whatever is left of the
                    ' total rather than its rounded share, so rounding does not change the sum.
                    ' For example, 600 over 7 even days gives six days of 85.8 and a last day of
                    ' 85.2.
                    If daysWorkedActual = daysWorkedCount Then
                        MinutesPerDay(dayNumber) = Math.Round(MinutesRemaining - minutesAddedToMinutesPerDay, 2, MidpointRounding.AwayFromZero)
                        Exit For
                    Else
                        minutesAddedToMinutesPerDay += minutesToEnter
                        MinutesPerDay(dayNumber) = minutesToEnter
                    End If
                End If
            Next
            Dim rows As New List(Of DepartmentSpread)
            ' With no pay spread, the unlabelled row is created up front so rows(0) exists for
            ' every day.
            If PaySpread Is Nothing Then
                Dim row As New DepartmentSpread
                row.Label = ""
                rows.Add(row)
            End If
            ' Runs over all 14 days even for islands overtime, where days 7 to 13 carry 0.
            For c As Integer = 0 To 13
                If PaySpread Is Nothing Then
                    rows(0).Scores(c) = Math.Round(MinutesPerDay(c), 2, MidpointRounding.AwayFromZero)
                Else
                    Dim count As Integer = 0
                    ' count is read after GetAllDeptMins returns and is the divisor for each
                    ' department's share of the day.
                    Dim minutesctuals As List(Of modAPIAwardPaySpreadv2_0.PaySpread.Row.DeptMins) = PaySpread.GetAllDeptMins(c, count)
                    ' With no department breakdown, the whole day goes to rows(0). That is a new
                    ' unlabelled row only if no row exists yet; otherwise it is whichever row was
                    ' added first.
                    If count = 0 Then
                        If rows.Count = 0 Then
                            Dim row As New DepartmentSpread
                            row.Label = ""
                            rows.Add(row)
                        End If
                        rows(0).Scores(c) = Math.Round(MinutesPerDay(c), 2, MidpointRounding.AwayFromZero)
                    Else
                        For minctual As Integer = 0 To (minutesctuals.Count - 1)
                            Dim foundrow As Boolean = False
                            For r As Integer = 0 To (rows.Count - 1)
                                ' Rows are matched by department label, so a department seen on
                                ' several days keeps one row with a score per day.
                                If rows(r).Label = minutesctuals(minctual).Department Then
                                    foundrow = True
                                    If count > 0 Then
                                        ' A department's score is its Minutes divided by count,
                                        ' times the day's amount. For example, 30 of 120 on a
                                        ' 480-minute day gives 120.
                                        rows(r).Scores(c) = Math.Round(CSng(minutesctuals(minctual).Minutes / count) * MinutesPerDay(c), 2, MidpointRounding.AwayFromZero)
                                    End If
                                    Exit For
                                End If
                            Next
                            ' A department not yet in the list gets a new row with this day's
                            ' score; its other days start at whatever DepartmentSpread holds by
                            ' default.
                            If foundrow = False AndAlso count > 0 Then
                                Dim row As New DepartmentSpread
                                row.Label = minutesctuals(minctual).Department
                                row.Scores(c) = Math.Round(CSng(minutesctuals(minctual).Minutes / count) * MinutesPerDay(c), 2, MidpointRounding.AwayFromZero)
                                rows.Add(row)
                            End If
                        Next
                    End If
                End If
            Next
            Return rows
        End Function
        ''' <summary>
        ''' Adjusts the row's pay group minutes in a fixed order: round-up first, then per pay group
        ''' the minimum and then the maximum. A day rounded up can therefore still be cut back by a
        ''' maximum, and rounded minutes count toward weekly or per-pay totals. Changes go into the
        ''' first split of the affected shift, and a split is created when the shift has none.
        ''' </summary>
        Private Sub ApplyShiftSplits(ByRef row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal MondayDate As Date, ByVal RoleName As String, ByVal IsOverTimeWeekend As Boolean)
            ' round the minutes of each day up to the next full hour for pay groups that round up
            For roundGroupIndex As Integer = 0 To (_timesheet.PayGroups.Columns.Count - 1)
                If _timesheet.PayGroups.Columns(roundGroupIndex).RoundUp Then
                    ' Weekend overtime limits rounding to the first week, days 0 to 6.
                    Dim roundLastDay As Integer = If(IsOverTimeWeekend, 6, 13)
                    For roundDay As Integer = 0 To roundLastDay
                        If row.Days(roundDay).Shift IsNot Nothing Then
                            Dim roundShift As ObsaTo.Core.Timesheet.Shift = row.Days(roundDay).Shift
                            Dim dayMinutes As Integer = CInt(row.GetSplitColumnMinutes(roundGroupIndex, roundDay))
                            If dayMinutes > 0 AndAlso dayMinutes Mod 60 <> 0 Then
                                ' Tops the day up to the next whole hour. For example, 130 minutes
                                ' gives 130 mod 60 = 10, so 50 minutes are added, for 180.
                                Dim minutesToAdd As Integer = 60 - dayMinutes Mod 60
                                If roundShift.Splits.Count = 0 Then
                                    roundShift.Splits.Add(CreateSplit(MondayDate.AddDays(roundDay), RoleName))
                                End If
                                ' TSColumns store minutes multiplied by 1000, so every amount
                                ' added or removed is scaled the same way.
                                roundShift.Splits(0).TSColumns(roundGroupIndex).MinsNoSpanTimes1000 += minutesToAdd * 1000
                            End If
                            roundShift = Nothing
                        End If
                    Next
                End If
            Next
            ' apply the minimum and maximum hours of each pay group
            For OTAwPayGrpCtr As Integer = 0 To (_timesheet.PayGroups.Columns.Count - 1)
                If _timesheet.PayGroups.Columns(OTAwPayGrpCtr).MinHrs > 0 Then
                    ' A weekly minimum is checked separately for each week, and the second week is
                    ' skipped for weekend overtime.
                    If _timesheet.PayGroups.Columns(OTAwPayGrpCtr).MinIsPerWeek Then
                        AdjustMinimumHours(row, OTAwPayGrpCtr, 0, 6)
                        If IsOverTimeWeekend = False Then
                            AdjustMinimumHours(row, OTAwPayGrpCtr, 7, 13)
                        End If
                    ElseIf _timesheet.PayGroups.Columns(OTAwPayGrpCtr).MinIsPerPay Then
                        ' A per-pay minimum covers all 14 days whatever the overtime mode.
                        AdjustMinimumHours(row, OTAwPayGrpCtr, 0, 13)
                    Else
                        ' Otherwise the minimum applies per day, and only to days that already
                        ' have some minutes in this pay group.
                        Dim minLastDay As Integer = CInt(IIf(IsOverTimeWeekend = False, 13, 6))
                        For minDay As Integer = 0 To minLastDay
                            If row.Days(minDay).Shift IsNot Nothing Then
                                Dim minShift As ObsaTo.Core.Timesheet.Shift = row.Days(minDay).Shift
                                Dim DailyShiftMinutes As Single = row.GetSplitColumnMinutes(OTAwPayGrpCtr, minDay)
                                If DailyShiftMinutes > 0 AndAlso (DailyShiftMinutes / 60) < _timesheet.PayGroups.Columns(OTAwPayGrpCtr).MinHrs Then
                                    ' For example, MinHrs 3 with 150 minutes worked gives 180 -
                                    ' 150 = 30 minutes added.
                                    Dim DeficitDailyMinutes As Single = _timesheet.PayGroups.Columns(OTAwPayGrpCtr).MinHrs * 60 - DailyShiftMinutes
                                    If minShift.Splits.Count = 0 Then
                                        minShift.Splits.Add(CreateSplit(MondayDate.AddDays(minDay), RoleName))
                                    End If
                                    ' add minutes to current shift split paygroup column
                                    minShift.Splits(0).TSColumns(OTAwPayGrpCtr).MinsNoSpanTimes1000 += DeficitDailyMinutes * 1000
                                End If
                                minShift = Nothing
                            End If
                        Next
                    End If
                End If
                If _timesheet.PayGroups.Columns(OTAwPayGrpCtr).MaxHrs > 0 Then
                    ' Weekly and per-pay maximums follow the same day ranges as the minimums
                    ' above.
                    If _timesheet.PayGroups.Columns(OTAwPayGrpCtr).MaxIsPerWeek Then
                        AdjustMaximumHours(row, OTAwPayGrpCtr, 0, 6)
                        If IsOverTimeWeekend = False Then
                            AdjustMaximumHours(row, OTAwPayGrpCtr, 7, 13)
                        End If
                    ElseIf _timesheet.PayGroups.Columns(OTAwPayGrpCtr).MaxIsPerPay Then
                        AdjustMaximumHours(row, OTAwPayGrpCtr, 0, 13)
                    Else
                        Dim maxLastDay As Integer = If(IsOverTimeWeekend, 6, 13)
                        For maxDay As Integer = 0 To maxLastDay
                            If row.Days(maxDay).Shift IsNot Nothing Then
                                Dim maxShift As ObsaTo.Core.Timesheet.Shift = row.Days(maxDay).Shift
                                Dim DailyMinutes As Single = row.GetSplitColumnMinutes(OTAwPayGrpCtr, maxDay)
                                If DailyMinutes > 0 AndAlso (DailyMinutes / 60) > _timesheet.PayGroups.Columns(OTAwPayGrpCtr).MaxHrs Then
                                    ' For example, MaxHrs 8 with 540 minutes worked gives 540 -
                                    ' 480 = 60 minutes removed.
                                    Dim ExcessDailyMinutes As Single = DailyMinutes - _timesheet.PayGroups.Columns(OTAwPayGrpCtr).MaxHrs * 60
                                    If maxShift.Splits.Count = 0 Then
                                        maxShift.Splits.Add(CreateSplit(MondayDate.AddDays(maxDay), RoleName))
                                    End If
                                    ' remove minutes from current shift split paygroup column
                                    maxShift.Splits(0).TSColumns(OTAwPayGrpCtr).MinsNoSpanTimes1000 -= ExcessDailyMinutes * 1000
                                End If
                                maxShift = Nothing
                            End If
                        Next
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Sums the pay group's minutes over every split from StartDay to EndDay. If the total is
        ''' positive but below MinHrs, the whole shortfall goes onto the first split of the last day
        ''' that has positive minutes. For example, a 38-hour week with 2100 minutes worked gets 180
        ''' minutes added.
        ''' </summary>
        Private Sub AdjustMinimumHours(ByRef row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal PayGroupIndex As Integer, ByVal StartDay As Integer, ByVal EndDay As Integer)
            Dim lastWorkedDay As Integer = -1
            Dim TotalMinutes As Single = 0.0
            ' first get total minutes across all shifts and splits for the paygroup column
            For dayIndex As Integer = StartDay To EndDay
                If row.Days(dayIndex).Shift IsNot Nothing Then
                    For splitIndex As Integer = 0 To row.Days(dayIndex).Shift.Splits.Count - 1
                        Dim totalUnits As Single = 0.0
                        ' totalUnits is passed only because GetColMinutes requires it, and its
                        ' value is not used here.
                        Dim splitMinutes As Single = WelroDex.TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(row.Days(dayIndex).Shift.Splits(splitIndex), PayGroupIndex, totalUnits)
                        If splitMinutes > 0 Then
                            lastWorkedDay = dayIndex
                        End If
                        TotalMinutes += splitMinutes
                    Next
                End If
            Next
            ' A positive total means at least one split had positive minutes, so lastWorkedDay is
            ' a real day index. A pay group with no minutes in the range is left without a top-up.
            If TotalMinutes > 0 AndAlso (TotalMinutes / 60) < _timesheet.PayGroups.Columns(PayGroupIndex).MinHrs Then
                Dim DeficitMinutes As Single = _timesheet.PayGroups.Columns(PayGroupIndex).MinHrs * 60 - TotalMinutes
                row.Days(lastWorkedDay).Shift.Splits(0).TSColumns(PayGroupIndex).MinsNoSpanTimes1000 += DeficitMinutes * 1000
            End If
        End Sub
        ''' <summary>
        ''' Like AdjustMinimumHours, but takes the excess over MaxHrs off the last day with positive
        ''' minutes. For example, an 80-hour total against a 76-hour per-pay limit removes 240
        ''' minutes from that day.
        ''' </summary>
        Private Sub AdjustMaximumHours(ByRef row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal PayGroupIndex As Integer, ByVal StartDay As Integer, ByVal EndDay As Integer)
            Dim lastWorkedDay As Integer = -1
            Dim TotalMinutes As Single = 0.0
            ' first get total minutes across all shifts and splits for the paygroup column
            For dayIndex As Integer = StartDay To EndDay
                If row.Days(dayIndex).Shift IsNot Nothing Then
                    For splitIndex As Integer = 0 To row.Days(dayIndex).Shift.Splits.Count - 1
                        Dim totalUnits As Single = 0.0
                        Dim splitMinutes As Single = WelroDex.TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(row.Days(dayIndex).Shift.Splits(splitIndex), PayGroupIndex, totalUnits)
                        If splitMinutes > 0 Then
                            lastWorkedDay = dayIndex
                        End If
                        TotalMinutes += splitMinutes
                    Next
                End If
            Next
            ' There is no zero-total check here: the caller runs this only when MaxHrs > 0, so
            ' exceeding it means some split had positive minutes and lastWorkedDay is set.
            If (TotalMinutes / 60) > _timesheet.PayGroups.Columns(PayGroupIndex).MaxHrs Then
                Dim ExcessMinutes As Single = TotalMinutes - _timesheet.PayGroups.Columns(PayGroupIndex).MaxHrs * 60
                row.Days(lastWorkedDay).Shift.Splits(0).TSColumns(PayGroupIndex).MinsNoSpanTimes1000 -= ExcessMinutes * 1000
            End If
        End Sub
        ''' <summary>
        ''' Rates every split of each of the 14 days with SetWeeklyShiftRate, using the day's own
        ''' date, then applies adjustment rates for the whole row. Days with no shift or no splits
        ''' are skipped.
        ''' </summary>
        Private Sub ProcessCollatedRow(ByVal staffItem As ObsaTo.Core.StaffListItem, ByVal cg As ObsaTo.Core.Group, ByVal Adjustments As List(Of ObsaTo.Core.Timesheet.Adjustment), ByVal MondayDate As Date, ByRef row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal RoleName As String, ByVal cca As ObsaTo.Core.CustomisedAward)
            For dayCount As Integer = 0 To 13
                Dim currentDay As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow.Day = row.Days(dayCount)
                If currentDay.Shift IsNot Nothing AndAlso currentDay.Shift.Splits.Count > 0 Then
                    ' The flag passed to SetWeeklyShiftRate is True for the first split of each
                    ' day only and is reset for the next day.
                    Dim TempSplitIndex As Boolean = True
                    For splitCount As Integer = 0 To (currentDay.Shift.Splits.Count - 1)
                        SetWeeklyShiftRate(MondayDate, staffItem, cg, currentDay.Shift.Splits(splitCount), MondayDate.AddDays(dayCount), TempSplitIndex, cca)
                        TempSplitIndex = False
                    Next
                End If
                currentDay = Nothing
            Next
            ' Adjustment rates are applied only after every split of all 14 days has gone through
            ' SetWeeklyShiftRate.
            ApplyAdjustmentRates(staffItem, cg, Adjustments, MondayDate, row, RoleName, cca)
        End Sub
    End Class
End Module
End Namespace
