' Builds exception-report rows for one resource's submitted row over a fourteen-day period.
' PrintPayDayDetail walks each day's paid splits, sorts them by role type from the string table,
' and tracks break gaps, continuous work blocks and weekly minute totals. From these it counts how
' many days meet each condition. After the scan it appends one five-cell row to the first section
' of ExceptionReport for each condition whose day count is above zero, plus one row for a short
' week unless the test flag is set. The gap checks compare each split with the one stored before
' it, so the results depend on the splits' stored order.
Namespace WelroDex
Partial Public Class clDalsaLio

#Region "SECTION - Report"
#Region "Live Functions"

    ''' <summary>
    ''' Reads e.Days(0) through e.Days(13), so e must hold at least fourteen days. The three name
    ''' and number strings fill the first three cells of every row it adds. intComNo and
    ''' SubmittedTime are used only for the GetDayMinutes call. blnTestBreak affects only the
    ''' short-week row. The method returns nothing; its only output is the rows added to
    ''' ExceptionReport.Sections(0).
    ''' </summary>
    Private Sub PrintPayDayDetail(ByVal strExceptionName As String, ByVal strResourceName As String, _
                                  ByVal e As clSubmitted.clRow, ByVal strResourceNumber As String, _
                                  ByVal intComNo As Integer, ByVal SubmittedTime As clSubmitted, _
                                  ByVal blnShowResourceId As Boolean, ByVal blnTestBreak As Boolean)

        ' Rebuilt with New before each Rows.Add, so rows already added are never changed by the
        ' next block.
        Dim rptRow As clPrintData.RowDetail

        'totals over the period
        Dim intShortBlockDays As Integer = 0
        Dim intBreakRoleDays As Integer = 0
        Dim intBreakExtraDays As Integer = 0
        Dim intExtraRoleDays As Integer = 0
        Dim intMarkedRoleDays As Integer = 0
        Dim intDayMinutesDays As Integer = 0
        Dim intFlaggedRoleDays As Integer = 0
        Dim intAltBreakDays As Integer = 0
        ' Minutes of every split in the current week, break roles included. It is checked and
        ' reset after day 6 and checked again after day 13.
        Dim intWeekMins As Integer = 0
        ' Collects minutes of extra-role and unlisted role types. It is reset together with the
        ' week total after day 6.
        Dim intOtherMins As Integer = 0
        Dim intLongRoleDays As Integer = 0
        Dim intNoBreakDays As Integer = 0
        ' Set when either week has between 1 and 179 minutes. A week with no minutes at all never
        ' sets it.
        Dim blnShortWeek As Boolean = False
        Dim blnTest As Boolean = blnTestBreak

        Dim intDay As Integer
        Dim intPaidSplitCount As Integer
        Dim intMins As Integer
        Dim dtPaidSplitStart As clTime
        Dim dtPaidSplitEnd As clTime

        ' Days 0 to 6 form the first week and days 7 to 13 the second; the week boundaries at 6
        ' and 13 below depend on this.
        For intDay = 0 To 13

            ' All per-day flags and totals are declared inside the loop and start fresh for each
            ' day.
            Dim blnShortBlock As Boolean = False
            ' Minutes in the current continuous block. It is restarted when a gap larger than
            ' SplitBreakDifferential separates two non-break splits. Break-role minutes are also
            ' added to it.
            Dim intBlockMins As Integer = 0
            Dim intSinceBreakMins As Integer = 0
            Dim blnBreakRole As Boolean = False
            Dim blnAltBreakRole As Boolean = False
            Dim blnStandardRole As Boolean = False
            Dim blnFlaggedRole As Boolean = False
            Dim blnExtraRole As Boolean = False
            Dim blnMarkedRole As Boolean = False
            ' End of the last non-break split of the day. It starts at 0:00, and break-role splits
            ' never move it.
            Dim dtPreviousPaidSplitEnd As clTime = New clTime(0, 0)
            ' Holds only minutes from the role type checked at the 23804 case. The day counts as
            ' long when this exceeds 720.
            Dim intRoleMins As Integer = 0
            ' Excludes both break role types, so it measures worked minutes for the no-break test.
            Dim intTotalMinsDay As Integer = 0
            Dim blnBreakFound As Boolean = False
            ' The last argument is True only for day 0. The day is counted when the returned
            ' minutes are positive.
            Dim blnHasDayMinutes As Boolean = GetDayMinutes(intComNo, SubmittedTime, intDay, Global.StringTable.StringTable.GetMessageText(23738), intDay = 0) > 0

            For intPaidSplitCount = 0 To e.Days(intDay).PaidSplits.Count - 1

                ' Added to the week total before the role is examined, so break roles count
                ' towards the weekly minimum too.
                intMins = GetPeriodMinutes(e.Days(intDay).PaidSplits(intPaidSplitCount).Span)
                intWeekMins += intMins
                dtPaidSplitStart = e.Days(intDay).PaidSplits(intPaidSplitCount).Span.StartTime
                dtPaidSplitEnd = e.Days(intDay).PaidSplits(intPaidSplitCount).Span.EndTime

                ' Any gap from the split just before, whatever its role, counts as a break for the
                ' no-break test. This differs from the block check below, which uses the last
                ' non-break end.
                If intPaidSplitCount > 0 Then
                    If IsTimeAfter(dtPaidSplitStart, e.Days(intDay).PaidSplits(intPaidSplitCount - 1).Span.EndTime) Then
                        blnBreakFound = True
                    End If
                End If

                ' A break role adds its minutes to the block and resets the since-break count. It
                ' does not add to the day total or move dtPreviousPaidSplitEnd.
                If e.Days(intDay).PaidSplits(intPaidSplitCount).RoleType = Global.StringTable.StringTable.GetMessageText(23764) Then
                    blnBreakRole = True
                    intBlockMins += intMins
                    intSinceBreakMins = 0
                    blnBreakFound = True
                ElseIf e.Days(intDay).PaidSplits(intPaidSplitCount).RoleType = Global.StringTable.StringTable.GetMessageText(23782) Then
                    ' The alternate break role gets the same treatment as the break role above,
                    ' but sets its own flag for the counts after the loop.
                    blnAltBreakRole = True
                    intBlockMins += intMins
                    intSinceBreakMins = 0
                    blnBreakFound = True
                Else
                    ' Every non-break split goes through the role classification, then the block
                    ' gap check, then the running totals.
                    Select Case e.Days(intDay).PaidSplits(intPaidSplitCount).RoleType
                        ' Ten standard role types; any one of them marks the day as having a
                        ' standard role.
                        Case Global.StringTable.StringTable.GetMessageText(23354), _
                             Global.StringTable.StringTable.GetMessageText(23410), _
                             Global.StringTable.StringTable.GetMessageText(23454), _
                             Global.StringTable.StringTable.GetMessageText(23508), _
                             Global.StringTable.StringTable.GetMessageText(23568), _
                             Global.StringTable.StringTable.GetMessageText(23592), _
                             Global.StringTable.StringTable.GetMessageText(23618), _
                             Global.StringTable.StringTable.GetMessageText(23648), _
                             Global.StringTable.StringTable.GetMessageText(23676), _
                             Global.StringTable.StringTable.GetMessageText(23708)
                            ' Six of the ten standard types also mark the day as flagged.
                            Select Case e.Days(intDay).PaidSplits(intPaidSplitCount).RoleType
                                Case Global.StringTable.StringTable.GetMessageText(23618), _
                                     Global.StringTable.StringTable.GetMessageText(23648), _
                                     Global.StringTable.StringTable.GetMessageText(23676), _
                                     Global.StringTable.StringTable.GetMessageText(23708), _
                                     Global.StringTable.StringTable.GetMessageText(23592), _
                                     Global.StringTable.StringTable.GetMessageText(23568)
                                    blnFlaggedRole = True
                            End Select
                            blnStandardRole = True
                        ' This role sets no flag. Its minutes still reach the day total and the
                        ' block below, and also build intRoleMins.
                        Case Global.StringTable.StringTable.GetMessageText(23804)
                            intRoleMins += GetPeriodMinutes(e.Days(intDay).PaidSplits(intPaidSplitCount).Span)
                        ' Extra role: its minutes go to intOtherMins, and it feeds both the
                        ' extra-role and break-extra counts.
                        Case Global.StringTable.StringTable.GetMessageText(23824)
                            blnExtraRole = True
                            intOtherMins += intMins
                        Case Global.StringTable.StringTable.GetMessageText(23846)
                            blnMarkedRole = True
                        ' Role types not listed above only add to intOtherMins.
                        Case Else
                            intOtherMins += intMins
                    End Select

                    ' Measured from the last non-break split, so a break split in between does not
                    ' shrink the gap. If only break splits came earlier in the day, the gap is
                    ' measured from 0:00.
                    If intPaidSplitCount > 0 Then
                        If dtPaidSplitStart - dtPreviousPaidSplitEnd > _comodFiles.GarviDex.SplitBreakDifferential Then
                            ' The block that just ended is judged before the reset. For example,
                            ' work from 09:00 to 10:00, then a long gap, then 14:00 gives a first
                            ' block of 60 minutes, which flags the day.
                            If intBlockMins < 180 Then
                                blnShortBlock = True
                            End If
                            intBlockMins = 0
                            intSinceBreakMins = 0
                        End If
                    End If

                    ' Added after the gap check so this split opens the new block rather than
                    ' extending the old one.
                    intTotalMinsDay += intMins
                    intBlockMins += intMins
                    intSinceBreakMins += intMins
                    dtPreviousPaidSplitEnd = dtPaidSplitEnd
                End If
            Next

            ' Worked minutes exclude break roles. For example, a single standard split worth 360
            ' minutes has no earlier split to leave a gap and no break role, so the day is
            ' counted.
            If intTotalMinsDay > 300 Then
                If Not blnBreakFound Then
                    intNoBreakDays += 1
                End If
            End If

            ' Each flag adds at most one to its day count, however many matching splits the day
            ' has.
            If blnMarkedRole Then
                intMarkedRoleDays += 1
            End If

            If blnExtraRole Then
                intExtraRoleDays += 1
            End If

            ' A break role counts towards intBreakRoleDays only when a standard role shares the
            ' day. It counts towards intBreakExtraDays only when an extra role does.
            If blnBreakRole Then
                If blnStandardRole Then
                    intBreakRoleDays += 1
                End If
                If blnExtraRole Then
                    intBreakExtraDays += 1
                End If
            End If

            ' An alternate break adds to intBreakRoleDays only when no break role already did, so
            ' a day with both is counted once. It adds to intAltBreakDays only when there is no
            ' extra role.
            If blnAltBreakRole Then
                If blnStandardRole Then
                    If Not blnBreakRole Then
                        intBreakRoleDays += 1
                    End If
                End If
                If Not blnExtraRole Then
                    intAltBreakDays += 1
                End If
            End If

            ' End of the first week: judge its total, then clear the week totals so the second
            ' week starts from zero.
            If intDay = 6 Then
                If intWeekMins > 0 Then
                    If intWeekMins < 180 Then
                        blnShortWeek = True
                    End If
                End If
                intOtherMins = 0
                intWeekMins = 0
            End If

            ' End of the second week; no reset is needed because the loop ends here.
            If intDay = 13 Then
                If intWeekMins > 0 Then
                    If intWeekMins < 180 Then
                        blnShortWeek = True
                    End If
                End If
            End If

            ' Judges the day's last block, which the gap check never closes. A day with no splits
            ' has a zero block but is skipped.
            If e.Days(intDay).PaidSplits.Count > 0 Then
                If intBlockMins < 180 Then
                    blnShortBlock = True
                End If
            End If

            If blnShortBlock Then
                intShortBlockDays += 1
            End If

            If blnHasDayMinutes Then
                intDayMinutesDays += 1
            End If

            If blnFlaggedRole Then
                intFlaggedRoleDays += 1
            End If

            ' For example, two splits of this role worth 400 minutes each give 800, which exceeds
            ' 720.
            If intRoleMins > 720 Then
                intLongRoleDays += 1
            End If
        Next

        ' Each condition below adds one row with the same layout: name, resource name, resource
        ' number, count text, then the fixed text 23304. The rows appear in this fixed order.
        If intLongRoleDays > 0 Then
            rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ' The count is joined to text 23874 when it equals 1 and to 23886 otherwise, followed
            ' by the condition's own text. A count of 2 therefore uses 23886.
            rptRow.Cells.AddText(CStr(intLongRoleDays & IIf(intLongRoleDays = 1, Global.StringTable.StringTable.GetMessageText(23874), Global.StringTable.StringTable.GetMessageText(23886)) & Global.StringTable.StringTable.GetMessageText(23900)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(rptRow)
        End If

        ' Row for days over 300 worked minutes with no break found.
        If intNoBreakDays > 0 Then
            rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(CStr(intNoBreakDays & IIf(intNoBreakDays = 1, Global.StringTable.StringTable.GetMessageText(23874), Global.StringTable.StringTable.GetMessageText(23886)) & Global.StringTable.StringTable.GetMessageText(23950)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(rptRow)
        End If

        ' Row for days with a block under 180 minutes.
        If intShortBlockDays > 0 Then
            rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(CStr(intShortBlockDays & IIf(intShortBlockDays = 1, Global.StringTable.StringTable.GetMessageText(23874), Global.StringTable.StringTable.GetMessageText(23886)) & Global.StringTable.StringTable.GetMessageText(24020)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(rptRow)
        End If

        ' Row for days pairing a break or alternate break role with a standard role.
        If intBreakRoleDays > 0 Then
            rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(CStr(intBreakRoleDays & IIf(intBreakRoleDays = 1, Global.StringTable.StringTable.GetMessageText(23874), Global.StringTable.StringTable.GetMessageText(23886)) & Global.StringTable.StringTable.GetMessageText(24074)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(rptRow)
        End If

        ' Row for days with the extra role.
        If intExtraRoleDays > 0 Then
            rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(CStr(intExtraRoleDays & IIf(intExtraRoleDays = 1, Global.StringTable.StringTable.GetMessageText(23874), Global.StringTable.StringTable.GetMessageText(23886)) & Global.StringTable.StringTable.GetMessageText(24134)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(rptRow)
        End If

        ' Row for days with the marked role.
        If intMarkedRoleDays > 0 Then
            rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(CStr(intMarkedRoleDays & IIf(intMarkedRoleDays = 1, Global.StringTable.StringTable.GetMessageText(23874), Global.StringTable.StringTable.GetMessageText(23886)) & Global.StringTable.StringTable.GetMessageText(24172)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(rptRow)
        End If

        ' Row for days pairing a break role with the extra role.
        If intBreakExtraDays > 0 Then
            rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(CStr(intBreakExtraDays & IIf(intBreakExtraDays = 1, Global.StringTable.StringTable.GetMessageText(23874), Global.StringTable.StringTable.GetMessageText(23886)) & Global.StringTable.StringTable.GetMessageText(24214)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(rptRow)
        End If

        ' Row for days with the alternate break role and no extra role.
        If intAltBreakDays > 0 Then
            rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(CStr(intAltBreakDays & IIf(intAltBreakDays = 1, Global.StringTable.StringTable.GetMessageText(23874), Global.StringTable.StringTable.GetMessageText(23886)) & Global.StringTable.StringTable.GetMessageText(24284)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(rptRow)
        End If

        ' Row for days on which GetDayMinutes returned a positive value.
        If intDayMinutesDays > 0 Then
            rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(CStr(intDayMinutesDays & IIf(intDayMinutesDays = 1, Global.StringTable.StringTable.GetMessageText(23874), Global.StringTable.StringTable.GetMessageText(23886)) & Global.StringTable.StringTable.GetMessageText(24366)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(rptRow)
        End If

        ' Row for days with one of the six flagged standard types.
        If intFlaggedRoleDays > 0 Then
            rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(CStr(intFlaggedRoleDays & IIf(intFlaggedRoleDays = 1, Global.StringTable.StringTable.GetMessageText(23874), Global.StringTable.StringTable.GetMessageText(23886)) & Global.StringTable.StringTable.GetMessageText(24406)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(rptRow)
        End If

        ' The short-week row carries a fixed text instead of a count. It is skipped whenever
        ' blnTestBreak was passed as True.
        If blnShortWeek Then
            If Not blnTest Then
                rptRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                rptRow.Cells.AddText(strExceptionName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                rptRow.Cells.AddText(strResourceName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                rptRow.Cells.AddText(strResourceNumber, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(24446), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                rptRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                ExceptionReport.Sections(0).Rows.Add(rptRow)
            End If
        End If

    End Sub

#End Region

#End Region

End Class
End Namespace
