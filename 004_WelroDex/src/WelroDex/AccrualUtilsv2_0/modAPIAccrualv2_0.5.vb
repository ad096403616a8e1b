Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.AccrualUtilsv2_0
Imports WelroDex.AccrualUtilsv2_0.modDatabaseUtils

Namespace WelroDex.AccrualUtilsv2_0
Partial Public Module modAPIAccrualv2_0


#Region " Function: GetHoursAtEndOfDay "

    ''' <summary>
    ''' The list passed in is changed for the caller: it is sorted in place, and adjustments whose
    ''' Type is 0 and whose time is not midnight have their Effective moved to 23:59:59 of the same
    ''' day.
    ''' </summary>
    Public Function GetHoursAtEndOfDay(EmpStartDateSet As Boolean, EmpStartDate As DateTime, Accrual As clGroups.clAccrual, payUse As clGroups.clPayGroup, AtDate As Date, Adjustments As List(Of clAccruals.clAdjust)) As Single
        Dim EndOfCurrentDay As New DateTime(AtDate.Year, AtDate.Month, AtDate.Day, 23, 59, 59)

        For x As Integer = 0 To Adjustments.Count - 1
            If (Adjustments.Item(x).Type = 0) Then
                ' A midnight stamp is kept so the entry sorts before everything else on that day.
                ' Any other time, such as 14:30, becomes 23:59:59 so the entry sorts after
                ' same-day entries.
                If (Not Adjustments.Item(x).Effective.ToString("HH:mm") = "00:00") Then
                    Adjustments.Item(x).Effective = New DateTime(Adjustments.Item(x).Effective.Year, Adjustments.Item(x).Effective.Month, Adjustments.Item(x).Effective.Day, 23, 59, 59)
                End If
            End If
        Next

        ' This must run after the time rewrite, because the order depends on the rewritten times.
        ' List.Sort is not stable, so entries with equal Effective may swap.
        Adjustments.Sort(Function(a1 As clAccruals.clAdjust, a2 As clAccruals.clAdjust) As Integer
                             Return a1.Effective.CompareTo(a2.Effective)
                         End Function)

        Dim RunningTotal As Single = 0

        ' The list is in date order, so the first entry after the end of AtDate stops the loop and
        ' no later entry is applied.
        For x As Integer = 0 To Adjustments.Count - 1
            Dim Adjust As clAccruals.clAdjust = Adjustments.Item(x)

            ' Check timings
            If Adjust.Effective > EndOfCurrentDay Then Exit For

            ' Process
            Select Case Adjust.Type

                Case modEnums.enmAdjustType.SET_TO_VALUE
                    ' Day or week values are used as stored. Anything else is minutes turned into
                    ' hours, so 90 becomes 1.5. Each value is rounded to RoundAccrualsToDP before
                    ' it is applied.
                    RunningTotal = RoundToDecimals(payUse.RoundAccrualsToDP, If(Adjust.IsDay OrElse Adjust.IsWeek, Adjust.Minutes, Adjust.Minutes / 60))

                Case modEnums.enmAdjustType.ADD_VALUE
                    ' Math.Abs drops the stored sign, so Type alone sets the direction. A stored
                    ' -120 or 120 adds 2 hours here and takes 2 hours in SUBTRACT_VALUE.
                    RunningTotal += RoundToDecimals(payUse.RoundAccrualsToDP, If(Adjust.IsDay OrElse Adjust.IsWeek, Math.Abs(Adjust.Minutes), Math.Abs(Adjust.Minutes) / 60))

                Case modEnums.enmAdjustType.SUBTRACT_VALUE
                    RunningTotal -= RoundToDecimals(payUse.RoundAccrualsToDP, If(Adjust.IsDay OrElse Adjust.IsWeek, Math.Abs(Adjust.Minutes), Math.Abs(Adjust.Minutes) / 60))

            End Select

            Adjust = Nothing
        Next

        ' { Modification 07-01-2015 - Prevent repeated accrual codes from breaking on lower level code because accrual date postdates END OF DAY. }
        Dim clampLatestDate As DateTime? = Nothing
        ' This is the last Effective in the whole sorted list, including entries after AtDate.
        ' Automatic periods that end on or before it are not credited. With an empty list it stays
        ' Nothing and every period counts.
        If Adjustments.Count > 0 Then clampLatestDate = Adjustments(Adjustments.Count - 1).Effective
        ' { End Modification 07-01-2015 }

        RunningTotal += CalculateLegacyAccrual(Accrual, payUse.RoundAccrualsToDP, EmpStartDateSet, EmpStartDate, clampLatestDate, AtDate)

        ' The cap applies after automatic accrual is added. A MaxMins of zero or less means no
        ' cap.
        If Accrual.MaxMins > 0 Then
            If RunningTotal > Accrual.MaxMins Then RunningTotal = Accrual.MaxMins
        End If
        Return RoundToDecimals(payUse.RoundAccrualsToDP, RunningTotal)
    End Function

    ''' <summary>
    ''' Same steps as the overload above, but IsSetTo picks replace or add. Every other adjustment
    ''' is added with its sign, so a negative entry lowers the total.
    ''' </summary>
    Public Function GetHoursAtEndOfDay(EmpStartDateSet As Boolean, EmpStartDate As DateTime, Accrual As clGroups.clAccrual, payUse As clGroups.clPayGroup, AtDate As DateTime, Adjustments As List(Of ObsaTo.Core.AccrualAdjustment)) As Single
        Dim EndOfCurrentDay As New DateTime(AtDate.Year, AtDate.Month, AtDate.Day, 23, 59, 59)

        For x As Integer = 0 To Adjustments.Count - 1
            If (Adjustments.Item(x).IsSetTo) Then
                If (Not Adjustments.Item(x).Effective.ToString("HH:mm") = "00:00") Then
                    Adjustments.Item(x).Effective = New DateTime(Adjustments.Item(x).Effective.Year, Adjustments.Item(x).Effective.Month, Adjustments.Item(x).Effective.Day, 23, 59, 59)
                End If
            End If
        Next

        Adjustments.Sort(Function(a1 As AccrualAdjustment, a2 As AccrualAdjustment) As Integer
                             Return a1.Effective.CompareTo(a2.Effective)
                         End Function)

        Dim RunningTotal As Single = 0

        For x As Integer = 0 To Adjustments.Count - 1
            Dim Adjust As AccrualAdjustment = Adjustments.Item(x)

            ' Check timings
            If Adjust.Effective > EndOfCurrentDay Then Exit For

            ' Process
            If (Adjust.IsSetTo) Then
                RunningTotal = RoundToDecimals(payUse.RoundAccrualsToDP, If(Adjust.IsDay OrElse Adjust.IsWeek, Adjust.Minutes, Adjust.Minutes / 60))
            Else
                RunningTotal += RoundToDecimals(payUse.RoundAccrualsToDP, If(Adjust.IsDay OrElse Adjust.IsWeek, Adjust.Minutes, Adjust.Minutes / 60))
            End If

            Adjust = Nothing
        Next

        ' { Modification 07-01-2015 - Prevent repeated accrual codes from breaking on lower level code because accrual date postdates END OF DAY. }
        Dim clampLatestDate As DateTime? = Nothing
        If Adjustments.Count > 0 Then clampLatestDate = Adjustments(Adjustments.Count - 1).Effective
        ' { End Modification 07-01-2015 }

        RunningTotal += CalculateLegacyAccrual(Accrual, payUse.RoundAccrualsToDP, EmpStartDateSet, EmpStartDate, clampLatestDate, AtDate)

        If Accrual.MaxMins > 0 Then
            If RunningTotal > Accrual.MaxMins Then RunningTotal = Accrual.MaxMins
        End If
        Return RoundToDecimals(payUse.RoundAccrualsToDP, RunningTotal)
    End Function

    ''' <summary>
    ''' Returns the automatic entitlement up to 23:59:59 of atDate. Hour bases are not capped here.
    ''' The two day bases apply MaxMins themselves. A basis not listed returns 0.
    ''' </summary>
    Private Function CalculateLegacyAccrual(accrual As clGroups.clAccrual, roundToDP As Integer, empStartDateSet As Boolean, empStartDate As DateTime, latestAdjustment As DateTime?, atDate As DateTime) As Single
        Dim RunningTotal As Single = 0
        Dim EndOfCurrentDay As New DateTime(atDate.Year, atDate.Month, atDate.Day, 23, 59, 59)
        ' This holds the same instant as EndOfCurrentDay.
        Dim _LastMidnightBeforeToday As New DateTime(EndOfCurrentDay.Year, EndOfCurrentDay.Month, EndOfCurrentDay.Day, 23, 59, 59)

        Select Case accrual.Basis
            Case modEnums.enmAccrualBasis.accrue_fixed_hours_per_week, modEnums.enmAccrualBasis.accrue_fixed_hours_per_fortnight
                ' { Modification 10-12-2015 - Handle Pay Methods that may not have a Start Date. }
                If Not empStartDateSet Then Return 0
                ' { End Modification 10-12-2015 }
                ' Work out if this is a Weekly or Fortnightly accrual.
                Dim _mult As Integer = If(accrual.Basis = 0, 7, 14)
                ' Periods are counted from the start date. Weekly: a start on the 1st earns its
                ' first credit when the 8th is on or before the end of atDate. Fortnightly:
                ' isOddWeek starts True, so the first pass and every second pass after it credit.
                ' With a start on the 1st, the pass starting on the 1st credits once the 15th is
                ' reached.
                Dim WeekGoing As DateTime = empStartDate.Date
                Dim isOddWeek As Boolean = True

                If WeekGoing <= _LastMidnightBeforeToday Then
                    Do While WeekGoing <= _LastMidnightBeforeToday
                        If accrual.Basis = 0 OrElse isOddWeek Then
                            ' Check the completion date for this period
                            Dim EndOfWeek As DateTime = WeekGoing.AddDays(_mult)
                            ' A period that ends on or before the latest adjustment is already
                            ' covered by that adjustment's value, so it earns nothing here.
                            If latestAdjustment IsNot Nothing AndAlso (EndOfWeek <= latestAdjustment) Then
                                ' This group has only accrued on a specific event and this event (Adjustment) has not yet occured in this period.
                                ' Adjustments must be in date order for the previous code to work!
                            Else

                                ' Only completed periods are credited. A period still running at
                                ' the end of atDate adds nothing.
                                If EndOfWeek <= _LastMidnightBeforeToday Then
                                    RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes / 60)
                                End If

                            End If
                        End If
                        WeekGoing = WeekGoing.AddDays(7)
                        isOddWeek = Not isOddWeek
                    Loop
                End If

            Case modEnums.enmAccrualBasis.top_up_hours_each_year_worked

                If empStartDateSet Then
                    Dim YearGoing As DateTime = empStartDate.Date
                    ' Credits fall on each anniversary strictly after the start date, up to the
                    ' end of atDate. With a start of 15 Jun 2020 and an atDate of 15 Jun 2022,
                    ' that is two credits. AddYears moves 29 Feb to 28 Feb, and later years then
                    ' stay on 28 Feb.
                    Do While YearGoing < _LastMidnightBeforeToday
                        YearGoing = YearGoing.AddYears(1)

                        If YearGoing > _LastMidnightBeforeToday Then
                            Exit Do
                        End If

                        ' Check the completion date for this period
                        If latestAdjustment IsNot Nothing AndAlso (YearGoing <= latestAdjustment) Then
                            ' This group has only accrued on a specific event and this event (Adjustment) has not yet occured in this period.
                            ' Adjustments must be in date order for the previous code to work!
                            Continue Do
                        End If

                        ' All set.
                        RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes / 60)
                    Loop

                End If


            Case modEnums.enmAccrualBasis.accrue_fixed_hours_per_year_worked_from_date

                If empStartDateSet Then
                    Dim YearGoing As DateTime = empStartDate.Date
                    ' nowDate and RightNow come from atDate. New DateTime throws if AccrueMonth and
                    ' AccrueDay do not form a valid date in the year of atDate.
                    Dim nowDate As New DateTime(atDate.Year, accrual.AccrueMonth, accrual.AccrueDay)
                    Dim RightNow As DateTime = atDate.Date
                    Dim thisthisYearDate As New DateTime(YearGoing.Year, accrual.AccrueMonth, accrual.AccrueDay)

                    ' If our start date is odd then sift along to our first accurual based on our Accrue Date.
                    Dim diff = DateDiff(DateInterval.Day, YearGoing, thisthisYearDate)
                    If diff < 0 Then
                        YearGoing = YearGoing.AddYears(1)
                    End If
                    ' One credit is given for each year before the year of atDate. That year is
                    ' handled after the loop.
                    Do While YearGoing.Year < RightNow.Year

                        ' Check the completion date for this period
                        If latestAdjustment IsNot Nothing AndAlso (YearGoing <= latestAdjustment) Then
                            ' This group has only accrued on a specific event and this event (Adjustment) has not yet occured in this period.
                            ' Adjustments must be in date order for the previous code to work!
                        Else
                            ' All set.
                            RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes / 60)
                        End If

                        YearGoing = YearGoing.AddYears(1)
                    Loop

                    ' Check the completion date for this period
                    If latestAdjustment IsNot Nothing AndAlso (nowDate <= latestAdjustment) Then
                        ' This group has only accrued on a specific event and this event (Adjustment) has not yet occured in this period.
                        ' Adjustments must be in date order for the previous code to work!
                    Else
                        ' All set.
                        If DateDiff(DateInterval.Day, nowDate, RightNow) > 0 AndAlso (nowDate <= atDate) Then RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes / 60)
                    End If
                End If

            Case modEnums.enmAccrualBasis.nz_accrue_fixed_days_per_year_worked_from_date

                ' NZ Holidays, Start date + 6 Months
                If empStartDateSet Then
                    ' AddMonths clamps the day, so 31 Aug becomes 28 or 29 Feb.
                    Dim AccrueDate As DateTime = empStartDate.AddMonths(6).Date

                    ' First Accrual on 6 Month date.
                    If EndOfCurrentDay.Date >= AccrueDate.Date Then RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes)

                    ' Subsequent Annual Accruals.
                    If EndOfCurrentDay.Date >= AccrueDate.AddYears(1).Date Then

                        ' Values on this basis are added without dividing by 60. Example: start 1
                        ' Jan 2020 gives an AccrueDate of 1 Jul 2020. An atDate of 1 Jul 2022
                        ' gives the first credit, then the anniversaries on 1 Jul 2021 and 1 Jul
                        ' 2022 give two more, so 3 credits in all. The latest adjustment date does
                        ' not hold back any credit here.
                        Do While AccrueDate.AddYears(1).Date <= EndOfCurrentDay.Date
                            AccrueDate = AccrueDate.AddYears(1)
                            RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes)
                        Loop

                    End If
                End If

                ' Limit at Maximum.
                If accrual.MaxMins > 0 Then
                    If RunningTotal > accrual.MaxMins Then RunningTotal = accrual.MaxMins
                End If

            Case modEnums.enmAccrualBasis.top_up_days_each_year_worked

                ' First Accrual goes straight in.
                If empStartDateSet Then
                    RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes)
                    Dim YearGoing As DateTime = empStartDate.Date
                    Do While YearGoing < _LastMidnightBeforeToday

                        ' Same anniversary rule as the hour top-up, on top of the credit already
                        ' added at the start date.
                        YearGoing = YearGoing.AddYears(1)
                        If YearGoing > _LastMidnightBeforeToday Then Exit Do

                        ' Check the completion date for this period
                        If latestAdjustment IsNot Nothing AndAlso (YearGoing <= latestAdjustment) Then
                            ' This group has only accrued on a specific event and this event (Adjustment) has not yet occured in this period.
                            ' Adjustments must be in date order for the previous code to work!
                            Continue Do
                        End If

                        ' All set.
                        RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes)
                    Loop
                End If

                ' Limit at Maximum.
                If accrual.MaxMins > 0 Then
                    If RunningTotal > accrual.MaxMins Then RunningTotal = accrual.MaxMins
                End If

        End Select
        Return RunningTotal
    End Function

    ''' <summary>
    ''' This overload adds no automatic accrual, applies no cap and does no final rounding. Entries
    ''' are cut off against AtDate itself, not end of day, so the time in AtDate matters. Values
    ''' keep their sign here.
    ''' </summary>
    Public Function GetHoursAtEndOfDay(payUse As clGroups.clPayGroup, AtDate As DateTime, Adjustments As List(Of AccrualAdjustment)) As Single
        For x As Integer = 0 To Adjustments.Count - 1
            If (Adjustments.Item(x).IsSetTo) Then
                If (Not Adjustments.Item(x).Effective.ToString("HH:mm") = "00:00") Then
                    Adjustments.Item(x).Effective = New DateTime(Adjustments.Item(x).Effective.Year, Adjustments.Item(x).Effective.Month, Adjustments.Item(x).Effective.Day, 23, 59, 59)
                End If
            End If
        Next

        _Accrual.modAPIAccrual.SortAdjustments(Adjustments)

        Dim RunningTotal As Single = 0

        For x As Integer = 0 To Adjustments.Count - 1
            Dim Adjust As AccrualAdjustment = Adjustments.Item(x)

            ' Check timings
            If Adjust.Effective > AtDate Then Exit For

            ' Process
            If (Adjust.IsSetTo) Then
                RunningTotal = RoundToDecimals(payUse.RoundAccrualsToDP, If(Adjust.IsDay OrElse Adjust.IsWeek, Adjustments.Item(x).Minutes, Adjust.Minutes / 60))
            Else
                RunningTotal += RoundToDecimals(payUse.RoundAccrualsToDP, If(Adjust.IsDay OrElse Adjust.IsWeek, Adjustments.Item(x).Minutes, Adjust.Minutes / 60))
            End If

            Adjust = Nothing
        Next
        Return RunningTotal
    End Function

    ''' <summary>
    ''' Days or hours are decided once, from the accrual basis, instead of from each adjustment's
    ''' IsDay or IsWeek flags.
    ''' </summary>
    Public Function GetHoursAtEndOfDay(EmpStartDate As ObsaTo.Core.OptionalDate, Accrual As ObsaTo.Core.Accrual, RoundAccrualsToDP As Integer, AtDate As DateTime, Adjustments As List(Of AccrualAdjustment)) As Single

        _Accrual.modAPIAccrual.SortAdjustments(Adjustments)

        Dim isStandardBasis As Boolean = False
        Select Case Accrual.Basis
            Case Core.AccrualBasis.accrue_fixed_days_per_year_worked_from_date, Core.AccrualBasis.accrue_fixed_days_per_month_and_date, Core.AccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                isStandardBasis = True
            Case Else ' Hours
        End Select

        ' Work out first Adjustment "Accrue Later".
        Dim aList As New List(Of AccrualAdjustment)
        ' This collects the adjustments from the latest set-to on or before AtDate through to
        ' AtDate. Each such set-to clears the list, because it replaces everything before it.
        Dim FirstCurrentYearAdjustmentEffectiveDate As Nullable(Of DateTime) = Nothing
        For x As Integer = 0 To Adjustments.Count - 1
            Dim aAdjust As AccrualAdjustment = Adjustments.Item(x)
            If (aAdjust.IsSetTo) Then
                If (Not aAdjust.Effective.ToString("HH:mm") = "00:00") Then
                    aAdjust.Effective = New DateTime(aAdjust.Effective.Year, aAdjust.Effective.Month, aAdjust.Effective.Day, 23, 59, 59)
                End If
                ' Set the Last year Accrue date to this Adjustment date.
                If aAdjust.Effective.Date <= AtDate.Date AndAlso (FirstCurrentYearAdjustmentEffectiveDate.HasValue = False OrElse FirstCurrentYearAdjustmentEffectiveDate.Value < aAdjust.Effective) Then
                    FirstCurrentYearAdjustmentEffectiveDate = aAdjust.Effective
                    aList.Clear()
                End If
            End If
            If FirstCurrentYearAdjustmentEffectiveDate.HasValue = False OrElse FirstCurrentYearAdjustmentEffectiveDate.Value <= aAdjust.Effective Then
                If aAdjust.Effective.Date <= AtDate.Date Then aList.Add(Adjustments(x))
            Else Continue For
            End If
            aAdjust = Nothing
        Next
        ' The collected list is sorted again, since Effective times may have been rewritten after
        ' the first sort.
        _Accrual.modAPIAccrual.SortAdjustments(aList)

        Dim RunningTotal As Single = 0
        For x As Integer = 0 To aList.Count - 1
            Dim Adjust As AccrualAdjustment = aList.Item(x)
            If (Adjust.IsSetTo) Then
                RunningTotal = RoundToDecimals(RoundAccrualsToDP, If(isStandardBasis = True, aList.Item(x).Minutes, Adjust.Minutes / 60))
            Else
                RunningTotal += RoundToDecimals(RoundAccrualsToDP, If(isStandardBasis = True, aList.Item(x).Minutes, Adjust.Minutes / 60))
            End If
            Adjust = Nothing
        Next

        ' { Modification 07-01-2015 - Prevent repeated accrual codes from breaking on lower level code because accrual date postdates END OF DAY. }
        Dim FirstAdjustmentEffective As Nullable(Of DateTime) = Nothing
        ' This finds the last entry that is a set-to or is not negative. Deductions do not count
        ' as the latest accrual event. For example, set 10 on 1 Mar, +5 on 1 Apr and -3 on 1 May
        ' gives 1 Apr.
        For i As Integer = aList.Count - 1 To 0 Step -1
            If aList(i).Minutes >= 0 OrElse aList(i).IsSetTo Then
                FirstAdjustmentEffective = aList(i).Effective
                Exit For
            End If
        Next ' i
        ' { End Modification 07-01-2015 }

        RunningTotal += CalculateAccrual(Accrual, RoundAccrualsToDP, EmpStartDate, FirstAdjustmentEffective, AtDate)
        ' The cap applies to adjustments plus automatic accrual together. A MaxMins of zero or
        ' less means no cap.
        If Accrual.MaxMins > 0 Then
            If RunningTotal > Accrual.MaxMins Then RunningTotal = Accrual.MaxMins
        End If
        Return RoundToDecimals(RoundAccrualsToDP, RunningTotal)
    End Function

    ''' <summary>
    ''' This is the same rules as CalculateLegacyAccrual, using the OptionalDate start and the end
    ''' of atDate as the limit.
    ''' </summary>
    Private Function CalculateAccrual(accrual As ObsaTo.Core.Accrual, roundToDP As Integer, empStartDate As ObsaTo.Core.OptionalDate, latestAdjustment As Nullable(Of DateTime), atDate As DateTime) As Single
        Dim RunningTotal As Single = 0
        Dim EndOfCurrentDay As New DateTime(atDate.Year, atDate.Month, atDate.Day, 23, 59, 59)

        Select Case accrual.Basis
            Case Core.AccrualBasis.accrue_fixed_hours_per_week, Core.AccrualBasis.accrue_fixed_hours_per_fortnight
                If Not empStartDate.Set Then Return 0
                Dim _mult As Integer = If(accrual.Basis = 0, 7, 14)
                Dim WeekGoing As DateTime = empStartDate.Value.Date
                Dim isOddWeek As Boolean = True
                If WeekGoing <= EndOfCurrentDay Then
                    Do While WeekGoing <= EndOfCurrentDay
                        If accrual.Basis = 0 OrElse isOddWeek Then
                            Dim EndOfWeek As DateTime = WeekGoing.AddDays(_mult)
                            If latestAdjustment IsNot Nothing AndAlso (EndOfWeek <= latestAdjustment) Then ' This group has only accrued on a specific event and this event (Adjustment) has not yet occured in this period. Adjustments must be in date order for the previous code to work!
                            Else
                                If EndOfWeek <= EndOfCurrentDay Then
                                    RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes / 60)
                                End If
                            End If
                        End If
                        WeekGoing = WeekGoing.AddDays(7)
                        isOddWeek = Not isOddWeek
                    Loop
                End If
            Case Core.AccrualBasis.top_up_hours_each_year_worked
                If empStartDate.Set Then
                    Dim YearGoing As DateTime = empStartDate.Value.Date
                    Do While YearGoing < EndOfCurrentDay
                        YearGoing = YearGoing.AddYears(1)
                        If YearGoing > EndOfCurrentDay Then Exit Do
                        If latestAdjustment IsNot Nothing AndAlso (YearGoing <= latestAdjustment) Then ' This group has only accrued on a specific event and this event (Adjustment) has not yet occured in this period. Adjustments must be in date order for the previous code to work!
                            Continue Do
                        End If
                        RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes / 60)
                    Loop
                End If
            Case Core.AccrualBasis.accrue_fixed_hours_per_year_worked_from_date
                If empStartDate.Set Then
                    Dim YearGoing As DateTime = empStartDate.Value.Date
                    Dim nowDate As New DateTime(atDate.Year, accrual.AccrueMonth, accrual.AccrueDay)
                    Dim RightNow As DateTime = atDate.Date
                    Dim thisthisYearDate As New DateTime(YearGoing.Year, accrual.AccrueMonth, accrual.AccrueDay)
                    Dim diff = DateDiff(DateInterval.Day, YearGoing, thisthisYearDate)
                    If diff < 0 Then
                        YearGoing = YearGoing.AddYears(1)
                    End If
                    Do While YearGoing.Year < RightNow.Year
                        If latestAdjustment IsNot Nothing AndAlso (YearGoing <= latestAdjustment) Then ' This group has only accrued on a specific event and this event (Adjustment) has not yet occured in this period. Adjustments must be in date order for the previous code to work!
                        Else
                            RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes / 60)
                        End If
                        YearGoing = YearGoing.AddYears(1)
                    Loop
                    If latestAdjustment IsNot Nothing AndAlso (nowDate <= latestAdjustment) Then ' This group has only accrued on a specific event and this event (Adjustment) has not yet occured in this period. Adjustments must be in date order for the previous code to work!
                    Else
                        If DateDiff(DateInterval.Day, nowDate, RightNow) > 0 AndAlso (nowDate <= atDate) Then
                            RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes / 60)
                        End If
                    End If
                End If
            Case Core.AccrualBasis.nz_accrue_fixed_days_per_year_worked_from_date ' NZ Holidays, Start date + 6 Months
                If empStartDate.Set Then
                    Dim AccrueDate As DateTime = empStartDate.Value.AddMonths(6).Date
                    If EndOfCurrentDay.Date >= AccrueDate.Date Then
                        RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes)
                    End If
                    If EndOfCurrentDay.Date >= AccrueDate.AddYears(1).Date Then
                        Do While AccrueDate.AddYears(1).Date <= EndOfCurrentDay.Date
                            AccrueDate = AccrueDate.AddYears(1)
                            RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes)
                        Loop
                    End If
                End If
                If accrual.MaxMins > 0 Then
                    If RunningTotal > accrual.MaxMins Then RunningTotal = accrual.MaxMins
                End If
            Case Core.AccrualBasis.top_up_days_each_year_worked
                If empStartDate.Set Then
                    RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes)
                    Dim YearGoing As DateTime = empStartDate.Value.Date
                    Do While YearGoing < EndOfCurrentDay
                        YearGoing = YearGoing.AddYears(1)
                        If YearGoing > EndOfCurrentDay Then Exit Do
                        If latestAdjustment IsNot Nothing AndAlso (YearGoing <= latestAdjustment) Then ' This group has only accrued on a specific event and this event (Adjustment) has not yet occured in this period. Adjustments must be in date order for the previous code to work!
                            Continue Do
                        End If
                        RunningTotal += RoundToDecimals(roundToDP, accrual.Minutes)
                    Loop
                End If
                If accrual.MaxMins > 0 Then
                    If RunningTotal > accrual.MaxMins Then RunningTotal = accrual.MaxMins
                End If
        End Select
        Return RunningTotal
    End Function

    ''' <summary>
    ''' Each value is rounded through RoundToDecimals, then the resulting total is rounded again.
    ''' </summary>
    Private Sub ApplyAdjustment(roundToDP As Integer, ByRef runningTotal As Single, adjustment As ObsaTo.Core.AccrualAdjustment)
        Dim Adjust As AccrualAdjustment = adjustment
        If (Adjust.IsSetTo) Then
            runningTotal = RoundToDecimals(roundToDP, If(Adjust.IsDay OrElse Adjust.IsWeek, Adjust.Minutes, Adjust.Minutes / 60))
        Else
            runningTotal += RoundToDecimals(roundToDP, If(Adjust.IsDay OrElse Adjust.IsWeek, Adjust.Minutes, Adjust.Minutes / 60))
        End If
        Adjust = Nothing
        runningTotal = RoundToDecimals(roundToDP, runningTotal)
    End Sub


#End Region

End Module
End Namespace
