' Adds adjustment amounts and optional allowances to a collated timesheet row, writing the results
' into the pay-group columns of `_timesheet`. ApplyAdjustmentRates makes sure the row's first day
' has a shift and a split, then adds a loaded, multiplied hourly rate times each adjustment into
' that split's columns. ApplyAllowanceRules walks fourteen days of the row. For each optional
' allowance it finds a matching role and hands that role's normal or OT rules to ApplyRuleSpans.
' ApplyRuleSpans adds a zero-length span to the rule's column and stores the allowance value there
' as minutes times 1000.
Imports ObsaTo


Namespace WelroDex.AwardUtilsv2_0

    Partial Public Module modAPIAwardv2_0

        Partial Public Class Interpreter

#Region "Private Vars"

#End Region


#Region "Apply Allowances"

            Private Sub ApplyAdjustmentRates(ByVal suby As Core.StaffListItem, ByVal Grp As Core.Group, ByVal tempAdjsList As List(Of Core.Timesheet.Adjustment), ByVal d As Date, ByRef r As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal Department As String, ByVal CustAward As Core.CustomisedAward)
                ' Nothing is added when there is no group or no adjustments. A lone adjustment of
                ' zero is also skipped, so no empty shift gets created for it.
                If Grp Is Nothing OrElse tempAdjsList.Count <= 0 Then Exit Sub
                If tempAdjsList.Count = 1 AndAlso tempAdjsList.Item(0).Adjust = 0 Then Exit Sub
                ' The new shift is put on the row and added to the timesheet's list for day d, so
                ' both hold the same object. Day d must already exist in `_timesheet.Days`.
                If r.Days(0).Shift Is Nothing Then
                    r.Days(0).Shift = New Core.Timesheet.Shift
                    r.Days(0).Shift.StaffCode = r.StaffCode
                    _timesheet.Days.Item(d).Shifts.Add(r.Days(0).Shift)
                End If

                ' A split that starts and ends at midnight of d gives the adjustments somewhere to
                ' be stored without adding any worked time. Every adjustment goes into the first
                ' split.
                If r.Days(0).Shift.Splits.Count = 0 Then
                    Dim s As New Core.Timesheet.Split
                    s.StartTime = d.Date
                    s.EndTime = d.Date
                    s.Department = Department
                    r.Days(0).Shift.Splits.Add(s)
                End If


                For adji = 0 To tempAdjsList.Count - 1
                    Dim ColIndex As Integer = tempAdjsList.Item(adji).Index
                    ' Adjustments whose column index is past the last pay-group column are
                    ' ignored.
                    If ColIndex >= _timesheet.PayGroups.Columns.Count Then Continue For

                    Dim DaySplit = r.Days(0).Shift.Splits(0)
                    Dim NoCasLoadApplicToCol As Boolean = False
                    NoCasLoadApplicToCol = _timesheet.PayGroups.Columns.Item(ColIndex).NoCasLoad
                    Dim Multiplier As Single = GetMultiplier(_timesheet.PayGroups.Columns(ColIndex), CustAward)
                    Dim FixedRate As Single = GetFixedRate(_timesheet.PayGroups.Columns(ColIndex), CustAward)
                    Dim BaseRate As Single = GetBaseRate(_timesheet.PayGroups.Columns(ColIndex), CustAward, GetPayLevels(), GetGarviDexSettings(), GetQualifications(), suby, d, True)

                    Dim Dollars As Single = 0

                    ' For example, a loaded rate of 30 with Adjust 2 gives Dollars = 60.
                    Dollars = PayGroupUtilsv2_0.modAPIPayGroupv2_0.GetHourlyRateLoadedAndMultiplied(Grp, BaseRate, Multiplier, NoCasLoadApplicToCol) _
                        * tempAdjsList.Item(adji).Adjust

                    ' The column stores cents times 1000, so dollars are scaled by 100000. For
                    ' example, 60 becomes 6,000,000. The `+=` lets several adjustments build up in
                    ' the same column.
                    DaySplit.TSColumns.Item(tempAdjsList.Item(adji).Index).BeforeBonusCentsTimes1000 += Dollars * 100000
                Next

            End Sub

            ''' <summary>
            ''' Here d is the first day of a fourteen-day period, and `r.Days` needs at least
            ''' fourteen entries.
            ''' </summary>
            Private Sub ApplyAllowanceRules(ByRef r As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal d As Date, ByVal Roles As List(Of Core.Role))

                For di = 0 To 13

                    Dim thisD As Date = d.AddDays(di).Date

                    If r.Days(di).Shift Is Nothing Then Continue For
                    With r.Days(di).Shift
                        For splitI = 0 To .Splits.Count - 1

                            Dim daySplit As Core.Timesheet.Split = .Splits(splitI)
                            If daySplit.Opt Is Nothing OrElse daySplit.Opt.Count <= 0 Then Continue For

                            For i = 0 To daySplit.Opt.Count - 1

                                Dim OptID As Long = daySplit.Opt(i).OptId
                                ' Allowance ids with no entry in `_optAllowances` are skipped.
                                If _optAllowances.ContainsKey(OptID) = True Then

                                    Dim a As ObsaTo.Core.OptAllowance = _optAllowances.Item(OptID)

                                    'Determine  rule to use, based on role 
                                    Dim rul As ObsaTo.Core.Role = Nothing
                                    ' The first role whose name matches the allowance's role is
                                    ' used. If none matches, the Continue For below moves on to
                                    ' the next allowance.
                                    For ri = 0 To Roles.Count - 1
                                        If Roles.Item(ri).Name = a.Role Then
                                            rul = Roles.Item(ri)
                                            Exit For
                                        End If
                                    Next
                                    If rul Is Nothing Then Continue For
                                    ' The day's position in the period is turned into a
                                    ' Monday-based index, which ApplyRuleSpans uses to look up
                                    ' NADays.
                                    Dim Col As Integer = ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, di)
                                    ' OT rules are chosen only for an OT split whose role has OT
                                    ' rules and does not say to use the normal rules. If InOT is
                                    ' neither of the two values checked below, no rules are
                                    ' applied to that split.
                                    If .Splits(splitI).IsOT = True AndAlso rul.OTRules.Count <> 0 AndAlso rul.InOT <> Core.RoleOTOption.USE_SAME_RULES_AS_WHEN_NOT_IN_OT Then
                                        'Make sure we are Using OT Rules
                                        If rul.InOT = Core.RoleOTOption.USE_RULES_AND_PROCESS_NORMAL_OT_RULES OrElse rul.InOT = Core.RoleOTOption.USE_RULES Then
                                            For rulI = 0 To rul.OTRules.Count - 1
                                                ApplyRuleSpans(rul.OTRules.Item(rulI), Col, splitI, a, daySplit, i, thisD, r.Days(di).Shift)
                                            Next
                                        End If
                                    Else
                                        For rulI = 0 To rul.Rules.Count - 1
                                            ApplyRuleSpans(rul.Rules.Item(rulI), Col, splitI, a, daySplit, i, thisD, r.Days(di).Shift)
                                        Next
                                    End If

                                End If '== Optional Allowance is present

                            Next 'Optional Allowances loop

                        Next 'Splits

                    End With 'r.Days(di).Shift

                Next

            End Sub

            Private Sub ApplyRuleSpans(ByVal rul As ObsaTo.Core.Rule, ByVal DayIndex As Integer, ByVal SplitIndex As Integer, ByVal Opt As ObsaTo.Core.OptAllowance, ByVal daySplit As ObsaTo.Core.Timesheet.Split, ByVal OptAllowanceI As Integer, ByVal TSDate As Date, ByRef DayShift As ObsaTo.Core.Timesheet.Shift)
                ' A true NADays entry marks the rule as not applying on that weekday. If NADays is
                ' missing, the rule is skipped as well.
                If rul.NADays Is Nothing OrElse rul.NADays(DayIndex) = True Then Exit Sub

                Dim SpreadsheetCol As Integer = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(_timesheet.PayGroups, rul.Col)
                ' A rule whose column name is not in the pay groups is ignored.
                If SpreadsheetCol = -1 Then Exit Sub


                ' The span is added before the value is parsed. A value that is not a number
                ' therefore leaves the span in place but sets no minutes.
                Dim sSpans As New Core.Timesheet.Column.Span
                sSpans.StartTime = TSDate
                sSpans.EndTime = TSDate
                DayShift.Splits(SplitIndex).TSColumns(SpreadsheetCol).Spans.Add(sSpans)

                Dim Valinout As Single = 0
                If Single.TryParse(daySplit.Opt(OptAllowanceI).Val, Valinout) = False Then
                    Exit Sub
                End If

                ' A number-input value is multiplied by 60. For example, "1.5" becomes 90, which
                ' is stored as 90000. This assignment replaces any earlier value in the column
                ' instead of adding to it.
                If Opt.Ptype = ObsaTo.Core.AllowancePromptType.Number_Input Then
                    Valinout *= 60
                End If
                DayShift.Splits(SplitIndex).TSColumns(SpreadsheetCol).MinsNoSpanTimes1000 = Valinout * 1000

            End Sub

#End Region


            ''' <summary>
            ''' Holds a list of names, a text value that starts empty, and a base timesheet.
            ''' </summary>
            Private Class AwardContext
                Public Names As List(Of String)
                Public Text As String = ""
                Public BaseTimesheet As EightFourTwoWeekBaseTS
            End Class

            Private Partial Class DayAllocationState
                Public Minutes As Integer
                Public CritTime As Core.Time
                Public Column As String
                Public ColumnAfterMinutes As String
                Public CritEnabled As Boolean
                Public IsLocked As Boolean
                Public ColumnIndex As Integer
                Public Order As Integer
                Public ColumnAfterCrit As String
                Public Rank As Integer
                Public IsVisible As Boolean
            End Class

        End Class

    End Module
End Namespace
