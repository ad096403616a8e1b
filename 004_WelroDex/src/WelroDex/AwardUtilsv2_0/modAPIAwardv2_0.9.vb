' Adds award-interpretation steps to the Interpreter class. It picks the pay column rule for a day
' (public holiday, Saturday, Sunday or standard) and decides whether overtime carries a rule into
' the next day. When business hours span 24 hours, it totals day-0 overtime minutes. It clears
' split role types that are on the wrong side of a public holiday. It also applies each award
' calculation to a collated timesheet row, adding scaled amounts to one column of a shift's first
' split. Column lookups all go through the shared _timesheet.PayGroups, and settings come from
' GetGarviDexSettings.
Imports ObsaTo.Core
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.GarviDexSettingsUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace WelroDex.AwardUtilsv2_0

    Partial Public Module modAPIAwardv2_0

        Partial Public Class Interpreter


            ''' <summary>
            ''' Fills Range(0) and Range(1) first, then either sets Range(2) and returns or totals
            ''' overtime minutes into HoursInOT(0) for day 0. Range needs at least three slots.
            ''' CalculateOTOnWeek is ByRef, so any clearing here is seen by the caller.
            ''' </summary>
            Private Sub AccumulateOvertimeMinutes(ByRef HoursInOT() As Integer, _
                                    ByRef CalculateOTOnWeek As Boolean, _
                                    ByRef Range() As DayAllocationState, _
                                    ByVal Allocation As Alloc, _
                                    ByRef CollatedTimesheetRow As CollatedTimesheetRow, _
                                    ByVal WeekCommencingDate As Date, _
                                    ByVal DayNumber As Integer, _
                                    ByVal DailyShift As DailyShiftList, _
                                    ByVal Splits As APIIDList(Of Timesheet.Split), _
                                    ByVal Roles As List(Of Role), _
                                    ByVal InOT As Boolean, _
                                    ByRef PHParts As List(Of List(Of Timesheet.PHPart)), _
                                    ByVal IsMonFri As Boolean, _
                                    ByVal RelativeDate As Integer)

                ' The date passed is one day before the week start, so this rule belongs to the
                ' day before RelativeDate. For example, RelativeDate 3 gives WeekCommencingDate
                ' plus 2 days.
                Range(0) = GetDayColumnRule(Allocation, WeekCommencingDate.AddDays(-1), RelativeDate, InOT)
                Range(1) = GetDayColumnRule(Allocation, WeekCommencingDate, RelativeDate, InOT)

                ' 12/08/2013 - keep wrap on and pay wrap on public holiday
                If CalculateOTOnWeek Then


                    ' Mod 7 gives days 7 to 13 of a fortnight the same keep-wrap slot as days 0 to
                    ' 6. A day marked keep-wrap turns off week-based overtime for this call.
                    If _timesheet.PayGroups.KeepWrapOnDayIndex(_comodMain.ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, DayNumber) Mod 7) = True Then
                        CalculateOTOnWeek = False
                    End If


                    ' Week-based overtime is also turned off when the pay group keeps wrap on
                    ' public holidays and this day's date falls in one of its PHParts. PHParts
                    ' must have an entry for DayNumber.
                    If _timesheet.PayGroups.KeepWrapOnPubHols = True Then
                        If IsWithinPublicHolidayPeriod(WeekCommencingDate.AddDays(DayNumber), PHParts(DayNumber)) = True Then
                            CalculateOTOnWeek = False
                        End If
                    End If
                End If

                ' Both of these paths end here, and HoursInOT is left unchanged.
                If CalculateOTOnWeek = True OrElse RelativeDate > DayNumber Then

                    Dim RelativeNextDay As Integer

                    ' The next day wraps within the period. For example, DayNumber 6 gives 0 for
                    ' Mon-Fri but 7 otherwise, and DayNumber 13 gives 0.
                    If IsMonFri Then
                        RelativeNextDay = (DayNumber + 1) Mod 7
                    Else
                        RelativeNextDay = (DayNumber + 1) Mod 14
                    End If

                    Range(2) = GetDayColumnRule(Allocation, WeekCommencingDate, RelativeNextDay, InOT)
                    Return
                End If

                ' From here on, only day 0 with splits can add minutes, and only to HoursInOT(0).
                If DayNumber <> 0 OrElse Splits Is Nothing Then
                    Return
                End If

                ' Business hours are rebuilt to minute precision, so seconds in the setting are
                ' dropped.
                Dim StartT As Time = New Time(GetGarviDexSettings().BusinessHours.Span.StartTime.Hour, GetGarviDexSettings().BusinessHours.Span.StartTime.Minute)
                Dim EndT As Time = New Time(GetGarviDexSettings().BusinessHours.Span.EndTime.Hour, GetGarviDexSettings().BusinessHours.Span.EndTime.Minute)

                ' Nothing is added unless the business-hours span is at least 24 hours and the pay
                ' group has 24-hour shifts turned on.
                If GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.BusinessHoursSpanAtLeast24Hours(StartT, EndT) Then

                    If _timesheet.PayGroups.Shifts24Hr = False Then

                        Return
                    End If

                    For i = 0 To Splits.Count - 1

                        Dim split As Timesheet.Split = Splits.Item(i)

                        If Not split.IsOT Then
                            Continue For
                        End If

                        ' A split counts by default. Only a role that is found and whose InOT
                        ' option is USE_RULES or USE_SAME_RULES_AS_WHEN_NOT_IN_OT excludes it. An
                        ' empty or unknown role still counts.
                        Dim CountInOT As Boolean = True

                        If split.Role <> "" Then

                            Dim RoleIndex As Integer = IndexOfRole(Roles, split.Role)

                            If RoleIndex <> -1 Then
                                If Roles(RoleIndex).InOT = RoleOTOption.USE_RULES OrElse Roles(RoleIndex).InOT = RoleOTOption.USE_SAME_RULES_AS_WHEN_NOT_IN_OT Then
                                    CountInOT = False
                                End If
                            End If
                        End If

                        If CountInOT = False Then
                            Continue For
                        End If

                        ' Splits are skipped when the previous-day rule is locked under a per-week
                        ' allocation, or when its criteria are enabled under a per-pay allocation.
                        If Range(0).IsLocked AndAlso Allocation.PerWeek Then
                            Continue For
                        End If

                        If Range(0).CritEnabled AndAlso Allocation.PerPay Then
                            Continue For
                        End If

                        ' The split keeps its own times only if the previous-day column is visible
                        ' and the split starts more than 24 hours after the day before the week
                        ' start. Otherwise it is moved back a day. For example, a 02:00 start on
                        ' the first day is 1560 minutes in, so it is kept when visible.
                        Dim offsetMinutes As Integer = If(Range(0).IsVisible = True AndAlso (split.StartTime - WeekCommencingDate.AddDays(-1)).TotalMinutes > 24 * 60, 0, -24 * 60)
                        ' The whole split duration is added when day 0 has a shift spanning the
                        ' adjusted times. The Double minutes are rounded on assignment to the
                        ' Integer slot.
                        If DailyShift.Days(0).ShiftSpanning(split.StartTime.AddMinutes(offsetMinutes), split.EndTime.AddMinutes(offsetMinutes)) <> -1 AndAlso split.IsOT Then
                            HoursInOT(0) += (split.EndTime - split.StartTime).TotalMinutes
                        End If


                    Next

                End If

            End Sub

            ''' <summary>
            ''' Public holiday comes first, but only while InOT is set. Then Saturday and Sunday are
            ''' judged by the date WeekCommencingDate plus DayNumber, and the standard rule is the
            ''' fallback. Only the standard rule carries PerPay and PerWeek. For example, a Saturday
            ''' week start with DayNumber 1 is a Sunday, so it uses the Sun rule if that rule is in
            ''' use.
            ''' </summary>
            Private Function GetDayColumnRule(ByVal Allocation As Alloc, ByVal WeekCommencingDate As Date, ByVal DayNumber As Integer, ByVal InOT As Boolean) As DayAllocationState

                Dim Rule As DayAllocationState

                If InOT AndAlso Allocation.PH.Use Then
                    Rule = New DayAllocationState(Allocation.PH)
                ElseIf Weekday(WeekCommencingDate.AddDays(DayNumber), FirstDayOfWeek.Sunday) = vbSaturday AndAlso Allocation.Sat.Use Then
                    Rule = New DayAllocationState(Allocation.Sat)
                ElseIf Weekday(WeekCommencingDate.AddDays(DayNumber), FirstDayOfWeek.Sunday) = vbSunday AndAlso Allocation.Sun.Use Then
                    Rule = New DayAllocationState(Allocation.Sun)
                Else
                    Rule = New DayAllocationState(Allocation.Standard, Allocation.PerPay, Allocation.PerWeek)
                End If

                ' The column names are turned into positions in the pay group's columns. Order is
                ' set only when an after-minutes threshold exists, and keeps its constructed value
                ' otherwise.
                Rule.ColumnIndex = IndexOfColumn(_timesheet.PayGroups, Rule.Column)
                Rule.Rank = IndexOfColumn(_timesheet.PayGroups, Rule.ColumnAfterCrit)

                If Rule.AfterMinutes <> -1 Then
                    Rule.Order = IndexOfColumn(_timesheet.PayGroups, Rule.ColumnAfterMinutes)
                End If

                Return Rule

            End Function

            ''' <summary>
            ''' Walks the 14 days of the pay-spread row and blanks RoleType on splits whose role is
            ''' unknown or does not fit the day's public-holiday status. PaySpreadRow.Days and
            ''' PHParts both need 14 entries.
            ''' </summary>
            Private Sub ClearInvalidPublicHolidayRoles(ByRef PaySpreadRow As modAPIAwardPaySpreadv2_0.PaySpread.Row, ByVal WeekCommencingDate As Date, ByVal Roles As List(Of Role), ByRef PHParts As List(Of List(Of Timesheet.PHPart)))

                For dayNumber As Integer = 0 To 13

                    Dim CurrentDate As Date = WeekCommencingDate.AddDays(dayNumber)

                    For split_index = PaySpreadRow.Days(dayNumber).Splits.Count - 1 To 0 Step -1


                        Dim split As modAPIAwardPaySpreadv2_0.PaySpread.Split = PaySpreadRow.Days(dayNumber).Splits(split_index)

                        If split.RoleType = "" Then
                            Continue For
                        End If

                        Dim RoleIndex As Integer = IndexOfRole(Roles, split.RoleType)

                        If RoleIndex = -1 Then
                            split.RoleType = ""
                            Continue For
                        End If

                        ' Roles that are neither PH-only nor not-PH apply on any day and are left
                        ' as they are.
                        If Roles(RoleIndex).ApplicPHOnly = False AndAlso Roles(RoleIndex).ApplicNotPH = False Then
                            Continue For
                        End If

                        'Is Public holiday
                        Dim IsPH As Boolean = False

                        For Each PHPart In PHParts(dayNumber)

                            ' A split counts as public holiday if a PH part strictly contains its
                            ' start, strictly contains its end, or matches it exactly. For
                            ' example, PH 00:00 to 24:00 against a split from 00:00 to 08:00
                            ' passes through the end clause.
                            If PHPart.StartDate < split.StartTime AndAlso PHPart.EndDate > split.StartTime _
                                OrElse PHPart.StartDate < split.EndTime AndAlso PHPart.EndDate > split.EndTime _
                                OrElse PHPart.StartDate = split.StartTime AndAlso PHPart.EndDate = split.EndTime Then

                                IsPH = True

                                Exit For

                            End If

                        Next

                        ' AndAlso binds tighter than OrElse. The role is cleared when the split is
                        ' on a public holiday and the role excludes holidays, or when it is
                        ' off-holiday and the role is holiday-only.
                        If IsPH AndAlso Roles(RoleIndex).ApplicNotPH OrElse IsPH = False AndAlso Roles(RoleIndex).ApplicPHOnly Then
                            split.RoleType = ""
                        End If

                        split = Nothing

                    Next

                Next

            End Sub

            ''' <summary>
            ''' Runs the award's calculations in list order, and each one writes into the pay column
            ''' its Col resolves to. A calculation whose column is not in the pay group is skipped.
            ''' Each listed case ends with Continue For, so AddColumnSpans handles only the types
            ''' that none of the cases match.
            ''' </summary>
            Private Sub ApplyCalculations(ByVal ParentForm As Form, ByVal Staff As StaffListItem, ByRef CollatedTimesheetRow As CollatedTimesheetRow, ByVal Award As Group, ByVal PaySpreadRow As modAPIAwardPaySpreadv2_0.PaySpread.Row, ByVal FixedPayCalcRoles As List(Of String), ByVal FixedPayAwardRoles As List(Of String), ByVal _PayCodes As List(Of String), ByVal ClassIfication As String, ByVal DailyShift As DailyShiftList, ByVal WeekCommencingDate As Date, ByRef PHParts As List(Of List(Of Timesheet.PHPart)), ByVal IsFortNightly As Boolean, ByVal IsMonFri As Boolean)


                For i = 0 To Award.Calc.Count - 1

                    Dim Calc As Calc = Award.Calc.Item(i)
                    Dim C As Integer = IndexOfColumn(_timesheet.PayGroups, Calc.Col)

                    If C = -1 Then
                        Continue For
                    End If

                    Select Case Calc.Type

                        ' Figure and Figure2 act as the lower bound and the exclusive upper bound
                        ' on the broken-shift span, in hours.
                        Case CalcType.Add_a_unit_to_each_day_with_broken_shifts_spanning

                            ' 13/09/2011
                            AddBrokenShiftUnits(CollatedTimesheetRow, _timesheet.PayGroups, WeekCommencingDate, ClassIfication, DailyShift, C, Calc.Figure, Calc.Figure2, False, Staff, FixedPayCalcRoles, Calc.ByDay)

                            Continue For

                        ' The same bounds are applied here to the break between broken shifts
                        ' instead of the span.
                        Case CalcType.Add_a_unit_to_each_day_where_break_between_broken_shifts_is

                            ' 13/09/2011
                            AddBrokenShiftUnits(CollatedTimesheetRow, _timesheet.PayGroups, WeekCommencingDate, ClassIfication, DailyShift, C, Calc.Figure, Calc.Figure2, True, Staff, FixedPayCalcRoles, Calc.ByDay)

                            Continue For

                        Case CalcType.Add_this_to_each_day_worked, CalcType.Add_this_to_each_week_worked, CalcType.Add_this_to_each_fortnight_worked, CalcType.Add_a_unit_to_each_day_worked_over_this_many_hours_straight, CalcType.Add_this_to_each_day_worked_over_this_many_hours_straight, CalcType.Add_this_to_each_public_holiday_worked, CalcType.Add_this_to_each_day_worked_over_this_many_hours_with_no_break_in_day, CalcType.Add_this_to_each_public_holiday_not_worked, CalcType.Add_this_to_each_day_worked_over_this_many_hours, CalcType.Add_this_for_each_split_worked, CalcType.Add_this_to_each_day_where_overtime_hours_are_more_than, CalcType.Add_this_to_each_day_worked_over_this_many_non_overtime_hours, CalcType.Add_this_to_each_day_worked_over_this_many_hours_not_in_a_role, CalcType.Add_this_to_each_day_with_any_hours, CalcType.Add_this_to_each_week_with_any_hours, CalcType.Add_this_to_each_fortnight_with_any_hours

                            ' These per-day, per-week, per-fortnight and public-holiday additions
                            ' are applied from the collated row's own figures.
                            ApplyCalcToCollatedRow(CollatedTimesheetRow, WeekCommencingDate, Award, FixedPayCalcRoles, ClassIfication, Calc, C, PHParts, IsMonFri, Staff)


                            Continue For

                        Case CalcType.Fixed_each_day_plus_roles_at, CalcType.Fixed_each_week_plus_roles_at, CalcType.Fixed_each_fortnight_plus_roles_at, CalcType.Fixed_each_day_at_an_amount_specified_per_employee_less_roles, CalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles, CalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles, CalcType.Fixed_each_day_at_an_amount_specified_per_employee_plus_roles, CalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles, CalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles, CalcType.Fixed_each_day_less_roles_at, CalcType.Fixed_each_week_less_roles_at, CalcType.Fixed_each_fortnight_less_roles_at, CalcType.Salaried_weekly, CalcType.Salaried_fortnightly

                            ' Fixed and salaried calculations also need the pay-spread row, the
                            ' pay codes and the fortnightly flag.
                            ApplyCalcToRow(WeekCommencingDate, Staff, CollatedTimesheetRow, Award, PaySpreadRow, FixedPayCalcRoles, _PayCodes, ClassIfication, Calc, C, IsFortNightly, IsMonFri)

                            Continue For

                        Case CalcType.Set_to_be_all_hours_including_overtime_with_a_maximum_and_multipled_by_base_rate

                            ' Adds up all minutes, including overtime, for days 0 to 6 (Mon-Fri)
                            ' or 0 to 13, and caps the total at Figure hours. For example, Figure
                            ' 38 caps it at 2280; days of 1200 and 1300 minutes reach 2500, so the
                            ' total is cut to 2280 and the loop stops.
                            Dim TotalMins As Integer = 0

                            For day = 0 To If(IsMonFri, 6, 13)

                                TotalMins += CollatedTimesheetRow.Days(day).TotalMinutes(FixedPayAwardRoles, True)

                                If TotalMins >= Calc.Figure * 60 Then

                                    TotalMins = Calc.Figure * 60

                                    Exit For
                                End If

                            Next

                            ' The whole amount goes on the last day of the period. A shift is
                            ' created if needed, and an empty split is added so that index 0
                            ' exists.
                            Dim s As Timesheet.Shift = GetOrCreateShift(CollatedTimesheetRow, WeekCommencingDate, If(IsMonFri, 6, 13), Staff)

                            If s.Splits.Count = 0 Then
                                s.Splits.Add(CreateSplit(WeekCommencingDate.AddDays(If(IsMonFri, 6, 13)), ClassIfication))
                            End If

                            ' The amount is base rate times minutes times Figure2, scaled by 1000.
                            ' For example, rate 25, 2280 minutes and Figure2 1.5 give 85,500,000.
                            s.Splits(0).TSColumns(C).MinsNoSpanTimes1000 += GetBaseHourlyRate(Staff, WeekCommencingDate, GetPayLevels(), GetGarviDexSettings(), GetQualifications(), True, "") * TotalMins * Calc.Figure2 * 1000

                            Continue For

                        Case CalcType.Set_to_be_flagged_hours_with_a_maximum_and_multipled_by_base_rate
                            ' 09/08/2012

                            ' 04/06/2014 - Modified

                            If Calc.FlagColIndex = -1 Then
                                ' Return stops here, so every calculation after this one in the
                                ' award is also skipped for this row.
                                MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, "Column """ & NameOrAlias(_timesheet.PayGroups.Columns(C)) & """ is set to be hours flagged with a maximum, however there isn't any columns with flags.", MsgBoxStyle.OkOnly, Nothing)
                                Return
                            End If


                            ' A single running total for the whole period, capped at Figure hours.
                            ' Each amount is charged at the base rate times Figure2.
                            Dim Total As Integer = 0

                            'New method - 29/04/2014

                            Dim BaseRate As Single = GetBaseHourlyRate(Staff, WeekCommencingDate, GetPayLevels(), GetGarviDexSettings(), GetQualifications(), True, "")

                            For day = 0 To If(IsMonFri, 6, 13)

                                ' Once the cap is reached, later days are passed over.
                                If Total >= Calc.Figure * 60 Then
                                    Continue For
                                End If

                                For column = 0 To _timesheet.PayGroups.Columns.Count - 1

                                    ' A column whose Flags list is too short to hold FlagColIndex
                                    ' is treated as unflagged.
                                    If Calc.FlagColIndex >= _timesheet.PayGroups.Columns(column).Flags.Count Then
                                        Continue For
                                    End If

                                    If _timesheet.PayGroups.Columns(column).Flags(Calc.FlagColIndex) = False Then Continue For

                                    Dim ValToAddToTotal As Integer = CInt(CollatedTimesheetRow.Days(day)(column))


                                    ' Only the part that reaches the cap is added, and the column
                                    ' loop then ends. For example, Figure 10 caps at 600; with 540
                                    ' already counted and 120 flagged, 60 minutes' worth is added
                                    ' and Total becomes 600.
                                    If Total + ValToAddToTotal >= Calc.Figure * 60 Then

                                        Dim s As Timesheet.Shift = GetOrCreateShift(CollatedTimesheetRow, WeekCommencingDate, day, Staff)

                                        If s.Splits.Count = 0 Then
                                            s.Splits.Add(CreateSplit(WeekCommencingDate.AddDays(day), ClassIfication))
                                        End If

                                        s.Splits(0).TSColumns(C).MinsNoSpanTimes1000 += BaseRate * (Calc.Figure * 60 - Total) * Calc.Figure2 * 1000

                                        Total = CInt(Calc.Figure * 60)
                                        Exit For
                                    ElseIf ValToAddToTotal Then
                                        Total += ValToAddToTotal

                                        Dim s As Timesheet.Shift = GetOrCreateShift(CollatedTimesheetRow, WeekCommencingDate, day, Staff)

                                        If s.Splits.Count = 0 Then
                                            s.Splits.Add(CreateSplit(WeekCommencingDate.AddDays(day), ClassIfication))
                                        End If

                                        s.Splits(0).TSColumns(C).MinsNoSpanTimes1000 += BaseRate * ValToAddToTotal * Calc.Figure2 * 1000
                                    End If

                                Next

                            Next


                            Continue For

                        Case CalcType.Set_to_be_flagged_hours_with_a_maximum

                            ' Same flagged-hours cap as above, but it stores plain minutes scaled
                            ' by 1000 instead of a rate-based amount.
                            Dim Total As Integer = 0

                            For day = 0 To If(IsMonFri, 6, 13)

                                If Total >= Calc.Figure * 60 Then
                                    Continue For
                                End If

                                For column = 0 To _timesheet.PayGroups.Columns.Count - 1

                                    If Calc.FlagColIndex >= _timesheet.PayGroups.Columns(column).Flags.Count Then
                                        Continue For
                                    End If

                                    If _timesheet.PayGroups.Columns(column).Flags(Calc.FlagColIndex) = False Then Continue For

                                    Dim ValToAddToTotal As Integer = CInt(CollatedTimesheetRow.Days(day)(column))


                                    If Total + ValToAddToTotal >= Calc.Figure * 60 Then

                                        Dim s As Timesheet.Shift = GetOrCreateShift(CollatedTimesheetRow, WeekCommencingDate, day, Staff)

                                        If s.Splits.Count = 0 Then
                                            s.Splits.Add(CreateSplit(WeekCommencingDate.AddDays(day), ClassIfication))
                                        End If

                                        ' Only the minutes left below the cap are written. After
                                        ' this, Total equals the cap and the rest of the period is
                                        ' skipped.
                                        s.Splits(0).TSColumns(C).MinsNoSpanTimes1000 += ((Calc.Figure * 60) - Total) * 1000

                                        Total = CInt(Calc.Figure * 60)
                                        Exit For
                                    ElseIf ValToAddToTotal Then
                                        Total += ValToAddToTotal

                                        Dim s As Timesheet.Shift = GetOrCreateShift(CollatedTimesheetRow, WeekCommencingDate, day, Staff)

                                        If s.Splits.Count = 0 Then
                                            s.Splits.Add(CreateSplit(WeekCommencingDate.AddDays(day), ClassIfication))
                                        End If

                                        s.Splits(0).TSColumns(C).MinsNoSpanTimes1000 += CInt(ValToAddToTotal * 1000)
                                    End If

                                Next

                            Next

                            Continue For

                        Case CalcType.Set_to_be_flagged_hours_with_a_maximum_per_day


                            ' Total restarts every day, so each day is capped on its own at Figure
                            ' hours and one busy day does not reduce another.
                            For day = 0 To If(IsMonFri, 6, 13)

                                Dim Total As Integer = 0

                                For column = 0 To _timesheet.PayGroups.Columns.Count - 1

                                    If Calc.FlagColIndex >= _timesheet.PayGroups.Columns(column).Flags.Count Then
                                        Continue For
                                    End If

                                    If _timesheet.PayGroups.Columns(column).Flags(Calc.FlagColIndex) = False Then Continue For


                                    Dim ValToAddToTotal As Integer = CInt(CollatedTimesheetRow.Days(day)(column))


                                    If Total + ValToAddToTotal >= Calc.Figure * 60 Then

                                        Dim s As Timesheet.Shift = GetOrCreateShift(CollatedTimesheetRow, WeekCommencingDate, day, Staff)

                                        If s.Splits.Count = 0 Then
                                            s.Splits.Add(CreateSplit(WeekCommencingDate.AddDays(day), ClassIfication))
                                        End If

                                        ' Exit For leaves only the column loop, so the next day is
                                        ' still processed.
                                        s.Splits(0).TSColumns(C).MinsNoSpanTimes1000 += ((Calc.Figure * 60) - Total) * 1000

                                        Exit For
                                    ElseIf ValToAddToTotal Then
                                        Total += ValToAddToTotal

                                        Dim s As Timesheet.Shift = GetOrCreateShift(CollatedTimesheetRow, WeekCommencingDate, day, Staff)

                                        If s.Splits.Count = 0 Then
                                            s.Splits.Add(CreateSplit(WeekCommencingDate.AddDays(day), ClassIfication))
                                        End If

                                        s.Splits(0).TSColumns(C).MinsNoSpanTimes1000 += CInt(ValToAddToTotal * 1000)
                                    End If

                                Next

                            Next

                            Continue For

                    End Select

                    ' Reached only by calculation types that no case above handled.
                    AddColumnSpans(CollatedTimesheetRow, Award, FixedPayCalcRoles, ClassIfication, Calc, C)


                Next

            End Sub

            ''' <summary>
            ''' Returns a zero-length split at midnight of the given date, with Department set to
            ''' the string passed in. Callers pass the classification.
            ''' </summary>
            Private Function CreateSplit(ByVal SplitDate As Date, ByVal Department As String) As Timesheet.Split

                Return New Timesheet.Split() With {.StartTime = SplitDate.Date, .EndTime = SplitDate.Date, .Department = Department}

            End Function

            ''' <summary>
            ''' Adds 60000 (60 in the ×1000 scale) to column C for each of the 14 days whose
            ''' broken-shift break (when ByBreak) or span (otherwise) falls at or above Minimum and
            ''' below Maximum, measured in hours.
            ''' </summary>
            Private Sub AddBrokenShiftUnits(ByRef CollatedTimesheetRow As CollatedTimesheetRow, ByVal PayGroups As PayGroup, ByVal WeekCommencingDate As Date, ByVal ClassIfication As String, ByVal DailyShift As DailyShiftList, ByVal C As Integer, ByVal Minimum As Single, ByVal Maximum As Single, ByVal ByBreak As Boolean, ByVal Staff As StaffListItem, ByVal Roles As List(Of String), ByVal ByDay As Boolean)

                If ByBreak Then

                    For day = 0 To 13

                        Dim BreakHours As Single = 0

                        ' The pay group's 24-hour shift setting chooses which break measure is
                        ' used.
                        If PayGroups.Shifts24Hr Then
                            BreakHours = CSng(DailyShift.Days(day).BrokenShiftBreakMinutes24Hour(GetGarviDexSettings(), Roles, ByDay) / 60)
                        Else
                            BreakHours = CSng(DailyShift.Days(day).BrokenShiftBreakMinutes(GetGarviDexSettings(), Roles, ByDay) / 60)
                        End If

                        ' The break path writes only to days that already have a shift and never
                        ' creates one, unlike the span path below.
                        If BreakHours >= Minimum AndAlso BreakHours < Maximum AndAlso CollatedTimesheetRow.Days(day).Shift IsNot Nothing Then

                            Dim s As Timesheet.Shift = CollatedTimesheetRow.Days(day).Shift

                            If s.Splits.Count = 0 Then
                                s.Splits.Add(CreateSplit(WeekCommencingDate.AddDays(day), ClassIfication))
                            End If

                            s.Splits(0).TSColumns(C).MinsNoSpanTimes1000 += 60000L

                        End If

                    Next

                    Return

                End If

                For day = 0 To 13

                    ' A day counts as a broken shift only when it has more than one shift entry.
                    If DailyShift.Days(day).Count > 1 Then

                        ' The span runs from the first entry's start to the last entry's end. For
                        ' example, 07:00 to 19:00 is 12 hours, which qualifies when Minimum is 10
                        ' and Maximum is 14.
                        Dim SpanHours As Single = CSng((DailyShift.Days(day)(DailyShift.Days(day).Count - 1).EntireShift.EndTime - DailyShift.Days(day)(0).EntireShift.StartTime).TotalMinutes / 60)

                        If SpanHours >= Minimum AndAlso SpanHours < Maximum Then

                            Dim s As Timesheet.Shift = GetOrCreateShift(CollatedTimesheetRow, WeekCommencingDate, day, Staff)

                            If s.Splits.Count = 0 Then
                                s.Splits.Add(CreateSplit(WeekCommencingDate.AddDays(day), ClassIfication))
                            End If

                            s.Splits(0).TSColumns(C).MinsNoSpanTimes1000 += 60000L

                        End If

                    End If

                Next

            End Sub

            ''' <summary>
            ''' A positive bucket for the day increases Head and this column's HeadCount by 1 and
            ''' records the day as Tail, both overall and for the column. RangeBounds and Offset
            ''' always get the bucket added, even when it is zero or negative. For example, bucket
            ''' 90 on day 4 adds 1 to Head, sets Tail to 4 and adds 90 to both sums.
            ''' </summary>
            Private Sub UpdateCounters(ByRef Allocation As PeriodAllocation, ByVal DayIndex As Integer, ByVal ColumnIndex As Integer)

                If Allocation.DayBuckets(DayIndex) > 0 Then
                    Allocation.Head += 1
                    Allocation.Tail = DayIndex
                    Allocation.HeadCounts(ColumnIndex) += 1
                    Allocation.TailCounts(ColumnIndex) = DayIndex
                End If

                Allocation.RangeBounds(ColumnIndex) += Allocation.DayBuckets(DayIndex)
                Allocation.Offset += Allocation.DayBuckets(DayIndex)

            End Sub

        End Class

    End Module

End Namespace
