' Builds the printable timesheet-summary section for one site and pay period. The section has a
' heading row, a staff row and an optional dollar row for each qualifying staff member, and a
' closing totals row. Staff are filtered by timesheet visibility, pay group and department.
' Minutes plus adjustments in each split column become hours. The optional columns are switched on
' by flags, and the same flags are checked in the same order for the heading, staff, dollar and
' totals rows so that cells stay aligned. Per-column and grand totals build up while the rows are
' added.
Imports WelroDex.Cloud
Imports C1.C1Report
Imports C1.C1Preview

Namespace WelroDex
Partial Public Module _comodMain

#Region "Functions/Routines"
    ''' <summary>
    ''' Returns one section whose column layout depends on the Show flags and
    ''' LoggedInUserCanViewFinancials. Department narrows both the staff included and the minutes
    ''' and wages counted, and Consolidated only changes the title text.
    ''' </summary>
    Public Function SummaryData(ByVal SiteCode As String,
                                ByVal mtStartDate As Date,
                                ByVal mStaff As clStaff,
                                ByVal msFullSiteName As String,
                                ByVal PreSubmit As Boolean,
                                ByVal mSubUse As clSubmitted,
                                ByVal payUse As clGroups.clPayGroup,
                                ByVal Department As String,
                                ByVal IsWeeklyTimesheet As Boolean,
                                ByVal LoggedInUserCanViewFinancials As Boolean,
                                ByVal ShowDollarTotals As Boolean,
                                ByVal ShowHoursTotals As Boolean,
                                ByVal ShowPayrollCodes As Boolean,
                                ByVal ShowPayGroup As Boolean,
                                Optional ByVal Consolidated As Boolean = False) As clPrintData.SectionDetail
        Dim xS As clPrintData.SectionDetail, xH As clPrintData.HeadingRowDetail
        Dim xGrp As Boolean, xRD As clPrintData.RowDetail
        Dim lngC As Integer
        Dim RCodes As List(Of String)
        Dim icGrp As clGroups.clGroup
        Dim imSt As Integer, icSB As Integer, icSR As Integer
        Dim almC() As Single
        Dim sngTotC As Single, sngTotH As Single, sngTotCTC As Single
        Dim icCN As Integer, sngW As Single
        Dim loadedStaff As Integer
        Dim msSC As String
        Dim bShowOnTS As Boolean
        Dim bDeptMatch As Boolean
        Dim sngRowH As Single, sngRowOther As Single, sngRowWages As Single
        Dim rowStaff As clPrintData.RowDetail, rowDollars As clPrintData.RowDetail
        Dim bHasData As Boolean
        Dim sngRate As Single
        Dim bMinHrs As Boolean
        Dim sngMinHrs As Single
        Dim awdUse As ObsaTo.Core.CustomisedAward
        Dim icCell As Integer, icTot As Integer
        Dim fSrt As Single

        ' The title ends the period 6 days after mtStartDate for a weekly timesheet, giving a
        ' seven-day span, and 13 days after it otherwise, giving fourteen days. The department
        ' name is prefixed only when one is given.
        xS = New clPrintData.SectionDetail(msFullSiteName & IIf(PreSubmit = True, " (Pre-Submit)", "") & IIf(Consolidated, " (Departments Consolidated)", " (Department Separated)") & " " & vbCrLf & "TIMESHEET SUMMARY - " & IIf(Department <> "", Department & ": " & Format(mtStartDate, "d MMMM yyyy") & " - " & Format(IIf(IsWeeklyTimesheet, mtStartDate.AddDays(6), mtStartDate.AddDays(13)), "d MMMM yyyy"), Format(mtStartDate, "d MMMM yyyy") & " - " & Format(IIf(IsWeeklyTimesheet, mtStartDate.AddDays(6), mtStartDate.AddDays(13)), "d MMMM yyyy")), 10, 28, 100, False)

        xH = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 10, FontStyle.Bold, False)
        ' Because xGrp is set True here, the two hours-total columns sit before the split columns
        ' in every row rather than after them.
        xGrp = True
        ' lngC counts the cells that come before the hours-total pair, starting with the name
        ' cell. With payroll codes and pay group shown and the other optional columns off, lngC
        ' becomes 3, so the total-hours cell is at index 3 and the other-hours cell at index 4.
        lngC = 1

        xH.Cells.AddText("STAFF NAME", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, , False)
        If ShowPayrollCodes Then
            xH.Cells.AddText("PAYROLL CODE", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, , False)
            lngC += 1
        End If
        With xH
            ' The amount column needs both the financial permission and ShowDollarTotals. Every
            ' later row repeats exactly this test so that its cells match the heading.
            If LoggedInUserCanViewFinancials Then
                If ShowDollarTotals Then
                    .Cells.AddText("TOTAL AMOUNT", modPrint.enumTextAlignment.MiddleRight, clPrintData.enumBorders.BOTTOM, , False)
                    lngC += 1
                End If
            End If
            If ShowPayGroup Then
                .Cells.AddText(Global.StringTable.StringTable.GetMessageText(245782), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, , False)
                lngC += 1
            End If
            If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                .Cells.AddText(CStr(LookupString(245804)), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, , False)
                lngC += 1
            End If
            If xGrp Then
                If ShowHoursTotals Then
                    .Cells.AddText("TOTAL HOURS", modPrint.enumTextAlignment.MiddleRight)
                    .Cells.AddText(Global.StringTable.StringTable.GetMessageText(245642), modPrint.enumTextAlignment.MiddleRight)
                End If
            End If
        End With

        ' One heading cell per submitted column, in column order. The staff loop and the totals
        ' loop walk the same indices.
        For icSB = 0 To mSubUse.Columns.Count - 1
            xH.Cells.AddText(CStr(GetColumnDisplayName(mSubUse.Columns(icSB))), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, , False)
        Next

        If Not xGrp Then
            If ShowHoursTotals Then
                xH.Cells.AddText("TOTAL HOURS", modPrint.enumTextAlignment.MiddleRight)
                xH.Cells.AddText(Global.StringTable.StringTable.GetMessageText(245642), modPrint.enumTextAlignment.MiddleRight)
            End If
        End If
        If ShowDollarTotals Then
            xH.Cells.AddText("TOTAL OTHER PAY", modPrint.enumTextAlignment.MiddleRight)
        End If
        xS.HeadingRows.Add(xH)

        ' Only these role codes count towards each staff member's total hours.
        RCodes = GetRolesCountedInWorkedHours(payUse, False, True)

        ' ReDim takes an upper bound, so almC holds Columns.Count + 1 running totals, and only
        ' indices 0 to Count-1 are used.
        ReDim almC(mSubUse.Columns.Count)

        sngTotC = 0
        sngTotH = 0
        sngTotCTC = 0
        loadedStaff = 0

        For icSR = 0 To mSubUse.Rows.Count - 1
            msSC = mSubUse.Rows(icSR).StaffCode
            ' Staff are shown only if ShowOnTimesheet allows it. When their pay group is marked
            ' NotToPayroll, the group's ShowOnPayrollReports setting decides instead.
            bShowOnTS = ShowOnTimesheet(mStaff, msSC, True)
            imSt = IndexOfStaff(mStaff, msSC, True)
            icGrp = LookupPayGroup(mStaff, msSC, payUse)
            If icGrp IsNot Nothing Then
                If icGrp.NotToPayroll Then
                    bShowOnTS = icGrp.ShowOnPayrollReports
                End If
            End If
            If Not bShowOnTS Then Continue For

            bDeptMatch = False
            ' An empty Department matches everyone. A known department keeps only staff for whom
            ' IsStringMatch succeeds, and a department name that is not found excludes every row.
            If Department = "" Then
                bDeptMatch = True
            ElseIf IndexOfDepartment(_comodFiles.GarviDex.Departments, Department) <> -1 Then
                bDeptMatch = IsStringMatch(SiteCode, msSC, Department)
            Else
                bDeptMatch = False
            End If
            If Not bDeptMatch Then Continue For

            ' Rows with no split minutes and no adjustments are skipped before they count towards
            ' loadedStaff.
            If mSubUse.Rows(icSR).GetSplitColumnMinutesAndAdjustments(mSubUse.Columns) = 0 Then Continue For

            ' The staff count is taken here, before the empty-row check further down, so the
            ' totals label also counts staff whose row is later left out.
            loadedStaff += 1

            '--- Initialise values for each staff row
            sngRowH = 0
            sngRowOther = 0
            sngRowWages = 0

            ' rowStaff holds hours and text at 12pt. rowDollars is a smaller companion row that
            ' holds per-column wages under the same cells, so every optional column adds a cell to
            ' both rows.
            rowStaff = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleRight, 12, FontStyle.Regular)
            rowDollars = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleRight, 8, FontStyle.Regular)
            rowStaff.Cells.AddText(StaffName(mStaff, False, _comodFiles.LocOpts.ShowSurnameLast, msSC, False, False, "", False))
            rowDollars.Cells.AddText("")

            If ShowPayrollCodes Then
                If imSt <> -1 Then
                    ' Depending on the logged-in username, the payroll code comes from the first
                    ' or second custom field. When that field is missing or blank it falls back to
                    ' ExternalPayrollCode, as it does for all other users.
                    If Cloud.Session.modSession.Username = CStr(LookupString(183306)) OrElse Cloud.Session.modSession.Username = CStr(LookupString(183326)) Then
                        If mStaff(imSt).Custom.Count > 0 AndAlso mStaff(imSt).Custom(0) <> "" Then
                            rowStaff.Cells.AddText(mStaff(imSt).Custom(0))
                        Else
                            rowStaff.Cells.AddText(mStaff(imSt).ExternalPayrollCode)
                        End If
                    ElseIf Cloud.Session.modSession.Username = Global.StringTable.StringTable.GetMessageText(134248) Then
                        If mStaff(imSt).Custom.Count > 1 AndAlso mStaff(imSt).Custom(1) <> "" Then
                            rowStaff.Cells.AddText(mStaff(imSt).Custom(1))
                        Else
                            rowStaff.Cells.AddText(mStaff(imSt).ExternalPayrollCode)
                        End If
                    Else
                        rowStaff.Cells.AddText(mStaff(imSt).ExternalPayrollCode)
                    End If
                Else
                    rowStaff.Cells.AddText("")
                End If
                rowDollars.Cells.AddText("")
            End If

            If LoggedInUserCanViewFinancials Then
                If ShowDollarTotals Then
                    sngRate = 0
                    ' The rate is looked up only for users with admin financial access, or for a
                    ' known staff member who is not hidden from non-admins. Otherwise it stays 0
                    ' and prints as a blank cell.
                    If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) OrElse (imSt <> -1 AndAlso Not Global.RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(mStaff(imSt))) Then
                        sngRate = LookupWageRate(mSubUse, msSC)
                    End If
                    If sngRate <> 0 Then
                        rowStaff.Cells.AddText(Format(sngRate, Global.StringTable.StringTable.GetMessageText(4932)))
                    Else
                        rowStaff.Cells.AddText("")
                    End If
                    rowDollars.Cells.AddText("")
                End If
            End If

            If ShowPayGroup Then
                If imSt <> -1 Then
                    rowStaff.Cells.AddText(mStaff(imSt).PayGroup)
                Else
                    rowStaff.Cells.AddText("")
                End If
                rowDollars.Cells.AddText("")
            End If

            If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                If imSt <> -1 Then
                    bMinHrs = Global.RosterRules2.StaffRosterHelpers.HasMinHours(mStaff(imSt))
                    sngMinHrs = CalculateEntryValue(mStaff(imSt))
                    ' A minimum-hours value is printed only when the staff member has minimum
                    ' hours and the calculated value is positive.
                    rowStaff.Cells.AddText(If(bMinHrs AndAlso sngMinHrs > 0, sngMinHrs.ToString, ""))
                Else
                    rowStaff.Cells.AddText("")
                End If
                rowDollars.Cells.AddText("")
            End If

            ' These blank cells hold the places for the hours totals. They are filled through
            ' Cells(lngC) and Cells(lngC + 1) once the column loop has produced the sums.
            If xGrp Then
                If ShowHoursTotals Then
                    rowDollars.Cells.AddText("")
                    rowDollars.Cells.AddText("")
                    rowStaff.Cells.AddText("")
                    rowStaff.Cells.AddText("")
                End If
            End If

            If ShowHoursTotals Then
                ' Total hours are rounded to two decimals, so 505 role-counted minutes become
                ' 8.42.
                sngRowH += Math.Round(mSubUse.Rows(icSR).TotalMinutes(RCodes) / 60, 2)
            End If

            For icCN = 0 To mSubUse.Columns.Count - 1
                If Department <> "" Then
                    ' Hours for a column are split minutes divided by 60, plus adjustments. With a
                    ' department the minutes are limited to that department. For example, 450
                    ' minutes and a 0.5 adjustment give 8.00.
                    fSrt = GetRowSplitColumnMinutes(mSubUse.Rows(icSR), icCN, Department) / 60 + GetRowAdjustments(mSubUse.Rows(icSR), icCN)
                Else
                    fSrt = GetRowSplitMinutes(mSubUse.Rows(icSR), icCN) / 60 + GetRowAdjustments(mSubUse.Rows(icSR), icCN)
                End If
                If fSrt <> 0 Then
                    rowStaff.Cells.AddText(Format(fSrt, "#,##0.00"))
                Else
                    rowStaff.Cells.AddText("")
                End If

                '--- keep running total for each column
                almC(icCN) += fSrt

                If ShowHoursTotals Then
                    ' Columns flagged ExclFromHrsPaid are printed and totalled per column but left
                    ' out of the staff row's other-hours figure.
                    If Not mSubUse.Columns(icCN).ExclFromHrsPaid Then
                        ' Formatting with "#,##0.00" and reading back with CDbl rounds to cents,
                        ' so 1234.567 is added as 1234.57.
                        sngRowOther += CDbl(Format(fSrt, "#,##0.00"))
                    End If
                End If

                If ShowDollarTotals Then
                    awdUse = ApplyCustomisedAward(mSubUse, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
                    sngW = 0
                    ' Wages are calculated only for admin financial users, or for a known staff
                    ' member whose entry is not flagged. Otherwise sngW stays 0 and the dollar
                    ' cell is blank.
                    If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) OrElse (imSt <> -1 AndAlso Not IsEntryFlagged(mStaff(imSt))) Then
                        If Department = "" Then
                            ' Without a department, the wage overload takes an empty list. With
                            ' one, the department string narrows the wage to that department's
                            ' share.
                            sngW = mSubUse.Rows(icSR).GetColumnWage(icCN, False, mSubUse.Columns, awdUse, -1, New List(Of String))
                        Else
                            sngW = mSubUse.Rows(icSR).GetColumnWage(icCN, False, mSubUse.Columns, awdUse, -1, Department)
                        End If
                    End If
                    If sngW <> 0 Then
                        rowDollars.Cells.AddText(Format(sngW, CStr(LookupString(245938))))
                    Else
                        rowDollars.Cells.AddText("")
                    End If
                    sngRowWages += CDbl(Format(sngW, "#,##0.00"))
                End If
            Next

            ' Each staff row's sums are added to the section totals even when the row is later
            ' left out for having no visible data.
            sngTotC += sngRowH
            sngTotH += sngRowOther
            sngTotCTC += sngRowWages

            If ShowHoursTotals Then
                If xGrp Then
                    If sngRowH <> 0 Then
                        ' These writes overwrite the placeholder cells added earlier. They depend
                        ' on lngC matching the number of cells added before those placeholders.
                        rowStaff.Cells(lngC).Body.Text = Format(sngRowH, "#,##0.00")
                    End If
                    If sngRowOther <> 0 Then
                        rowStaff.Cells(lngC + 1).Body.Text = Format(sngRowOther, "#,##0.00")
                    End If
                Else
                    If sngRowH <> 0 Then
                        rowStaff.Cells.AddText(Format(sngRowH, "#,##0.00"))
                    Else
                        rowStaff.Cells.AddText("")
                    End If
                    If sngRowOther <> 0 Then
                        rowStaff.Cells.AddText(Format(sngRowOther, "#,##0.00"))
                    Else
                        rowStaff.Cells.AddText("")
                    End If
                End If
            End If

            If ShowDollarTotals Then
                ' The blank staff cell lines up with the TOTAL OTHER PAY heading, while the
                ' matching dollar cell holds the row's wage sum.
                rowStaff.Cells.AddText("")
                If sngRowWages <> 0 Then
                    rowDollars.Cells.AddText(Format(sngRowWages, CStr(LookupString(245938))))
                Else
                    rowDollars.Cells.AddText("")
                End If
            End If

            bHasData = False
            ' Scanning starts after the name cell, and one cell later when the financial amount
            ' column is shown. A row is kept only if some later cell has text.
            For icCell = If(LoggedInUserCanViewFinancials AndAlso ShowDollarTotals, 2, 1) To rowStaff.Cells.Count - 1
                If rowStaff.Cells(icCell).Body.Text <> "" Then
                    bHasData = True
                    Exit For
                End If
            Next

            If bHasData Then
                xS.Rows.Add(rowStaff)
                If ShowDollarTotals Then
                    ' The dollar row goes straight after its staff row, so each pair stays
                    ' together in the output.
                    xS.Rows.Add(rowDollars)
                End If
            End If
        Next

        ' The totals row follows the same flag order as the heading. Its first cell holds a label
        ' followed by the count of staff counted above.
        xRD = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleRight, 10, FontStyle.Regular)
        xRD.Cells.AddText(Global.StringTable.StringTable.GetMessageText(245826) & CStr(loadedStaff))
        If ShowPayrollCodes Then
            xRD.Cells.AddText("")
        End If
        If LoggedInUserCanViewFinancials Then
            If ShowDollarTotals Then
                xRD.Cells.AddText("")
            End If
        End If
        If ShowPayGroup Then
            xRD.Cells.AddText("")
        End If
        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
            xRD.Cells.AddText("")
        End If
        If ShowHoursTotals Then
            If xGrp Then
                ' The hours totals are printed here, before the column totals, because xGrp places
                ' them ahead of the split columns.
                If sngTotC <> 0 Then
                    xRD.Cells.AddText(Format(sngTotC, "#,##0.00"))
                Else
                    xRD.Cells.AddText("")
                End If
                If sngTotH <> 0 Then
                    xRD.Cells.AddText(Format(sngTotH, "#,##0.00"))
                Else
                    xRD.Cells.AddText("")
                End If
            End If
        End If
        ' Each column total is printed to two decimals, and zero totals are left blank.
        For icTot = 0 To mSubUse.Columns.Count - 1
            If almC(icTot) <> 0 Then
                xRD.Cells.AddText(Format(almC(icTot), "#,##0.00"))
            Else
                xRD.Cells.AddText("")
            End If
        Next
        If ShowHoursTotals Then
            If Not xGrp Then
                If sngTotC <> 0 Then
                    xRD.Cells.AddText(Format(sngTotC, "#,##0.00"))
                Else
                    xRD.Cells.AddText("")
                End If
                If sngTotH <> 0 Then
                    xRD.Cells.AddText(Format(sngTotH, "#,##0.00"))
                Else
                    xRD.Cells.AddText("")
                End If
            End If
        End If
        If ShowDollarTotals Then
            If sngTotCTC <> 0 Then
                ' The grand wage total uses the same format string as the per-cell wages.
                xRD.Cells.AddText(Format(sngTotCTC, Global.StringTable.StringTable.GetMessageText(245938)))
            Else
                xRD.Cells.AddText("")
            End If
        End If
        xS.Rows.Add(xRD)

        ' Column 0 holds staff names, so it is left-aligned at 12pt. When the financial amount
        ' column is shown, column 1 gets right-aligned 10pt styling.
        xS.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
        If LoggedInUserCanViewFinancials Then
            If ShowDollarTotals Then
                xS.ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleRight, 10, FontStyle.Regular)
            End If
        End If

        Return xS

    End Function
#End Region

End Module
End Namespace
