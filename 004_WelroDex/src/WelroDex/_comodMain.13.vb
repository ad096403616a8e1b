' Builds a printable section that sums each submitted staff row's hours per day over one week (7
' days) or two weeks (14 days). Each submission column is sorted by its upper-cased name into one
' of four rows: Worked, Hour Types, Rates or Breaks. Each staff member's category rows feed a
' per-day total in dHourTotals, which then adds into dGrandTots for the final Total row.
' IsWeeklyTimesheet sets the day count and must agree across the title, both heading rows and
' every day loop, so that all rows have the same number of cells.
Namespace WelroDex
Partial Public Module _comodMain
    ' The second meal column's name is a hidden text and is not rebuilt: it
    ' stays empty, so only the "BRK" column counts as a meal column.
    Private ReadOnly sHSRs As String = String.Empty

    Public Function TimesheetsByHourType(ByVal mtStartDate As Date, ByVal mSubUse As clSubmitted, ByVal msFullSiteName As String, ByVal mStaff As clStaff, mStaffExt As clStaffExt, ByVal payUse As clGroups.clPayGroup, IsWeeklyTimesheet As Boolean) As clPrintData.SectionDetail
        ' The end date in the title is the start plus 6 days for a weekly sheet or plus 13 for a
        ' fortnight, so both dates fall inside the covered period.
        Dim secUse As New clPrintData.SectionDetail(msFullSiteName & vbCrLf & "Timesheets for Payroll Export - " & Format(mtStartDate, "dd/MM/yyyy") & " to " & Format(IIf(IsWeeklyTimesheet, mtStartDate.AddDays(6), mtStartDate.AddDays(13)), "dd/MM/yyyy"), 10, 28, 100, False)
        Dim hdrUse As clPrintData.HeadingRowDetail, hdrDate As clPrintData.HeadingRowDetail
        Dim rowTots As clPrintData.RowDetail
        With secUse
            ' The top heading row has four label cells, seven day cells (fourteen when
            ' fortnightly) and one Total cell: 12 or 19 cells, matching the count of the date
            ' heading row below.
            hdrUse = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Bold, False)
            hdrUse.Cells.AddText("Staff")
            hdrUse.Cells.AddText("")
            hdrUse.Cells.AddText("")
            hdrUse.Cells.AddText("")
            hdrUse.Cells.AddText("Date")
            hdrUse.Cells.AddText("")
            hdrUse.Cells.AddText("")
            hdrUse.Cells.AddText("")
            hdrUse.Cells.AddText("")
            hdrUse.Cells.AddText("")
            hdrUse.Cells.AddText("")
            If Not IsWeeklyTimesheet Then
                hdrUse.Cells.AddText("")
                hdrUse.Cells.AddText("")
                hdrUse.Cells.AddText("")
                hdrUse.Cells.AddText("")
                hdrUse.Cells.AddText("")
                hdrUse.Cells.AddText("")
                hdrUse.Cells.AddText("")
            End If
            hdrUse.Cells.AddText("")
            .HeadingRows.Add(hdrUse)

            hdrDate = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Bold, False)
            hdrDate.Cells.AddText("Code")
            hdrDate.Cells.AddText("Name")
            hdrDate.Cells.AddText("Department")
            hdrDate.Cells.AddText("Type")
            ' The bound is inclusive, so 0 To 6 gives 7 day columns and 0 To 13 gives 14; every
            ' later day loop uses the same bound.
            For x As Integer = 0 To If(IsWeeklyTimesheet, 6, 13)
                hdrDate.Cells.AddText(mtStartDate.AddDays(x).ToString("ddd dd/MM"))
            Next
            hdrDate.Cells.AddText("Total")
            .HeadingRows.Add(hdrDate)

            ' Bound 13 gives 14 slots, which covers a fortnight; a weekly sheet uses only slots 0
            ' to 6.
            Dim dGrandTots(13) As Double
            ' These lists are checked with an exact, case-sensitive Contains against the
            ' upper-cased column name, so a list entry only matches if it is itself in upper case.
            Dim HourTypes() As String = {"FTD", ChrW(252) & "tD", "BT", "OT"}
            Dim RateTypes() As String = {"HRS 1", ChrW(252) & "1", "OTHER RATE", "HRS 2", "MEAL RATE"}
            Dim meal() As String = {"BRK", sHSRs}

            For iRowNum As Integer = 0 To mSubUse.Rows.Count - 1
                Dim sBSBnC As String = mSubUse.Rows(iRowNum).StaffCode
                ' The active flag comes first, but a pay group marked NotToPayroll replaces it
                ' with ShowOnPayrollReports, so such a member is shown or hidden by that setting
                ' alone.
                Dim bIsActive As Boolean = ActiveStatus(mStaff, sBSBnC, True)
                Dim iStaffIndex As Integer = mStaff.IndexOf(sBSBnC, True)
                Dim grpUse As clGroups.clGroup = GetPayGroup(mStaff, sBSBnC, payUse)
                If grpUse IsNot Nothing Then
                    If grpUse.NotToPayroll Then
                        bIsActive = grpUse.ShowOnPayrollReports
                    End If
                End If
                If bIsActive Then
                    ' A fresh per-day accumulator for each staff member; all four category loops
                    ' add into it, and it becomes that member's bold Total row.
                    Dim dHourTotals(13) As Double

                    Dim rowDay As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                    rowDay.Cells.AddText(sBSBnC)
                    rowDay.Cells.AddText(mStaff(iStaffIndex).FullName(False, False, False, False))
                    rowDay.Cells.AddText(ResolveDefaultDepartment(mStaffExt, sBSBnC))
                    rowDay.Cells.AddText("Worked")
                    Dim dDayTot As Double = 0
                    ' A day's value is the sum of the column minutes from GetSplitColumnMinutes
                    ' divided by 60, so 450 minutes shows as 7.5 hours.
                    For iDay As Integer = 0 To If(IsWeeklyTimesheet, 6, 13)
                        Dim dDayHrs As Double = 0
                        For iCol As Integer = 0 To mSubUse.Columns.Count - 1
                            ' Worked hours are the columns not flagged ExclFromHrsPaid whose names
                            ' are in none of the three lists, so each column counts toward at most
                            ' one category.
                            If Not mSubUse.Columns(iCol).ExclFromHrsPaid AndAlso
                                Not HourTypes.Contains(mSubUse.Columns(iCol).Name.ToUpper) AndAlso
                                Not RateTypes.Contains(mSubUse.Columns(iCol).Name.ToUpper) AndAlso
                                Not meal.Contains(mSubUse.Columns(iCol).Name.ToUpper) Then
                                dDayHrs += mSubUse.Rows(iRowNum).Days(iDay).GetSplitColumnMinutes(iCol, "") / 60
                            End If
                        Next
                        ' A zero value prints as an empty cell, here and in every other row, so
                        ' the report shows only non-zero hours.
                        rowDay.Cells.AddText(If(dDayHrs = 0, "", dDayHrs.ToString), modPrint.enumTextAlignment.MiddleRight)
                        dDayTot += dDayHrs
                        dHourTotals(iDay) += dDayHrs
                    Next
                    rowDay.Cells.AddText(If(dDayTot = 0, "", dDayTot.ToString), modPrint.enumTextAlignment.MiddleRight)
                    .Rows.Add(rowDay)

                    Dim rowTotHType As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                    rowTotHType.Cells.AddText("")
                    rowTotHType.Cells.AddText("")
                    rowTotHType.Cells.AddText("")
                    rowTotHType.Cells.AddText("Hour Types")
                    Dim dHTypeTot As Double = 0
                    For iDay As Integer = 0 To If(IsWeeklyTimesheet, 6, 13)
                        Dim dDayHrs As Double = 0
                        For iCol As Integer = 0 To mSubUse.Columns.Count - 1
                            ' Unlike the Worked row, this row and the Rates and Breaks rows do not
                            ' check ExclFromHrsPaid, so listed columns are counted even when they
                            ' are flagged.
                            If HourTypes.Contains(mSubUse.Columns(iCol).Name.ToUpper) Then
                                dDayHrs += mSubUse.Rows(iRowNum).Days(iDay).GetSplitColumnMinutes(iCol, "") / 60
                            End If
                        Next
                        rowTotHType.Cells.AddText(If(dDayHrs = 0, "", dDayHrs.ToString), modPrint.enumTextAlignment.MiddleRight)
                        dHTypeTot += dDayHrs
                        dHourTotals(iDay) += dDayHrs
                    Next
                    rowTotHType.Cells.AddText(If(dHTypeTot = 0, "", dHTypeTot.ToString), modPrint.enumTextAlignment.MiddleRight)
                    .Rows.Add(rowTotHType)

                    Dim rowRates As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                    rowRates.Cells.AddText("")
                    rowRates.Cells.AddText("")
                    rowRates.Cells.AddText("")
                    rowRates.Cells.AddText("Rates")
                    Dim dRateTot As Double = 0
                    For iDay As Integer = 0 To If(IsWeeklyTimesheet, 6, 13)
                        Dim dDayHrs As Double = 0
                        For iCol As Integer = 0 To mSubUse.Columns.Count - 1
                            ' Rate columns are added into dHourTotals as hours, just like the
                            ' other categories.
                            If RateTypes.Contains(mSubUse.Columns(iCol).Name.ToUpper) Then
                                dDayHrs += mSubUse.Rows(iRowNum).Days(iDay).GetSplitColumnMinutes(iCol, "") / 60
                            End If
                        Next
                        rowRates.Cells.AddText(If(dDayHrs = 0, "", dDayHrs.ToString), modPrint.enumTextAlignment.MiddleRight)
                        dRateTot += dDayHrs
                        dHourTotals(iDay) += dDayHrs
                    Next
                    rowRates.Cells.AddText(If(dRateTot = 0, "", dRateTot.ToString), modPrint.enumTextAlignment.MiddleRight)
                    .Rows.Add(rowRates)

                    Dim rowBreaks As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                    rowBreaks.Cells.AddText("")
                    rowBreaks.Cells.AddText("")
                    rowBreaks.Cells.AddText("")
                    rowBreaks.Cells.AddText("Breaks")
                    Dim dBreakTot As Double = 0
                    For iDay As Integer = 0 To If(IsWeeklyTimesheet, 6, 13)
                        Dim dDayHrs As Double = 0
                        For iCol As Integer = 0 To mSubUse.Columns.Count - 1
                            ' Only columns whose names match the meal list are counted as breaks.
                            If meal.Contains(mSubUse.Columns(iCol).Name.ToUpper) Then
                                dDayHrs += mSubUse.Rows(iRowNum).Days(iDay).GetSplitColumnMinutes(iCol, "") / 60
                            End If
                        Next
                        rowBreaks.Cells.AddText(If(dDayHrs = 0, "", dDayHrs.ToString))
                        dBreakTot += dDayHrs
                        dHourTotals(iDay) += dDayHrs
                    Next
                    rowBreaks.Cells.AddText(If(dBreakTot = 0, "", CStr(dBreakTot)))
                    .Rows.Add(rowBreaks)

                    Dim rowTotDay As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Bold)
                    ' Each day cell is the sum of the four category rows for that day; for
                    ' example, 7.5 worked plus 0.5 break plus 0 hour types plus 0 rates gives 8.
                    rowTotDay.Cells.AddText(sBSBnC & " Total")
                    rowTotDay.Cells.AddText("")
                    rowTotDay.Cells.AddText("")
                    rowTotDay.Cells.AddText("")
                    Dim dStaffTot As Double = 0
                    For iDay As Integer = 0 To If(IsWeeklyTimesheet, 6, 13)
                        rowTotDay.Cells.AddText(If(dHourTotals(iDay) = 0, "", dHourTotals(iDay).ToString), modPrint.enumTextAlignment.MiddleRight)
                        dStaffTot += dHourTotals(iDay)
                        ' Only shown staff add into the grand totals, because this runs inside the
                        ' bIsActive block.
                        dGrandTots(iDay) += dHourTotals(iDay)
                    Next
                    rowTotDay.Cells.AddText(If(dStaffTot = 0, "", dStaffTot.ToString), modPrint.enumTextAlignment.MiddleRight)
                    .Rows.Add(rowTotDay)
                End If
            Next

            ' The row is right-aligned by default; only the Total label is set to left alignment.
            rowTots = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleRight, 12, FontStyle.Bold)
            rowTots.Cells.AddText("Total", modPrint.enumTextAlignment.MiddleLeft)
            rowTots.Cells.AddText("")
            rowTots.Cells.AddText("")
            rowTots.Cells.AddText("")
            Dim dGrandTotal As Double = 0
            ' Each grand-total day cell is the sum of that day across the shown staff Total rows,
            ' and the last cell is the sum of those day totals.
            For iDay As Integer = 0 To If(IsWeeklyTimesheet, 6, 13)
                rowTots.Cells.AddText(If(dGrandTots(iDay) = 0, "", dGrandTots(iDay).ToString))
                dGrandTotal += dGrandTots(iDay)
            Next
            rowTots.Cells.AddText(If(dGrandTotal = 0, "", dGrandTotal.ToString))
            .Rows.Add(rowTots)

            ' Columns 0, 1 and 3 get explicit styles, column 2 (Department) keeps the row styles,
            ' and the last call styles the column found from GetSectionDetailValue.
            .ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Bold)
            .ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Bold)
            .ApplyColumnStyle(3, modPrint.enumTextAlignment.MiddleLeft, 10, FontStyle.Regular)
            .ApplyColumnStyle(GetSectionDetailValue(secUse, False) - 1, modPrint.enumTextAlignment.MiddleRight, 11, FontStyle.Bold)
        End With
        Return secUse
    End Function
End Module
End Namespace
