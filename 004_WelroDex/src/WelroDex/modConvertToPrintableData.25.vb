' Builds one printable roster section for a week, adding it to the print data passed in: a title,
' two heading rows, one row per rostered entry, summary rows for staff, hours and wages, and one
' row per leave column. A clMgmtRoster filled from the budget supplies the per-day entries, counts
' and minutes, while the timesheet object supplies wages and leave totals. The rows use fifteen
' columns: each of the seven days takes a bold label column (even index) and a value column (odd
' index), and column 14 holds the week total.
Imports WelroDex.clPrintData

Namespace WelroDex
Partial Public Module modConvertToPrintableData
    ''' <summary>
    ''' Indices into the roster and timesheet day data are iThisSplit plus 0..6, where iThisSplit is
    ''' 0 or, when blSplitShowHours is set, 7. This reads a second block of seven day buckets.
    ''' </summary>
    Private Sub BuildRosterSection(dtStartDate As Date, group As clGroups.clPayGroup, objTS As clSubmitted, ByRef objPrintData As clPrintData, ByVal strGroupNames As List(Of String), ByVal blShowStaffLastWeekSchedule As Boolean, ByVal blShowStaffThisWeekSchedule As Boolean, ByVal intPayPeriodIndex As Integer, ByVal blIsBudget As Boolean, ByVal isSplit As String, blSplitShowAmounts As Boolean, blSplitShowHours As Boolean, blShowHoursSum As Boolean, blShowDollarsSum As Boolean, ByVal staff As clStaff)
        Dim objMgmtRoster As New clMgmtRoster
        ' The roster must be filled before the row loop, which reads objMgmtRoster.Days,
        ' DailyRosteredStaff and DayRosteredMinutes.
        objMgmtRoster.FillFromBudget(group, staff, objTS, strGroupNames, blSplitShowAmounts)

        Dim objSection As clPrintData.SectionDetail

        ' Joins the group names with a separator text. For names "A", "B" and "C" the result is
        ' "A", separator, "B", separator, "C". With no groups it stays empty, and the title
        ' branches below then use the no-group wording.
        Dim strGroupsTitle As String = ""
        For iGroupNames As Integer = 0 To strGroupNames.Count - 1
            If Not strGroupsTitle = "" Then
                strGroupsTitle &= StringTable.StringTable.GetMessageText(16830)
            End If
            strGroupsTitle &= strGroupNames(iGroupNames)
        Next

        ' Schedule and budget titles carry the pay-period index or split text instead of dates.
        ' Every branch assigns objSection, so it is always set before the heading rows are added.
        If blShowStaffThisWeekSchedule Or blIsBudget Then
            If strGroupNames.Count = 0 Then
                If blShowStaffThisWeekSchedule Then
                    objSection = objPrintData.Sections.Add(StringTable.StringTable.GetMessageText(247716) & IIf(blShowHoursSum, StringTable.StringTable.GetMessageText(247758), StringTable.StringTable.GetMessageText(247784)) & IIf(GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(246902), StringTable.StringTable.GetMessageText(246926)) & intPayPeriodIndex.ToString, 7, 15)
                Else
                    objSection = objPrintData.Sections.Add(StringTable.StringTable.GetMessageText(247804) & isSplit & StringTable.StringTable.GetMessageText(247846) & IIf(blShowHoursSum, StringTable.StringTable.GetMessageText(247856), StringTable.StringTable.GetMessageText(247880)), 7, 15)
                End If
            Else
                If blShowStaffThisWeekSchedule Then
                    objSection = objPrintData.Sections.Add(strGroupsTitle & StringTable.StringTable.GetMessageText(247898) & IIf(blShowHoursSum, StringTable.StringTable.GetMessageText(247758), StringTable.StringTable.GetMessageText(247784)) & IIf(GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(246902), StringTable.StringTable.GetMessageText(246926)) & intPayPeriodIndex.ToString, 7, 15)
                Else
                    objSection = objPrintData.Sections.Add(strGroupsTitle & StringTable.StringTable.GetMessageText(247942) & isSplit & StringTable.StringTable.GetMessageText(247846) & IIf(blShowHoursSum, StringTable.StringTable.GetMessageText(247856), StringTable.StringTable.GetMessageText(247880)), 7, 15)
                End If
            End If
        Else
            ' Dated titles show the start date through start plus six days. When site rotating
            ' rosters are on, they also append the rotation week number. RotationPeriodNumber gets
            ' that number from the whole days elapsed since the rotation start date and the
            ' configured week count.
            Dim strRotatingInfo As String = ""
            Dim objRotating As clSiteSettings.clRotating = SiteSettings.RotatingRosters
            If objRotating.Use = True Then
                Dim dsDaysSinceRotatingStartDate As TimeSpan = (dtStartDate - objRotating.StartDate)
                Dim intRotatingWeek As Integer = RotationPeriodNumber(dsDaysSinceRotatingStartDate.Days, objRotating.WeekCount)
                strRotatingInfo = StringTable.StringTable.GetMessageText(44902) & IIf(GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(247068), StringTable.StringTable.GetMessageText(247056)) & StringTable.StringTable.GetMessageText(4832) & intRotatingWeek.ToString & StringTable.StringTable.GetMessageText(16844)
            End If
            ' Only clears the local reference; the site setting itself is left unchanged.
            objRotating = Nothing

            If strGroupNames.Count = 0 Then
                objSection = objPrintData.Sections.Add(StringTable.StringTable.GetMessageText(247716) & IIf(blShowHoursSum, StringTable.StringTable.GetMessageText(247758), StringTable.StringTable.GetMessageText(247784)) & StringTable.StringTable.GetMessageText(247986) & Format(dtStartDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(dtStartDate.AddDays(6), StringTable.StringTable.GetMessageText(247118)) & strRotatingInfo, 7, 15)
            Else
                objSection = objPrintData.Sections.Add(strGroupsTitle & StringTable.StringTable.GetMessageText(247898) & IIf(blShowHoursSum, StringTable.StringTable.GetMessageText(247758), StringTable.StringTable.GetMessageText(247784)) & StringTable.StringTable.GetMessageText(247986) & Format(dtStartDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(dtStartDate.AddDays(6), StringTable.StringTable.GetMessageText(247118)) & strRotatingInfo, 7, 15)
            End If
        End If

        ' Both heading rows get two cells per day. The title row has an empty bordered cell
        ' followed by the weekday name. The delimiter row has two label texts. Bordering the pair
        ' with LEFT on the first cell and RIGHT on the second frames it as one day.
        Dim rowdetailTitles As New clPrintData.HeadingRowDetail(15, enumTextAlignment.MiddleCentre, 10, Drawing.FontStyle.Bold, False)
        Dim rowdetailDelimiters As New clPrintData.HeadingRowDetail(15, enumTextAlignment.MiddleCentre, 10, Drawing.FontStyle.Bold, False)

        For iDayIndex As Integer = 0 To 6
            ' Weekday names are counted from the site's starting weekday, so index 0 is not always
            ' the same day.
            Dim strWeekDay As String = GetWeekdayNameFromIndex(iDayIndex, GarviDex.StartingWeekDayIndex, True)
            If blShowStaffThisWeekSchedule Or blIsBudget Then
                If blSplitShowHours = True Then
                    strWeekDay &= StringTable.StringTable.GetMessageText(247176)
                End If
            Else
                ' For a dated roster, each weekday heading also gets that day's date, the start
                ' date plus iDayIndex.
                strWeekDay &= StringTable.StringTable.GetMessageText(4832) & Format(dtStartDate.AddDays(iDayIndex), StringTable.StringTable.GetMessageText(219148))
            End If
            rowdetailTitles.Cells.AddText("", , , clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.TOP Or clPrintData.enumBorders.BOTTOM, False)
            rowdetailTitles.Cells.AddText(strWeekDay, , , clPrintData.enumBorders.RIGHT Or clPrintData.enumBorders.TOP Or clPrintData.enumBorders.BOTTOM, True)
            rowdetailDelimiters.Cells.AddText(StringTable.StringTable.GetMessageText(29224), enumTextAlignment.MiddleLeft, , clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.BOTTOM, False)
            rowdetailDelimiters.Cells.AddText(StringTable.StringTable.GetMessageText(248000), enumTextAlignment.MiddleLeft, , clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.BOTTOM, False)
        Next
        ' This fifteenth cell heads the total column. The title row gets no cell there.
        rowdetailDelimiters.Cells.AddText(StringTable.StringTable.GetMessageText(248014))

        objSection.HeadingRows.Add(rowdetailTitles)
        objSection.HeadingRows.Add(rowdetailDelimiters)

        Dim iThisRow As Integer = 0
        Dim iThisSplit As Integer = 0
        If blSplitShowHours Then
            iThisSplit = 7
        End If

        ' Keeps adding rows while any of the seven day lists still has an entry at iThisRow.
        ' Example: with lists of lengths 3, 0, 5, 1, 0, 0, 2 the loop emits five rows, and days
        ' with fewer entries are left for FillRosterRowCells to handle.
        Do While iThisRow < objMgmtRoster.Days(iThisSplit).Count OrElse iThisRow < objMgmtRoster.Days(iThisSplit + 1).Count OrElse iThisRow < objMgmtRoster.Days(iThisSplit + 2).Count OrElse iThisRow < objMgmtRoster.Days(iThisSplit + 3).Count OrElse iThisRow < objMgmtRoster.Days(iThisSplit + 4).Count OrElse iThisRow < objMgmtRoster.Days(iThisSplit + 5).Count OrElse iThisRow < objMgmtRoster.Days(iThisSplit + 6).Count
            ' A one-element array is passed to FillRosterRowCells, which receives the array
            ' itself. The loop below adds every element it holds after filling.
            Dim rowdetailData(0) As clPrintData.RowDetail
            rowdetailData(0) = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 10, Drawing.FontStyle.Regular)
            For iDayIndex As Integer = 0 To 6
                FillRosterRowCells(iThisRow, iDayIndex, iThisSplit, rowdetailData, objMgmtRoster, blShowStaffLastWeekSchedule, staff)
            Next
            iThisRow += 1
            ' Each filled row gets one empty cell for the total column before it is added to the
            ' section.
            For i As Integer = 0 To rowdetailData.Length - 1
                rowdetailData(i).Cells.AddText( _
                    "" _
                )
                objSection.Rows.Add(rowdetailData(i))
            Next
        Loop

        Dim rowdetailStaffMembers As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 10, Drawing.FontStyle.Regular)
        Dim rowdetailHours As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 10, Drawing.FontStyle.Regular)
        Dim rowdetailAmounts As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 10, Drawing.FontStyle.Regular)

        ' iDaySumHours sums the daily staff counts, not hours, and feeds the total cell of the
        ' staff row.
        Dim iDaySumHours As Integer = 0
        Dim iDaySumMinutes As Integer = 0
        Dim iDaySumAmount As Single = 0


        For iDayIndex As Integer = 0 To 6
            rowdetailStaffMembers.Cells.AddText( _
                StringTable.StringTable.GetMessageText(248028) _
            )
            ' In all three summary rows a zero value prints as an empty cell, not "0", so days
            ' with nothing rostered stay blank.
            Dim iStaffMembersThisDay As Integer = objMgmtRoster.DailyRosteredStaff(iThisSplit + iDayIndex)
            iDaySumHours += iStaffMembersThisDay
            If iStaffMembersThisDay = 0 Then
                rowdetailStaffMembers.Cells.AddText( _
                    "" _
                )
            Else
                rowdetailStaffMembers.Cells.AddText( _
                    iStaffMembersThisDay _
                )
            End If


            rowdetailHours.Cells.AddText( _
                StringTable.StringTable.GetMessageText(248044) _
            )
            Dim iThisDayMinutes As Integer = objMgmtRoster.DayRosteredMinutes(iThisSplit + iDayIndex)
            iDaySumMinutes += iThisDayMinutes
            If iThisDayMinutes = 0 Then
                rowdetailHours.Cells.AddText( _
                    "" _
                )
            Else
                ' Minutes are converted to hours before formatting. For example, 450 minutes gives
                ' 7.5, and the weekly total is formatted the same way from the summed minutes.
                rowdetailHours.Cells.AddText( _
                    Format(iThisDayMinutes / 60, StringTable.StringTable.GetMessageText(17134)) _
                )
            End If


            rowdetailAmounts.Cells.AddText( _
                StringTable.StringTable.GetMessageText(248060) _
            )

            ' The customised award is resolved again on each of the seven days. The server-side
            ' fallback is looked up under the empty key of CustomisedAwardBatches.
            Dim objCustomisedAward As ObsaTo.Core.CustomisedAward = UseCustomisedAwardFromTimesheetOrServer(objTS, CustomisedAwardBatches.Items("").CustomisedAward)

            ' Leave is excluded here because leave hours and amounts get rows of their own further
            ' down.
            Dim dayWage1 As Single = objTS.DayWageExcludingLeave(staff, strGroupNames, iThisSplit + iDayIndex, objCustomisedAward)
            iDaySumAmount += dayWage1

            If dayWage1 = 0 Then
                rowdetailAmounts.Cells.AddText( _
                    "" _
                )
            Else
                ' When dollar sums are hidden, any nonzero wage prints a fixed text instead of the
                ' amount, so the row still marks the days that have a cost.
                rowdetailAmounts.Cells.AddText( _
                    IIf(blShowDollarsSum, Format(dayWage1, StringTable.StringTable.GetMessageText(248076)), StringTable.StringTable.GetMessageText(248094)) _
                )
            End If
        Next
        ' These total cells land in column 14, after the seven label and value pairs.
        rowdetailStaffMembers.Cells.AddText( _
            IIf(iDaySumHours = 0, "", iDaySumHours) _
        )

        rowdetailHours.Cells.AddText( _
            IIf(iDaySumMinutes = 0, "", Format(iDaySumMinutes / 60, StringTable.StringTable.GetMessageText(17134))) _
        )


        rowdetailAmounts.Cells.AddText( _
            IIf(iDaySumAmount = 0, "", IIf(blShowDollarsSum, Format(iDaySumAmount, StringTable.StringTable.GetMessageText(248076)), StringTable.StringTable.GetMessageText(248094))) _
        )
        objSection.Rows.Add(rowdetailStaffMembers)
        objSection.Rows.Add(rowdetailHours)
        objSection.Rows.Add(rowdetailAmounts)

        ' Only timesheet columns flagged as leave produce a row. The leave name fills column 0,
        ' where the summary rows have their first label.
        For iSplitIndex As Integer = 0 To objTS.Columns.Count - 1
            If objTS.Columns(iSplitIndex).isLeave Then
                Dim rowdetail As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 10, Drawing.FontStyle.Regular)
                rowdetail.Cells.AddText( _
                    objTS.Columns(iSplitIndex).NameOrAlias _
                )

                Dim iSplitDailySumMinute As Single = 0
                Dim iSplitDailySumAmount As Single = 0


                ' Each day's value is followed by an empty spacer cell except after day 6. This
                ' places values in columns 1, 3, …, 13 and the total in column 14, in line with
                ' the value columns of the summary rows.
                For iDayIndex As Integer = 0 To 6
                    Dim iSplitDayMinute As Single = 0
                    Dim iSplitDayAmount As Single = 0
                    objTS.GetSplitColumnDetail(strGroupNames, iThisSplit + iDayIndex, iSplitIndex, iSplitDayMinute, iSplitDayAmount)

                    iSplitDailySumMinute += iSplitDayMinute
                    If iSplitDayMinute = 0 Then
                        rowdetail.Cells.AddText( _
                            "" _
                        )
                    Else
                        ' An amount is added to the total only on days with leave minutes, so the
                        ' total cannot show an amount without hours.
                        iSplitDailySumAmount += iSplitDayAmount
                        If iSplitDayAmount = 0 Then
                            rowdetail.Cells.AddText( _
                                Format(iSplitDayMinute / 60, StringTable.StringTable.GetMessageText(17134)) _
                            )
                        Else
                            ' Leave hours are followed by a separator text and then either the
                            ' formatted amount inside surrounding texts or, when dollars are
                            ' hidden, a fixed text. Days with hours but a zero amount show the
                            ' hours alone.
                            rowdetail.Cells.AddText( _
                                Format(iSplitDayMinute / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(4824) & IIf(blShowDollarsSum, StringTable.StringTable.GetMessageText(248132) & Format(iSplitDayAmount, StringTable.StringTable.GetMessageText(248140)) & StringTable.StringTable.GetMessageText(16844), StringTable.StringTable.GetMessageText(248156)) _
                            )
                        End If
                    End If
                    If iDayIndex < 6 Then
                        rowdetail.Cells.AddText( _
                            "" _
                        )
                    End If
                Next

                ' The total cell uses the same rules as the daily cells: empty for no minutes,
                ' hours only for no amount, and otherwise hours plus amount text.
                If iSplitDailySumMinute = 0 Then
                    rowdetail.Cells.AddText( _
                        "" _
                    )
                Else
                    If iSplitDailySumAmount = 0 Then
                        rowdetail.Cells.AddText( _
                            Format(iSplitDailySumMinute / 60, StringTable.StringTable.GetMessageText(17134)) _
                        )
                    Else
                        rowdetail.Cells.AddText( _
                            Format(iSplitDailySumMinute / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(4824) & IIf(blShowDollarsSum, StringTable.StringTable.GetMessageText(248132) & Format(iSplitDailySumAmount, StringTable.StringTable.GetMessageText(248140)) & StringTable.StringTable.GetMessageText(16844), StringTable.StringTable.GetMessageText(248156)) _
                        )
                    End If
                End If
                objSection.Rows.Add(rowdetail)
            End If
        Next


        ' Styles follow the column layout: even columns are bold labels and odd columns hold
        ' regular values. The loop covers columns 0 to 13.
        For i As Integer = 0 To 6
            objSection.ApplyColumnStyle(i * 2, enumTextAlignment.MiddleLeft, 10, Drawing.FontStyle.Bold)
            objSection.ApplyColumnStyle(i * 2 + 1, enumTextAlignment.MiddleLeft, 10, Drawing.FontStyle.Regular)
        Next
        ' The total column is styled separately because the loop stops at column 13.
        objSection.ApplyColumnStyle(14, enumTextAlignment.MiddleLeft, 10, Drawing.FontStyle.Bold)
    End Sub


End Module
End Namespace
