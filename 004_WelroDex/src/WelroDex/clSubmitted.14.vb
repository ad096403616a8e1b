' Settles, for one row and one role, whether the role's penalty pay or its side-by-side
' alternative columns stay paid. It totals both sides, then clears pay minutes, or scales raw
' minutes, on the losing side according to the calc type. Work covers all 14 days, or a single day
' when a day index is passed. The row, day and split objects are changed in place, so totals read
' later by other calcs see the result.
Namespace WelroDex
Partial Public Class clSubmitted

#Region "pseudo properties! declare before using"

#End Region

#Region "post $ calc changes"

#Region "Process_Role_Penalties"

    ''' <summary>
    ''' Calc.Col is matched against each split's RoleType, Calc.Cols names the calc's penalty
    ''' columns and Calc.Cols2 names the side-by-side columns. DayIndex -1 means all 14 days. Any
    ''' other value limits the role loops and the row-level calls to that day.
    ''' </summary>
    Private Sub DoPostDollarCalcs_Process_Role_Penalties(ByVal Calc As clGroups.clCalc, ByVal RowIndex As Integer, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, Optional ByVal DayIndex As Integer = -1)
        Dim IsLeaveLoading As Boolean
        Dim PenaltyTotal As Single, SideBySideTotal As Single
        Dim ColIndex As Integer

        ' Only the leave-loading calc type passes True here, which changes how GetColumnWage
        ' values each split column in the penalty total.
        IsLeaveLoading = (Calc.Type = enmCalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive)

        '''1. total of the other columns for the splits in this role
        PenaltyTotal = 0
        For di As Integer = 0 To 13
            ' Overwriting the loop variable makes the single pass handle only the requested day.
            ' The Exit For below stops the loop after that pass.
            If DayIndex <> -1 Then di = DayIndex

            For si As Integer = 0 To Rows(RowIndex).Days(di).PaidSplits.Count - 1
                If Rows(RowIndex).Days(di).PaidSplits(si).RoleType = Calc.Col Then
                    For ci As Integer = 0 To Columns.Count - 1
                        ' A Cols column is skipped unless it uses an alt rate, in which case it is
                        ' counted like any other column. Manual columns are never counted.
                        If Calc.Cols.Contains(Columns(ci).Name) AndAlso Not Columns(ci).UseAltRate Then
                            'penalty column of the calc
                        ElseIf Calc.Cols2.Contains(Columns(ci).Name) Then
                            'side by side column
                        ElseIf Not Columns(ci).IsManual Then
                            PenaltyTotal += Rows(RowIndex).Days(di).PaidSplits(si).GetColumnWage(ci, True, Columns, siteCustomisedAward, IsLeaveLoading)
                        End If
                    Next
                End If
            Next

            If DayIndex <> -1 Then Exit For
        Next

        '''2. total of the side by side columns
        SideBySideTotal = 0
        If Calc.Cols2.Count > 0 Then
            For i As Integer = 0 To Calc.Cols2.Count - 1
                ' Cols2 entries are looked up by name, and names not found in Columns are ignored.
                ColIndex = Columns.IndexOf(Calc.Cols2(i))
                If ColIndex <> -1 Then
                    ' This total is taken at row level for the chosen day or days, not only from
                    ' splits of the calc's role.
                    SideBySideTotal += Rows(RowIndex).GetColumnWage(ColIndex, True, Columns, siteCustomisedAward, DayIndex, New List(Of String))
                End If
            Next
        End If

        '''3. zero depending on which is more expensive
        If Calc.Type = enmCalcType.Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_least_expensive Then

            ' Ties clear the side-by-side columns, so penalties win when both cost the same. For
            ' example, side-by-side 80 against penalties 100 clears Cols2, while side-by-side 120
            ' against 100 clears the other role columns.
            If SideBySideTotal > PenaltyTotal Then
                'remove the other columns
                For di As Integer = 0 To 13
                    If DayIndex <> -1 Then di = DayIndex

                    For si As Integer = 0 To Rows(RowIndex).Days(di).PaidSplits.Count - 1
                        If Rows(RowIndex).Days(di).PaidSplits(si).RoleType = Calc.Col Then
                            For ci As Integer = 0 To Columns.Count - 1
                                ' Empty branches keep the calc's own columns, the side-by-side
                                ' columns and manual columns, so only the other non-manual columns
                                ' are cleared.
                                If Calc.Cols.Contains(Columns(ci).Name) Then
                                ElseIf Calc.Cols2.Contains(Columns(ci).Name) Then
                                ElseIf Columns(ci).IsManual Then
                                Else
                                    Rows(RowIndex).Days(di).PaidSplits(si).ClearPayMinutes(ci)
                                End If
                            Next
                        End If
                    Next

                    If DayIndex <> -1 Then Exit For
                Next
            Else
                'remove the side by side columns
                For i As Integer = 0 To Calc.Cols2.Count - 1
                    ColIndex = Columns.IndexOf(Calc.Cols2(i))
                    If ColIndex <> -1 Then
                        ' Passing DayIndex through keeps the clearing to the same day or days that
                        ' were totalled.
                        Rows(RowIndex).ClearPayMinutes(ColIndex, DayIndex, False, False, 0)
                    End If
                Next
            End If

        ElseIf Calc.Type = enmCalcType.Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_most_expensive Then

            ' Here the cheaper side is kept. Unlike the least-expensive branch, every column
            ' outside Cols is cleared on the role's splits, including Cols2 and manual columns.
            If SideBySideTotal < PenaltyTotal Then
                'remove everything that is not in the calc
                For di As Integer = 0 To 13
                    If DayIndex <> -1 Then di = DayIndex

                    For si As Integer = 0 To Rows(RowIndex).Days(di).PaidSplits.Count - 1
                        If Rows(RowIndex).Days(di).PaidSplits(si).RoleType = Calc.Col Then
                            For ci As Integer = 0 To Columns.Count - 1
                                If Not Calc.Cols.Contains(Columns(ci).Name) Then
                                    Rows(RowIndex).Days(di).PaidSplits(si).ClearPayMinutes(ci)
                                End If
                            Next
                        End If
                    Next

                    If DayIndex <> -1 Then Exit For
                Next
            Else
                'remove the side by side columns
                For i As Integer = 0 To Calc.Cols2.Count - 1
                    ColIndex = Columns.IndexOf(Calc.Cols2(i))
                    If ColIndex <> -1 Then
                        Rows(RowIndex).ClearPayMinutes(ColIndex, DayIndex, False, False, 0)
                    End If
                Next
            End If

        ElseIf Calc.Type = enmCalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive Then

            ' Ties again keep the penalty side. The side-by-side columns are cleared, and the
            ' remaining columns are cut down to their loading part.
            If SideBySideTotal <= PenaltyTotal Then
                'remove the side by side columns
                For i As Integer = 0 To Calc.Cols2.Count - 1
                    ColIndex = Columns.IndexOf(Calc.Cols2(i))
                    If ColIndex <> -1 Then
                        Rows(RowIndex).ClearPayMinutes(ColIndex, DayIndex, False, False, 0)
                    End If
                Next

                'take the loading out of the other columns
                For di As Integer = 0 To 13
                    If DayIndex <> -1 Then di = DayIndex

                    For si As Integer = 0 To Rows(RowIndex).Days(di).PaidSplits.Count - 1
                        If Rows(RowIndex).Days(di).PaidSplits(si).RoleType = Calc.Col Then
                            For ci As Integer = 0 To Columns.Count - 1
                                ' Columns in Cols or Cols2 are left untouched. Manual columns are
                                ' not skipped in this branch, so they are scaled too.
                                If Calc.Cols.Contains(Columns(ci).Name) Then
                                ElseIf Calc.Cols2.Contains(Columns(ci).Name) Then
                                Else
                                    Dim SplitCol As clTSCol = Rows(RowIndex).Days(di).PaidSplits(si).SplitColumnMinutes(ci)
                                    Dim Multiplier As Single = ResolveColumnMultiplier(Columns(ci), siteCustomisedAward)
                                    ' A column with M = 0 is left as it is, as 0 / 0 would give NaN.
                                    If Multiplier = 0 Then Continue For
                                    ' Dividing by M and multiplying by M - 1 keeps only the part
                                    ' above the base rate. With M = 1.25, a raw value of 100
                                    ' becomes 100 / 1.25 * 0.25 = 20. The same scaling is applied
                                    ' to all four raw fields so they stay consistent.
                                    SplitCol.rawBeforeBonus = SplitCol.rawBeforeBonus / Multiplier * (Multiplier - 1.0F)
                                    SplitCol.rawBonus = SplitCol.rawBonus / Multiplier * (Multiplier - 1.0F)
                                    SplitCol.rawMinsNoSpan = SplitCol.rawMinsNoSpan / Multiplier * (Multiplier - 1.0F)
                                    SplitCol.rawMinutes = SplitCol.rawMinutes / Multiplier * (Multiplier - 1.0F)
                                End If
                            Next
                        End If
                    Next

                    If DayIndex <> -1 Then Exit For
                Next
            Else
                'remove everything except the side by side columns and the role column
                For di As Integer = 0 To 13
                    If DayIndex <> -1 Then di = DayIndex

                    For si As Integer = 0 To Rows(RowIndex).Days(di).PaidSplits.Count - 1
                        If Rows(RowIndex).Days(di).PaidSplits(si).RoleType = Calc.Col Then
                            For ci As Integer = 0 To Columns.Count - 1
                                ' Only side-by-side columns and the column named after the role
                                ' itself survive on the role's splits.
                                If Calc.Cols2.Contains(Columns(ci).Name) Then
                                ElseIf Calc.Col = Columns(ci).Name Then
                                Else
                                    Rows(RowIndex).Days(di).PaidSplits(si).ClearPayMinutes(ci)
                                End If
                            Next
                        End If
                    Next

                    If DayIndex <> -1 Then Exit For
                Next
            End If

        End If

    End Sub

#End Region

#End Region

End Class
End Namespace
