' Resolves one comparison calculation on a collated timesheet row. It totals the wage of the
' role's ordinary columns (base_rate) and the wage of the Calc.Cols2 comparison columns
' (compare_rate), then zeroes pay on one side according to Calc.Type. Both totals and all clears
' cover the same days: all fourteen when Shift is -1, otherwise only that day. Work on individual
' splits goes through modAPISplit, while Cols2 totals and clears go through the collated row
' itself with the same Shift.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports WelroDex.AwardUtils.modAwardUtils
Imports WelroDex.modSettings
Imports WelroDex.modDate
Imports WelroDex.modMisc
Imports WelroDex.TimesheetUtils.modTimesheetEnum
Imports WelroDex.TimesheetUtilsv2_0._Split
Imports ObsaTo.Core

Namespace WelroDex.AwardUtilsv2_0
    Partial Public Module modAPIAwardv2_0

        Partial Public Class Interpreter

            ''' <summary>
            ''' Shift is -1 for every day or a day index. Calc.Col is matched against each split's
            ''' Role and, in the leave-loading case, also against pay column names.
            ''' </summary>
            Private Sub ApplyCalculationCompareRatesToShiftn(ByVal Calc As Calc, ByVal Shift As Integer, ByRef day_collated As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal CustAward As CustomisedAward)
                Dim Col As Integer
                Dim CalcCol As Integer
                Dim DayNo As Integer
                Dim SplitNo As Integer
                Dim l As Integer
                Dim base_rate As Single
                Dim compare_rate As Single
                Dim col_header As Timesheet.Column
                Dim mult As Single

                Dim included As Boolean

                ' True only for the leave-loading variant. The flag is passed into every base-rate
                ' GetColumnWage call, so the other two variants pass False.
                included = Calc.Type = CalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive

                'Base rate of the splits in the calculation's role
                base_rate = 0
                ' With Shift = -1 this walks days 0 to 13. Any other value overwrites DayNo with
                ' that day, and the Exit For at the bottom ends the loop after one pass, so Shift
                ' must then index Days.
                For DayNo = 0 To 13
                    If Shift <> -1 Then DayNo = Shift

                    If Not day_collated.Days(DayNo).Shift Is Nothing Then
                        For SplitNo = 0 To day_collated.Days(DayNo).Shift.Splits.Count - 1
                            If day_collated.Days(DayNo).Shift.Splits(SplitNo).Role = Calc.Col Then
                                For Col = 0 To _timesheet.PayGroups.Columns.Count - 1
                                    ' A column counts toward the base if it is outside Cols or
                                    ' uses an alternate rate, and is neither in Cols2 nor manual.
                                    ' It is summed over every split in the role on every covered
                                    ' day.
                                    If Not Calc.Cols.Contains(_timesheet.PayGroups.Columns(Col).Name) OrElse _timesheet.PayGroups.Columns(Col).UseAltRate Then
                                        If Not Calc.Cols2.Contains(_timesheet.PayGroups.Columns(Col).Name) AndAlso Not _timesheet.PayGroups.Columns(Col).IsManual Then
                                            base_rate += modAPISplit.GetColumnWage(day_collated.Days(DayNo).Shift.Splits(SplitNo), Col, True, _timesheet.PayGroups.Columns, CustAward, included)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If

                    ' Ends the loop after the single requested day.
                    If Shift <> -1 Then Exit For
                Next

                'Rate of the columns being compared
                compare_rate = 0
                If Calc.Cols2.Count > 0 Then
                    For CalcCol = 0 To Calc.Cols2.Count - 1
                        ' A Cols2 name that matches no pay column gives -1 and adds nothing, so
                        ' with no matches compare_rate stays 0.
                        l = IndexOfPayColumn(_timesheet.PayGroups, Calc.Cols2(CalcCol))
                        If l <> -1 Then
                            ' The row-level wage takes Shift directly, whereas the base side walks
                            ' the splits day by day.
                            compare_rate += day_collated.GetColumnWage(l, True, _timesheet.PayGroups.Columns, CustAward, Shift, "")
                        End If
                    Next
                End If

                ' Least-expensive variant. A strictly larger comparison wage zeroes the base
                ' columns, and a tie or smaller one zeroes Cols2 instead. For example, base 50 and
                ' compare 50 clears Cols2.
                If Calc.Type = CalcType.Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_least_expensive Then
                    If compare_rate > base_rate Then
                        For DayNo = 0 To 13
                            If Shift <> -1 Then DayNo = Shift

                            If Not day_collated.Days(DayNo).Shift Is Nothing Then
                                For SplitNo = 0 To day_collated.Days(DayNo).Shift.Splits.Count - 1
                                    If day_collated.Days(DayNo).Shift.Splits(SplitNo).Role = Calc.Col Then
                                        For Col = 0 To _timesheet.PayGroups.Columns.Count - 1
                                            ' Unlike the base sum, this keeps every Cols column,
                                            ' including those that use an alternate rate.
                                            If Not Calc.Cols.Contains(_timesheet.PayGroups.Columns(Col).Name) Then
                                                If Not Calc.Cols2.Contains(_timesheet.PayGroups.Columns(Col).Name) AndAlso Not _timesheet.PayGroups.Columns(Col).IsManual Then
                                                    modAPISplit.ClearPayMinutes(day_collated.Days(DayNo).Shift.Splits(SplitNo), Col)
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If

                            If Shift <> -1 Then Exit For
                        Next
                    Else
                        ' The comparison columns are the cheaper side here (or equal), so they
                        ' lose their pay minutes for the covered days.
                        For CalcCol = 0 To Calc.Cols2.Count - 1
                            l = IndexOfPayColumn(_timesheet.PayGroups, Calc.Cols2(CalcCol))
                            If l <> -1 Then
                                day_collated.ClearPayMinutes(l, Shift, False, False)
                            End If
                        Next
                    End If

                ElseIf Calc.Type = CalcType.Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_most_expensive Then
                    ' Most-expensive variant. It uses >=, so a tie clears the comparison columns
                    ' and the base columns keep their pay.
                    If compare_rate >= base_rate Then
                        For CalcCol = 0 To Calc.Cols2.Count - 1
                            l = IndexOfPayColumn(_timesheet.PayGroups, Calc.Cols2(CalcCol))
                            If l <> -1 Then
                                day_collated.ClearPayMinutes(l, Shift, False, False)
                            End If
                        Next
                    Else
                        ' The base is strictly more expensive, so its columns in the role's splits
                        ' are cleared while Cols2 keeps its pay.
                        For DayNo = 0 To 13
                            If Shift <> -1 Then DayNo = Shift

                            If Not day_collated.Days(DayNo).Shift Is Nothing Then
                                For SplitNo = 0 To day_collated.Days(DayNo).Shift.Splits.Count - 1
                                    If day_collated.Days(DayNo).Shift.Splits(SplitNo).Role = Calc.Col Then
                                        For Col = 0 To _timesheet.PayGroups.Columns.Count - 1
                                            ' Cols2 columns and manual columns are left as
                                            ' they are.
                                            If Not Calc.Cols.Contains(_timesheet.PayGroups.Columns(Col).Name) AndAlso Not Calc.Cols2.Contains(_timesheet.PayGroups.Columns(Col).Name) AndAlso Not _timesheet.PayGroups.Columns(Col).IsManual Then
                                                modAPISplit.ClearPayMinutes(day_collated.Days(DayNo).Shift.Splits(SplitNo), Col)
                                            End If
                                        Next
                                    End If
                                Next
                            End If

                            If Shift <> -1 Then Exit For
                        Next
                    End If

                ElseIf Calc.Type = CalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive Then
                    ' Leave-loading variant. When the comparison wins, every column in the role's
                    ' splits is cleared except Cols2 and the column whose name equals Calc.Col.
                    ' That includes Cols columns and manual columns.
                    If compare_rate > base_rate Then
                        For DayNo = 0 To 13
                            If Shift <> -1 Then DayNo = Shift

                            If Not day_collated.Days(DayNo).Shift Is Nothing Then
                                For SplitNo = 0 To day_collated.Days(DayNo).Shift.Splits.Count - 1
                                    If day_collated.Days(DayNo).Shift.Splits(SplitNo).Role = Calc.Col Then
                                        For Col = 0 To _timesheet.PayGroups.Columns.Count - 1
                                            If Not Calc.Cols2.Contains(_timesheet.PayGroups.Columns(Col).Name) AndAlso Calc.Col <> _timesheet.PayGroups.Columns(Col).Name Then
                                                modAPISplit.ClearPayMinutes(day_collated.Days(DayNo).Shift.Splits(SplitNo), Col)
                                            End If
                                        Next
                                    End If
                                Next
                            End If

                            If Shift <> -1 Then Exit For
                        Next
                    Else
                        ' The comparison side loses, so Cols2 is cleared first. The base columns
                        ' are then cut down to their loading portion instead of being zeroed.
                        For CalcCol = 0 To Calc.Cols2.Count - 1
                            l = IndexOfPayColumn(_timesheet.PayGroups, Calc.Cols2(CalcCol))
                            If l <> -1 Then
                                day_collated.ClearPayMinutes(l, Shift, False, False)
                            End If
                        Next

                        For DayNo = 0 To 13
                            If Shift <> -1 Then DayNo = Shift

                            If Not day_collated.Days(DayNo).Shift Is Nothing Then
                                For SplitNo = 0 To day_collated.Days(DayNo).Shift.Splits.Count - 1
                                    If day_collated.Days(DayNo).Shift.Splits(SplitNo).Role = Calc.Col Then
                                        For Col = 0 To _timesheet.PayGroups.Columns.Count - 1
                                            ' Manual columns are not excluded in this pass, unlike
                                            ' in the base sum.
                                            If Not Calc.Cols.Contains(_timesheet.PayGroups.Columns(Col).Name) AndAlso Not Calc.Cols2.Contains(_timesheet.PayGroups.Columns(Col).Name) Then
                                                col_header = day_collated.Days(DayNo).Shift.Splits(SplitNo).TSColumns(Col)

                                                ' The multiplier depends on the column and the
                                                ' customised award only.
                                                mult = GetMultiplier(_timesheet.PayGroups.Columns(Col), CustAward)
                                                ' This scales by (mult - 1) / mult. With mult 1.25,
                                                ' a value of 125000 becomes 125000 / 1.25 * 0.25 =
                                                ' 25000, and mult 1.0 leaves 0. CLng rounds to the
                                                ' nearest whole number, with ties going to even.
                                                col_header.BeforeBonusCentsTimes1000 = CLng(col_header.BeforeBonusCentsTimes1000 / mult * (mult - 1.0F))
                                                col_header.BonusCentsTimes1000 = CLng(col_header.BonusCentsTimes1000 / mult * (mult - 1.0F))
                                                ' Minutes get the same factor as the cents, so time
                                                ' and money stay in proportion for the column.
                                                col_header.MinsNoSpanTimes1000 = CLng(col_header.MinsNoSpanTimes1000 / mult * (mult - 1.0F))

                                                col_header = Nothing
                                            End If
                                        Next
                                    End If
                                Next
                            End If

                            If Shift <> -1 Then Exit For
                        Next
                    End If
                End If
            End Sub
        End Class


    End Module
End Namespace
