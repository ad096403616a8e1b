Imports System.Math
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class clSubmitted

    ''' <summary>
    ''' Sums the wage of each column set on one row, then clears the paid minutes of whichever set
    ''' the calc type picks. DayIndex is passed through unchanged to the wage and clear calls.
    ''' </summary>
    Private Sub DoPostDollarCalcs_Process_Columns(Calc As clGroups.clCalc, RowIndex As Integer, siteCustomisedAward As CustomisedAward, Optional DayIndex As Integer = -1)

        Dim CalcTotal As Single = 0
        Dim i As Integer
        If Calc.Cols.Count > 0 Then
            For c = 0 To Calc.Cols.Count - 1
                'Adds the cost of the first set of columns
                i = Columns.IndexOf(Calc.Cols.Item(c))
                ' Columns not found in Columns add nothing to the total and are also skipped when
                ' clearing.
                If i <> -1 Then
                    CalcTotal = CalcTotal + Rows.Item(RowIndex).GetColumnWage(i, True, Columns, siteCustomisedAward, DayIndex, New List(Of String))
                End If
            Next
        End If

        Dim CalcTotal2 As Single = 0
        If Calc.Cols2.Count > 0 Then
            For c = 0 To Calc.Cols2.Count - 1
                'Adds the cost of the second set of columns
                i = Columns.IndexOf(Calc.Cols2.Item(c))
                If i <> -1 Then
                    CalcTotal2 = CalcTotal2 + Rows.Item(RowIndex).GetColumnWage(i, True, Columns, siteCustomisedAward, DayIndex, New List(Of String))
                End If
            Next
        End If

        If Calc.Type = modEnums.enmCalcType.Compare_and_zero_least_expensive_columns Then
            ' Equal totals fall to the Else branch, so a tie clears the second set here, just as
            ' it does in the most-expensive branch.
            If CalcTotal2 > CalcTotal Then
                'The first set of columns is less expensive - zero it
                For c = 0 To Calc.Cols.Count - 1
                    Dim FromColumnIndex = Columns.IndexOf(Calc.Cols(c))
                    If FromColumnIndex <> -1 Then
                        'Clear the paid minutes
                        Rows.Item(RowIndex).ClearPayMinutes(FromColumnIndex, DayIndex, False, False, 0)
                    End If
                Next
            Else
                'The second set of columns is less expensive - zero it
                For c = 0 To Calc.Cols2.Count - 1
                    Dim FromColumnIndex = Columns.IndexOf(Calc.Cols2(c))
                    If FromColumnIndex <> -1 Then
                        'Clear the paid minutes
                        Rows.Item(RowIndex).ClearPayMinutes(FromColumnIndex, DayIndex, False, False, 0)
                    End If
                Next
            End If
        ElseIf Calc.Type = modEnums.enmCalcType.Compare_and_zero_most_expensive_columns Then
            ' >= makes a tie clear the second set, so both compare types keep the first set when
            ' costs are equal.
            If CalcTotal2 >= CalcTotal Then
                'The second set of columns is more expensive - zero it
                For c = 0 To Calc.Cols2.Count - 1
                    Dim FromColumnIndex = Columns.IndexOf(Calc.Cols2(c))
                    If FromColumnIndex <> -1 Then
                        'Clear the paid minutes
                        Rows.Item(RowIndex).ClearPayMinutes(FromColumnIndex, DayIndex, False, False, 0)
                    End If
                Next
            Else
                'The first set of columns is more expensive - zero it
                For c = 0 To Calc.Cols.Count - 1
                    Dim FromColumnIndex = Columns.IndexOf(Calc.Cols(c))
                    If FromColumnIndex <> -1 Then
                        'Clear the paid minutes
                        Rows.Item(RowIndex).ClearPayMinutes(FromColumnIndex, DayIndex, False, False, 0)
                    End If
                Next
            End If
        End If

    End Sub

    Public Sub ValidateRoles(stfUse As clStaff, StartDate As Date)
        Dim payUse As clGroups.clPayGroup
        ' The pay group in force at StartDate is used for all 14 days.
        payUse = _comodFiles.Groups.GetPayGroupAt(StartDate)
        Dim d As clSubmitted.clDay
        Dim s As Integer
        Dim i As Integer
        ' Each row's Days must hold at least indexes 0 to 13.
        For day = 0 To 13
            For r = Rows.Count - 1 To 0 Step -1
                d = Rows(r).Days(day)
                For s = d.PaidSplits.Count - 1 To 0 Step -1
                    If d.PaidSplits(s).RoleType <> "" Then
                        'we have a roletype - validate it
                        Dim gpUse As clGroups.clGroup
                        gpUse = CType(GetPayGroupByCode(stfUse, Rows(r).StaffCode, payUse), clGroups.clGroup)
                        If gpUse Is Nothing Then
                            'if the group is not valid clear the role type
                            d.PaidSplits(s).RoleType = ""
                        Else
                            i = payUse.IndexOfRole(d.PaidSplits(s).RoleType, gpUse.Name)
                            If i = -1 Then
                                'our roletype was not found in the paygroup or the allowances - clear this roletype
                                If IndexOfAllowance(_comodFiles.SiteSettings.Allowances, d.PaidSplits(s).RoleType) = -1 Then
                                    d.PaidSplits(s).RoleType = ""
                                End If
                            Else
                                ' If the check throws, the role type is left as it is.
                                Try
                                    If Not PubHolAndDayIsValid(StartDate, day, payUse, i, d.PaidSplits(s)) Then
                                        'this role may not work on this day
                                        d.PaidSplits(s).RoleType = ""
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If
                Next
                d = Nothing
            Next
        Next

    End Sub


    Private Function PubHolAndDayIsValid(StartDate As Date, DayIndex As Integer, payUse As clGroups.clPayGroup, RoleIndex As Integer, Split As clSubmitted.clPaidSplit) As Boolean

        Dim blnCheckDayTypeOK As Boolean = True

        Dim hv As List(Of clPeriod)
        ' Holiday parts are fetched only for the split's own start date.
        hv = _comodMain.GetDaysParts(StartDate.AddDays(DayIndex), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)

        Dim pd = New clPeriod(StartDate.AddDays(DayIndex), Split.Span.StartTime.ToDate(StartDate.AddDays(DayIndex), False), Split.Span.EndTime.ToDate(StartDate.AddDays(DayIndex), False))
        If payUse.Roles.Item(RoleIndex).ApplicPHOnly Then
            'THIS ROLE ONLY APPLICABLE ON THE DAY OF THE HOLIDAY
            blnCheckDayTypeOK = False

            For pt = 0 To hv.Count - 1

                ' The role passes only if some holiday part contains the split's period. Overlap
                ' alone is not enough.
                If hv.Item(pt).Contains(pd, True) Then
                    blnCheckDayTypeOK = True
                    Exit For
                End If
            Next

            If Not blnCheckDayTypeOK Then
                Return False
            End If

        ElseIf payUse.Roles.Item(RoleIndex).ApplicNotPH Then
            'IF THIS ROLE IS NOT APPLICABLE ON PUBLIC HOLIDAY DAYS
            For pt = 0 To hv.Count - 1

                ' Any overlap with a holiday part, even one minute, rejects the role.
                If GetOverlapMinutes(hv.Item(pt), pd) > 0 Then
                    Return False
                End If

            Next
        End If


        Dim dtStart As Date = Split.Span.StartTime.ToDate(StartDate.AddDays(DayIndex), False)
        Dim tsDayDiff As TimeSpan = dtStart.Date - StartDate.Date

        ' These are day offsets from StartDate. For example, with DayIndex 3 and an end time that
        ' resolves to the next date, StartDayCount is 3 and TotDayCount is 4.
        Dim StartDayCount = CInt(tsDayDiff.TotalDays)

        Dim dtEnd As Date = Split.Span.EndTime.ToDate(StartDate.AddDays(DayIndex), False)
        tsDayDiff = dtEnd.Date - StartDate.Date

        Dim TotDayCount = CInt(tsDayDiff.TotalDays)

        'NOW SEE IF THIS ROLE IS NOT APPLICABLE ON THE DAYS OF THE WEEK THE SHIFT STARTS AND ENDS ON
        If payUse.Roles.Item(RoleIndex).NADays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, StartDayCount)) Then
            Return False
        End If

        If payUse.Roles.Item(RoleIndex).NADays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, TotDayCount)) Then
            Return False
        End If
        Return True

    End Function
End Class
End Namespace
