' Part of the award interpreter that prices a split's timesheet columns and applies a group's calc
' rules that zero competing pay columns. SetWeeklyShiftRate chooses the date used for base-rate
' lookup from the first pay level's rate-change setting. It then prices each split column from its
' pay group column's base rate and multiplier and stores the result on that column. ApplyCalcRows
' runs each calc of a group either once or per day of the weekly or fortnightly period, handing
' column comparisons to ApplyCalcColumns and the other compare types to ApplyCalcCompare. All of
' these resolve columns against the shared _timesheet.PayGroups.
Imports WelroDex.TimesheetUtilsv2_0._Split.modAPISplit
Imports WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0
Imports WelroDex.TimesheetUtilsv2_0._Column.modAPIColumn
Imports ObsaTo.Core

Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0

#Region "Interpreter"
    Partial Public Class Interpreter

#Region "Get Rates Stuff"

        ''' <summary>
        ''' Overwrites BeforeBonusCentsTimes1000 only for split columns that resolve to a pay group
        ''' column; any other column keeps its stored value.
        ''' </summary>
        Private Sub SetWeeklyShiftRate(ByVal startDate As Date, ByVal staff As ObsaTo.Core.StaffListItem, ByVal grp As ObsaTo.Core.Group, ByRef split As ObsaTo.Core.Timesheet.Split, ByVal endDate As Date, ByVal forCollated As Boolean, ByVal award As ObsaTo.Core.CustomisedAward)
            Dim col As Integer

            Dim lastDate As Date
            Dim actualRateChange As modEnums.enmActualRateChange

            Dim colCount As Integer
            Dim colIndex As Integer

            Dim payGrpIndex As Integer
            Dim payCol As String

            Dim baseRate As Single
            Dim multiplier As Single

            Dim colHours As Single

            Dim newWeeklyShiftRate As Single

            If grp Is Nothing Then Exit Sub

            'check if split has a job
            If split.Job <> "" Then
                'there should be a job so find matching allow
                IndexOfAllowance(GetSiteSettings().Allowances, split.Job)
            End If

            'set base wage date
            lastDate = endDate

            ' The rate date stays at endDate unless a pay level exists, and only the first pay
            ' level's setting is read. Any enum value not listed below also leaves endDate in
            ' place.
            If GetPayLevels().Count > 0 Then

                actualRateChange = GetPayLevels()(0).ActualRateChange

                Select Case actualRateChange

                    ' Uses the last day of the period: startDate plus 6 days, or plus 13 when
                    ' timesheets are fortnightly.
                    Case modEnums.enmActualRateChange.START_OF_THIS_PAY_PERIOD

                        'set base wage date
                        lastDate = startDate.AddDays(If(GetGarviDexSettings().FortnightlyTimesheet, 13, 6))

                    ' Uses the first day of the period, so rates that take effect during this
                    ' period are not used yet.
                    Case modEnums.enmActualRateChange.START_OF_NEXT_PAY_PERIOD

                        'set base wage date
                        lastDate = startDate

                End Select

            End If

            'get number of columns
            colCount = split.TSColumns.Count - 1

            'loop through the columns
            For colIndex = 0 To colCount

                'get column
                col = split.TSColumns.Keys(colIndex)

                'reset multiplier and base rate
                multiplier = 0
                baseRate = 0

                ' Split column keys index PayGroups.Columns directly, so keys past its end are
                ' skipped. Example: a base rate of 30 with a multiplier that gives a loaded rate
                ' of 30 per hour, over 450 minutes (7.5 hours), gives 225 dollars. That is stored
                ' as 225 * 100000 = 22,500,000, which is cents times 1000.
                If col < _timesheet.PayGroups.Columns.Count Then

                    'get pay group for active column
                    payCol = _timesheet.PayGroups.Columns(col).Name
                    ' The column is looked up again by name. Multiplier and base rate come from
                    ' the matched index, but the casual loading flag is still read from the
                    ' original col index.
                    payGrpIndex = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(_timesheet.PayGroups, payCol)

                    'should find column in at least one pay group
                    If payGrpIndex <> -1 Then

                        'get multiplier
                        multiplier = modAPIAwardv2_0.GetMultiplier(_timesheet.PayGroups.Columns(payGrpIndex), award)

                        'get base wage
                        baseRate = modAPIAwardv2_0.GetBaseRate(_timesheet.PayGroups.Columns(payGrpIndex), award, GetPayLevels(), GetGarviDexSettings(), GetQualifications(), staff, lastDate, True)

                        'get column hours
                        colHours = GetColMinutes(split, col, 0) / 60

                        'set new weekly shift rate
                        newWeeklyShiftRate = GetLoadedHourlyRate(grp, baseRate, multiplier, _timesheet.PayGroups.Columns(col).NoCasLoad) * colHours

                        'always set base wage for column
                        split.TSColumns(col).BeforeBonusCentsTimes1000 = CLng(newWeeklyShiftRate * 100000)

                    End If

                End If

            Next

        End Sub

#End Region

#Region "Apply Calc"

        ''' <summary>
        ''' Runs every calc of the group in list order, so a later calc sees the minutes an earlier
        ''' calc has already cleared. Calc types other than the five listed are ignored.
        ''' </summary>
        Private Sub ApplyCalcRows(ByVal staff As ObsaTo.Core.StaffListItem, ByVal grp As ObsaTo.Core.Group, ByRef row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal award As ObsaTo.Core.CustomisedAward)

            Dim calcIndex As Integer

            Dim calc As ObsaTo.Core.Calc
            Dim calcType As ObsaTo.Core.CalcType

            Dim dayCount As Integer

            Dim seqNo As Integer

            If grp Is Nothing Then Exit Sub

            'loop through the calcs
            For calcIndex = 0 To grp.Calc.Count - 1

                'get number of days
                dayCount = CInt(IIf(GetGarviDexSettings().FortnightlyTimesheet, 13, 6))

                ' Sequence numbers 0 to 6, or 0 to 13 when fortnightly, stand for each day of the
                ' period.
                For seqNo = 0 To dayCount

                    'check if calc by day
                    If Not grp.Calc(calcIndex).ByDay Then
                        ' A calc that is not by day makes a single pass with sequence -1 instead
                        ' of one pass per day. The Exit For below stops the loop before this value
                        ' can reach the loop counter's increment.
                        seqNo = -1
                    End If

                    'get calc
                    calc = grp.Calc(calcIndex)

                    'get calc type
                    calcType = calc.Type

                    Select Case calcType

                        Case ObsaTo.Core.CalcType.Compare_and_zero_least_expensive_columns,
                        ObsaTo.Core.CalcType.Compare_and_zero_most_expensive_columns

                            ApplyCalcColumns(calc, seqNo, row, award)

                        ' These types are matched by raw enum value together with the named
                        ' penalty comparison type, and all three go to ApplyCalcCompare.
                        Case CType(22, ObsaTo.Core.CalcType),
                        CType(23, ObsaTo.Core.CalcType),
                        ObsaTo.Core.CalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive

                            ApplyCalcCompare(calc, seqNo, row, award)

                    End Select

                    'only loop through the days if calc by day
                    If Not grp.Calc(calcIndex).ByDay Then
                        Exit For
                    End If

                Next

            Next

        End Sub

        ''' <summary>
        ''' Sums the wages of the Cols list and the Cols2 list for the given sequence, then clears
        ''' the pay minutes of one list. Names that match no pay column add nothing to either total
        ''' and are skipped when clearing. An empty list counts as 0.
        ''' </summary>
        Private Sub ApplyCalcColumns(ByVal grpCalc As ObsaTo.Core.Calc, ByVal startSeqNo As Integer, ByRef row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal award As ObsaTo.Core.CustomisedAward)

            Dim colsValue As Single ' dollar value of the first columns
            Dim cols2Value As Single ' dollar value of the second columns

            Dim payGrpIndex As Integer 'group id

            Dim colIndex As Integer

            'reset value of first columns
            colsValue = 0

            If grpCalc.Cols.Count > 0 Then

                For colIndex = 0 To grpCalc.Cols.Count - 1

                    'get pay grp index
                    payGrpIndex = IndexOfPayColumn(_timesheet.PayGroups, grpCalc.Cols(colIndex))

                    If payGrpIndex <> -1 Then
                        'add pay value
                        colsValue += row.GetColumnWage(payGrpIndex, True, _timesheet.PayGroups.Columns, award, startSeqNo, "")
                    End If

                Next

            End If

            'reset value of second columns
            cols2Value = 0

            If grpCalc.Cols2.Count > 0 Then

                For colIndex = 0 To grpCalc.Cols2.Count - 1

                    'get pay grp index
                    payGrpIndex = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(_timesheet.PayGroups, grpCalc.Cols2(colIndex))

                    If payGrpIndex <> -1 Then
                        'add pay value
                        cols2Value += row.GetColumnWage(payGrpIndex, True, _timesheet.PayGroups.Columns, award, startSeqNo, "")
                    End If

                Next

            End If

            ' For least expensive, a tie clears the second list. Example: Cols totals 120 and
            ' Cols2 totals 95, so Cols2 is cleared and Cols is kept.
            If grpCalc.Type = ObsaTo.Core.CalcType.Compare_and_zero_least_expensive_columns Then

                If cols2Value <= colsValue Then

                    'zero the second columns
                    For colIndex = 0 To grpCalc.Cols2.Count - 1
                        payGrpIndex = IndexOfPayColumn(_timesheet.PayGroups, grpCalc.Cols2(colIndex))
                        If payGrpIndex <> -1 Then
                            row.ClearPayMinutes(payGrpIndex, startSeqNo, False, False)
                        End If
                    Next

                Else

                    'zero the first columns
                    For colIndex = 0 To grpCalc.Cols.Count - 1
                        payGrpIndex = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(_timesheet.PayGroups, grpCalc.Cols(colIndex))
                        If payGrpIndex <> -1 Then
                            row.ClearPayMinutes(payGrpIndex, startSeqNo, False, False)
                        End If
                    Next

                End If

            ElseIf grpCalc.Type = ObsaTo.Core.CalcType.Compare_and_zero_most_expensive_columns Then

                ' For most expensive, a tie also clears the second list. With the same totals, 95
                ' is less than 120, so the first list is cleared and Cols2 is kept.
                If cols2Value >= colsValue Then

                    'zero the second columns
                    For colIndex = 0 To grpCalc.Cols2.Count - 1
                        payGrpIndex = IndexOfPayColumn(_timesheet.PayGroups, grpCalc.Cols2(colIndex))
                        If payGrpIndex <> -1 Then
                            row.ClearPayMinutes(payGrpIndex, startSeqNo, False, False)
                        End If
                    Next

                Else

                    'zero the first columns
                    For colIndex = 0 To grpCalc.Cols.Count - 1
                        payGrpIndex = IndexOfPayColumn(_timesheet.PayGroups, grpCalc.Cols(colIndex))
                        If payGrpIndex <> -1 Then
                            row.ClearPayMinutes(payGrpIndex, startSeqNo, False, False)
                        End If
                    Next

                End If

            End If

        End Sub

#End Region

    End Class

#End Region

End Module
End Namespace
