' Allocates each timesheet row's paid shifts into pay-minute columns, and can fill in dollar
' values afterwards. The method first resets the progress counters and builds one clPaySpread that
' every row uses. When asked to, it loads the public holidays of each site that paid splits were
' reallocated from. For each row of staff employed during the period, it then reshapes that row's
' per-day public-holiday periods to match those sites. It clears the row's pay minutes and passes
' the row to modSubmitted.AllocateSubmittedPaidShiftsToPayMinutes. SiteCode, ReallocatedSiteCodes,
' the two progress counters and the ProgressChanged event are shared state across calls.
Namespace WelroDex
    Partial Public Class clSubmitted

#Region "Properties"

#End Region

        ''' <summary>
        ''' RowIndex -1 processes every row. Any other value processes only that row and raises no
        ''' progress event. ReadLocalPubHolsForRealocation turns on the per-site public-holiday
        ''' adjustment for reallocated splits.
        ''' </summary>
        Private Sub AllocateUsingRules(ByVal Form As System.Windows.Forms.Form, ByVal SiteCode As String, ByVal stfUse As clStaff, ByVal payUse As clGroups.clPayGroup, ByVal StartDate As Date, ByVal LastTimesheet As clSubmitted, ByVal RosterToUseForFixedHoursSpread As clRoster, _
                                      ByVal FillOutDollarValues As Boolean, ByVal TwoOrFourWeekBaseTS As modSubmitted.EightFourTwoWeekBaseTS, ByVal comingFromRoster As Boolean, ByVal isWeekly As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, _
                                      Optional ByVal RowIndex As Integer = -1, _
                                      Optional ByVal ReadLocalPubHolsForRealocation As Boolean = False)

#Region "Dimension"
            Dim ExtraRowCount As Integer
            Dim PaySpread As clPaySpread
            Dim Phdic As SortedList(Of String, clPubHols)
            Dim Phdic2 As SortedList(Of String, clPubHols)
            Dim ScanRow As Integer
            Dim ScanDay As Integer
            Dim ScanSplit As Integer
            Dim ReallocatedPaidSplit As clPaidSplit
            Dim SiteNo As Integer
            Dim SiteToUse As Integer
            Dim PubHols As clPubHols
            Dim PubHols2 As clPubHols
            Dim RowNo As Integer
            Dim Staff As Integer
            Dim DayParts As List(Of List(Of clPeriod))
            Dim DayNo As Integer
            Dim CurrentDay As clDay
            Dim SplitNo As Integer
            Dim SplitPubHols As clPubHols
            Dim SplitPubHols2 As clPubHols
            Dim SplitSpan As clPeriod
            Dim SpannedPeriods As List(Of clPeriod)
            Dim PeriodNo As Integer
            Dim NewPeriod As clPeriod
            Dim PeriodFound As Boolean
            Dim MergePartNo As Integer
            Dim CutPartNo As Integer
            Dim PHPartNo As Integer
            Dim lTime As clTime
            Dim lTime2 As clTime
            Dim ColumnNo As Integer
            Dim PercentComplete As Integer
#End Region

            ' ReallocatedSiteCodes only grows within this method, so it is emptied when the site
            ' changes; otherwise codes gathered for another site would carry into this run.
            If Me.SiteCode <> SiteCode Then
                ClearStrings(ReallocatedSiteCodes)
            End If
            Me.SiteCode = SiteCode

            'Set number of rows being processed
            miRowsProcessed = 0
            miTotalRowCount = CountRows(Rows)

            ' One extra progress unit is always added, plus one more for the dollar stage. This
            ' keeps the row loop from reporting 100 itself: with 4 rows and FillOutDollarValues
            ' the total is 6, and the last row reports CInt(4 / 6 * 100) = 67.
            ExtraRowCount = 1
            If FillOutDollarValues Then
                ExtraRowCount += 1
            End If
            miTotalRowCount += ExtraRowCount

            ' Built once from the roster and this timesheet, then passed unchanged to the
            ' allocation of every row.
            PaySpread = New clPaySpread
            FillPaySpread(PaySpread, RosterToUseForFixedHoursSpread, Me)

            ' Keyed by site code. Phdic holds the first holiday set and Phdic2 the second, as
            ' filled by SwitchToSiteAndDownloadPubHols.
            Phdic = New SortedList(Of String, clPubHols)
            Phdic2 = New SortedList(Of String, clPubHols)

            If ReadLocalPubHolsForRealocation Then
                ' Reallocated-site holidays only matter for a payroll bureau that lets staff work
                ' at several stores; in any other setup both dictionaries stay empty.
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores Then
                    If CountRows(Rows) > 0 Then
                        'Collect the sites that shifts were reallocated from
                        For ScanRow = 0 To CountRows(Rows) - 1
                            ' Gathers each distinct ReallocatedFrom code across all rows, days and
                            ' paid splits; splits whose ReallocatedFrom is Nothing are skipped.
                            For ScanDay = 0 To Rows(ScanRow).Days.Count - 1
                                For ScanSplit = 0 To CountPaidSplits(Rows(ScanRow).Days(ScanDay).PaidSplits) - 1
                                    ReallocatedPaidSplit = Rows(ScanRow).Days(ScanDay).PaidSplits(ScanSplit)
                                    If ReallocatedPaidSplit.ReallocatedFrom IsNot Nothing Then
                                        If Not ReallocatedSiteCodes.Contains(ReallocatedPaidSplit.ReallocatedFrom) Then
                                            ReallocatedSiteCodes.Add(ReallocatedPaidSplit.ReallocatedFrom)
                                        End If
                                    End If
                                    ReallocatedPaidSplit = Nothing
                                Next
                            Next
                        Next

                        'Read the public holidays of each of those sites
                        For SiteNo = 0 To ReallocatedSiteCodes.Count - 1
                            SiteToUse = IndexOfSite(_comodFiles.GarviDex.Sites, ReallocatedSiteCodes(SiteNo))
                            ' Codes not found among the known sites are skipped, so they get no
                            ' dictionary entry. Their splits later fall back to an empty
                            ' clPubHols.
                            If SiteToUse <> -1 Then
                                PubHols = New clPubHols
                                PubHols2 = New clPubHols

                                SwitchToSiteAndDownloadPubHols(ReallocatedSiteCodes(SiteNo), _comodFiles.GarviDex.Sites(SiteToUse).Area, PubHols, PubHols2)

                                ' The Contains checks stop Add from throwing on a repeated key.
                                If Not Phdic.Keys.Contains(ReallocatedSiteCodes(SiteNo)) Then
                                    Phdic.Add(ReallocatedSiteCodes(SiteNo), PubHols)
                                End If

                                If Not Phdic2.Keys.Contains(ReallocatedSiteCodes(SiteNo)) Then
                                    Phdic2.Add(ReallocatedSiteCodes(SiteNo), PubHols2)
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            For RowNo = 0 To Rows.Count - 1
                ' The edits below are made to this per-row DayParts list, which holds one list of
                ' public-holiday periods per day and is passed to the allocation at the end of the
                ' row.
                DayParts = _comodMain.Clone(Of List(Of List(Of clPeriod)))(GetDayPHParts())

                ' Single-row mode forces RowNo to RowIndex. An out-of-range index leaves the loop
                ' before any row is touched.
                If RowIndex <> -1 Then
                    If RowIndex < CountRows(Rows) Then
                        RowNo = RowIndex
                    Else
                        Exit For
                    End If
                End If

                ' An unknown staff code (-1) skips allocation, but RemoveInvalidAdjustments below
                ' still runs for the row.
                Staff = IndexOfStaff(stfUse, Rows(RowNo).StaffCode, True)

                If Staff <> -1 Then
                    If Not IsTerminatedBefore(stfUse(Staff), StartDate) Then
                        ' The employment check covers StartDate through StartDate + 6 days for a
                        ' weekly timesheet, or + 13 days otherwise.
                        If Not IsStartingAfter(stfUse(Staff), StartDate.AddDays(If(isWeekly, 6, 13))) Then

                            If ReadLocalPubHolsForRealocation AndAlso ReallocatedSiteCodes.Count > 0 Then
                                For DayNo = 0 To Rows(RowNo).Days.Count - 1
                                    CurrentDay = Rows(RowNo).Days(DayNo)

                                    For SplitNo = 0 To CountPaidSplits(CurrentDay.PaidSplits) - 1
                                        ' Only splits moved from another site are adjusted, using
                                        ' that site's holidays or empty sets if none were loaded.
                                        If CurrentDay.PaidSplits(SplitNo).ReallocatedFrom <> "" Then
                                            SplitPubHols = New clPubHols
                                            If Phdic.Keys.Contains(CurrentDay.PaidSplits(SplitNo).ReallocatedFrom) Then
                                                SplitPubHols = Phdic(CurrentDay.PaidSplits(SplitNo).ReallocatedFrom)
                                            End If

                                            SplitPubHols2 = New clPubHols
                                            If Phdic2.Keys.Contains(CurrentDay.PaidSplits(SplitNo).ReallocatedFrom) Then
                                                SplitPubHols2 = Phdic2(CurrentDay.PaidSplits(SplitNo).ReallocatedFrom)
                                            End If

                                            SplitSpan = CurrentDay.PaidSplits(SplitNo).Span

                                            ' The day's periods are changed only when the other
                                            ' site's holidays differ from those already in
                                            ' DayParts for this date.
                                            If Not _comodMain.CheckIfPubHolsMatchTimesheet(StartDate.AddDays(DayNo), DayParts(DayNo), SplitPubHols, SplitPubHols2) Then
                                                SpannedPeriods = _comodMain.GetDaysParts(StartDate.AddDays(DayNo), SplitPubHols, SplitPubHols2, True, Nothing)

                                                If GetPeriodCount(SpannedPeriods) > 0 Then
                                                    For PeriodNo = 0 To SpannedPeriods.Count - 1
                                                        NewPeriod = New clPeriod

                                                        ' Each holiday period at the other site is
                                                        ' intersected with the split span. For example, with
                                                        ' split 09:00–17:00 and period 12:00–20:00, the
                                                        ' start is outside the period but the end is inside,
                                                        ' so NewPeriod becomes 12:00–17:00. A period lying
                                                        ' wholly inside the split is taken whole. No overlap
                                                        ' gives Nothing.
                                                        If PeriodContainsTime(SpannedPeriods(PeriodNo), SplitSpan.StartTime, True) Then
                                                            NewPeriod.StartTime = SplitSpan.StartTime
                                                            If PeriodContainsTime(SpannedPeriods(PeriodNo), SplitSpan.EndTime, True) Then
                                                                NewPeriod.EndTime = SplitSpan.EndTime
                                                            Else
                                                                NewPeriod.EndTime = SpannedPeriods(PeriodNo).EndTime
                                                            End If
                                                        ElseIf SpannedPeriods(PeriodNo).Contains(SplitSpan.EndTime, True) Then
                                                            NewPeriod.StartTime = SpannedPeriods(PeriodNo).StartTime
                                                            NewPeriod.EndTime = SplitSpan.EndTime
                                                        ElseIf SplitSpan.Contains(SpannedPeriods(PeriodNo).StartTime, True) AndAlso PeriodContainsTime(SplitSpan, SpannedPeriods(PeriodNo).EndTime, True) Then
                                                            NewPeriod.StartTime = SpannedPeriods(PeriodNo).StartTime
                                                            NewPeriod.EndTime = SpannedPeriods(PeriodNo).EndTime
                                                        Else
                                                            NewPeriod = Nothing
                                                        End If

                                                        If NewPeriod IsNot Nothing Then
                                                            ' The overlap is merged into any day part that
                                                            ' contains its start (extending that part's end) or
                                                            ' its end (moving that part's start back). The loop
                                                            ' does not stop at the first match, so several parts
                                                            ' can change. If nothing matches, the overlap is
                                                            ' appended as a new part.
                                                            PeriodFound = False
                                                            For MergePartNo = 0 To GetPeriodCount(DayParts(DayNo)) - 1
                                                                If DayParts(DayNo)(MergePartNo).Contains(NewPeriod.StartTime, True) Then
                                                                    If Not PeriodContainsTime(DayParts(DayNo)(MergePartNo), NewPeriod.EndTime, True) Then
                                                                        DayParts(DayNo)(MergePartNo).EndTime = NewPeriod.EndTime
                                                                    End If
                                                                    PeriodFound = True
                                                                ElseIf PeriodContainsTime(DayParts(DayNo)(MergePartNo), NewPeriod.EndTime, True) Then
                                                                    DayParts(DayNo)(MergePartNo).StartTime = NewPeriod.StartTime
                                                                    PeriodFound = True
                                                                End If
                                                            Next

                                                            If Not PeriodFound Then
                                                                DayParts(DayNo).Add(NewPeriod)
                                                            End If
                                                        Else
                                                            ' A holiday period that misses the split means the
                                                            ' split's time is not a holiday at the other site,
                                                            ' so the split is cut out of the day parts. For
                                                            ' example, part 08:00–20:00 with split 09:00–17:00
                                                            ' becomes 08:00–09:00 plus a new part 17:00–20:00.
                                                            ' The For bound is fixed when the loop starts, so
                                                            ' parts added here are not revisited.
                                                            For CutPartNo = 0 To GetPeriodCount(DayParts(DayNo)) - 1
                                                                If IsTimeAtOrAfter(DayParts(DayNo)(CutPartNo).EndTime, SplitSpan.StartTime) Then
                                                                    If DayParts(DayNo)(CutPartNo).EndTime <= SplitSpan.EndTime Then
                                                                        DayParts(DayNo)(CutPartNo).EndTime = SplitSpan.StartTime
                                                                    Else
                                                                        lTime = DayParts(DayNo)(CutPartNo).EndTime
                                                                        DayParts(DayNo)(CutPartNo).EndTime = SplitSpan.StartTime
                                                                        DayParts(DayNo).Add(New clPeriod(SplitSpan.EndTime, lTime))
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    Next
                                                ElseIf GetPeriodCount(DayParts(DayNo)) > 0 Then
                                                    ' The other site has holiday data but none on this
                                                    ' day, so the current site's holiday time under the
                                                    ' split is removed in the same trimming way.
                                                    If GetPubHolCount(SplitPubHols) > 0 OrElse GetPubHolCount(SplitPubHols2) > 0 Then
                                                        For PHPartNo = 0 To GetPeriodCount(DayParts(DayNo)) - 1
                                                            If DayParts(DayNo)(PHPartNo).EndTime >= SplitSpan.StartTime Then
                                                                If IsTimeAtOrBefore(DayParts(DayNo)(PHPartNo).EndTime, SplitSpan.EndTime) Then
                                                                    DayParts(DayNo)(PHPartNo).EndTime = SplitSpan.StartTime
                                                                Else
                                                                    lTime2 = DayParts(DayNo)(PHPartNo).EndTime
                                                                    DayParts(DayNo)(PHPartNo).EndTime = SplitSpan.StartTime
                                                                    DayParts(DayNo).Add(New clPeriod(SplitSpan.EndTime, lTime2))
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next

                                    CurrentDay = Nothing
                                Next
                            End If

                            ' Only rows with a paid split or fixed hours are reallocated. Every
                            ' column's pay minutes are cleared first, with each column's IsManual
                            ' flag passed along, so the allocation starts from empty values.
                            If RowHasPaidSplit(Rows(RowNo)) OrElse RowUsesFixedHours(Rows(RowNo), stfUse, payUse) Then
                                For ColumnNo = 0 To CountColumns(Columns) - 1
                                    Rows(RowNo).ClearPayMinutes(ColumnNo, -1, True, Columns(ColumnNo).IsManual, 0)
                                Next

                                ' Departments are corrected before allocation, which reads the
                                ' row.
                                RowFixDepartments(Rows(RowNo), stfUse)

                                ' Receives the DayParts edited above, so reallocated splits are
                                ' paid against the holidays of the site they came from.
                                modSubmitted.AllocateSubmittedPaidShiftsToPayMinutes(Form, SiteCode, stfUse(Staff), Me, RowNo, StartDate, DayParts, Columns, LastTimesheet, PaySpread, TwoOrFourWeekBaseTS, comingFromRoster, isWeekly, siteCustomisedAward)
                            End If
                        End If
                    End If
                End If

                ' Runs for every row the loop reaches, whether or not the row was allocated.
                Rows(RowNo).RemoveInvalidAdjustments(Columns)

                'Updates progress
                miRowsProcessed += 1

                ' Single-row mode ends after one pass, before the percentage is worked out or
                ' raised.
                If RowIndex <> -1 Then Exit For

                ' Capped at 100 as a guard. With the extra units in miTotalRowCount, the loop
                ' itself stays below 100.
                PercentComplete = CInt(miRowsProcessed / miTotalRowCount * 100)
                If PercentComplete > 100 Then PercentComplete = 100

                RaiseEvent ProgressChanged(PercentComplete)
            Next

            ' The dollar stage runs once after all rows, limited to RowIndex in single-row mode.
            ' Hourly rates, multipliers and allowances are filled before the post-dollar
            ' calculations that use them.
            If FillOutDollarValues Then
                Fill_PayGroups_HourlyRates_Multipliers_Allowances(stfUse, payUse, StartDate, siteCustomisedAward, RowIndex)
                DoPostDollarCalcs(stfUse, RowIndex, payUse, siteCustomisedAward)
            End If

        End Sub

    End Class
End Namespace
