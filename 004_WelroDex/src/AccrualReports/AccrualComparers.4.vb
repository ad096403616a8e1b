' Builds a printable report, one pass per chosen site, of timesheet hours and wages that involve
' another site. For each site it reads the staff list and the timesheet and converts both to print
' form. It then fills two sections: one groups paid splits carrying a ReallocatedFrom site code
' through a RosterSheet and ends with a totals row, and one lists staff whose first listed site is
' not the printed site. Only sections that receive rows are kept. At the end the caller gets the
' data, the orientation and the title through the ByRef parameters, or False when nothing was
' produced.
Imports System.Math
Imports ObsaTo
Imports WelroDex
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0

Namespace AccrualReports
Partial Module AccrualComparers

    Public Function BuildTimesheetReport(ByVal aoParent As Form, _
                                 ByRef asTitle As String, _
                                 ByRef abLandscape As Boolean, _
                                 ByRef aclData As clPrintData, _
                                 ByVal aslFullSiteName As List(Of String), _
                                 ByVal anlSiteIDs As List(Of Integer), _
                                 ByRef adtDate As Date, _
                                 ByVal adtDateTo As Date) As Boolean

        ' One week after adtDateTo, e.g. 1 March gives 8 March; used as the period start unless
        ' the timesheet is fortnightly and the site is not processed weekly.
        Dim dtDateTo As Date = adtDateTo.AddDays(7)

        Dim clData As New clPrintData

        Dim clData2 As New clStaff

        'read timesheet
        Dim clData3 As clSubmitted
        Dim clData4 As clSubmitted.clRows
        Dim oTimesheet As Core.Timesheet

        Dim x As Integer
        Dim z As Integer
        Dim nSiteID As Integer

        'move through the chosen sites
        Dim linc As Integer
        Dim ldteDate As Date
        Dim lblnOneWeek As Boolean
        Dim lSection As clPrintData.SectionDetail
        Dim lTotSection As clPrintData.SectionDetail
        Dim lrowheading As clPrintData.HeadingRowDetail
        Dim lrowT As clPrintData.RowDetail
        Dim lrowheadingTot As clPrintData.HeadingRowDetail
        Dim lclColumnSummary As RosterSheet
        Dim lsSiteBeingPrinted As String
        Dim rcheval As Boolean

        For linc = 0 To aslFullSiteName.Count - 1

            ' anlSiteIDs is read in step with aslFullSiteName, whose Count sets the loop bound, so
            ' it must hold at least as many entries; the names themselves are not otherwise used.
            nSiteID = CInt(anlSiteIDs(linc))

            lsSiteBeingPrinted = GarviDex.Sites(nSiteID).SiteName

            Dim oStaffList As New Core.StaffList

            ' ReadStaff fills oStaffList, and the next line replaces clData2 with its print
            ' conversion, so each site starts from its own staff list.
            Call _comodSerialise.ReadStaff(aoParent, _comodMain.gbUsingSiteLevelDepartments, False, lsSiteBeingPrinted, clData2, Nothing, oStaffList, False, False, False, False, True, False, True, Nothing, False)
            clData2 = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(oStaffList)

            'if we're doing a fortnightly TS then just display the one date otherwise use both dates
            ldteDate = IIf(GarviDex.FortnightlyTimesheet AndAlso (Not GarviDex.Sites(nSiteID).ProcessWeekly), adtDateTo, dtDateTo)
            ' True gives a 7-day span (days 0-6) and False a 14-day span (days
            ' 0-13). So a period starting on day 1 ends on day 7 or day 14.
            lblnOneWeek = (Not GarviDex.FortnightlyTimesheet)

            'Monday - Sunday in every week processing a weekly timesheet
            If GarviDex.Sites(nSiteID).ProcessWeekly = True Then
                ' A weekly-processed site gets a 7-day span even when fortnightly timesheets are
                ' on; its ldteDate is then dtDateTo as well.
                lblnOneWeek = True
            End If

            ' Fresh containers for each site so nothing read for an earlier site leaks into this
            ' one.
            clData3 = New clSubmitted
            oTimesheet = Nothing
            clData4 = New clSubmitted.clRows

            rcheval = _comodSerialise.CentralisedReadTimesheet(aoParent, False, False, GarviDex.Sites(nSiteID).SiteName, ldteDate, clData4, New Core.Timesheet.DayList, clData3, Nothing, oTimesheet, False, False, True, False)

            ' One failed read ends the whole report with False, dropping sections already built
            ' and skipping the ShowNoMainSite call below.
            If rcheval = False Then
                Return False
            End If

            clData4 = Nothing
            ' clData3 is rebuilt from oTimesheet for printing and is what every loop below reads.
            clData3 = ConvertToclSubmittedForPrinting(ldteDate, oTimesheet, True, clData4)

            ' The end date is start plus 6 or 13 days, e.g. a weekly span starting 8 March prints
            ' 8 March to 14 March.
            lSection = New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(520102) & GarviDex.Sites(nSiteID).FullSiteName & StringTable.StringTable.GetMessageText(126568) & Format(ldteDate, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(63582) & Format(IIf(lblnOneWeek = True, ldteDate.AddDays(6), ldteDate.AddDays(13)), StringTable.StringTable.GetMessageText(22826)), _
                                                     10, 20, 100, False) 'add each site

            lTotSection = New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(520148) & GarviDex.Sites(nSiteID).FullSiteName & StringTable.StringTable.GetMessageText(126568) & Format(ldteDate, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(63582) & Format(IIf(lblnOneWeek = True, ldteDate.AddDays(6), ldteDate.AddDays(13)), StringTable.StringTable.GetMessageText(22826)), _
                                                        10, 20, 100, False) 'Totals Section

            lrowheading = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 10, FontStyle.Bold, False)
            lrowheading.Cells.AddText(StringTable.StringTable.GetMessageText(520216))
            lrowheading.Cells.AddText(StringTable.StringTable.GetMessageText(257916))

            ' No final cell here, because rows of the totals section carry no total.
            lrowheadingTot = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 10, FontStyle.Bold, False)
            lrowheadingTot.Cells.AddText(StringTable.StringTable.GetMessageText(520240))
            lrowheadingTot.Cells.AddText(StringTable.StringTable.GetMessageText(257916))

            'add the cols to the heading
            For z = 0 To clData3.Columns.Count - 1
                lrowheading.Cells.AddText(clData3.Columns(z).NameOrAlias())
                lrowheadingTot.Cells.AddText(clData3.Columns(z).NameOrAlias())
            Next

            lrowheading.Cells.AddText(StringTable.StringTable.GetMessageText(520260))

            lSection.HeadingRows.Add(lrowheading)
            lTotSection.HeadingRows.Add(lrowheadingTot)

            'add the irregularly paid
            lclColumnSummary = New RosterSheet

            'get staff names...
            For x = 0 To clData3.Rows.Count - 1
                Dim lsStaffCode As String = clData3.Rows(x).StaffCode

                'If we've an irregular make sure the incoming staff's site is this site
                Dim bProceed As Boolean = True

                ' Only rows whose split minutes and adjustments are nonzero are checked against
                ' the staff member's site.
                If clData3.Rows(x).GetSplitColumnMinutesAndAdjustments(clData3.Columns) <> 0 Then

                    ' -1 means the staff code is not in this site's staff list, so the row is left
                    ' out of the totals section.
                    Dim ColumnSelectedRowIndex As Integer = clData2.IndexOf(lsStaffCode, True)

                    If ColumnSelectedRowIndex <> -1 Then

                        'this site could have been selected so we need to take the filter sites into account
                        If clData2(ColumnSelectedRowIndex).Sites.Count > 0 Then
                            ' The first listed site is taken as the paying site; only when it
                            ' differs from the printed site can the row go into lTotSection.
                            If clData2(ColumnSelectedRowIndex).Sites(0) <> lsSiteBeingPrinted Then
                                bProceed = True
                                'this person is not paid from this site - dont report against the site
                                If GarviDex.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                                    ' Under TABS, two sites mapping to the same non-empty entity
                                    ' count as one, so such staff are excluded.
                                    Dim datasheetSite As String = GlobalSettings.GetTABSEntity(lsSiteBeingPrinted, "")
                                    Dim staffSite As String = GlobalSettings.GetTABSEntity(clData2(ColumnSelectedRowIndex).Sites(0), "")

                                    If datasheetSite <> "" AndAlso datasheetSite = staffSite Then bProceed = False 'do not proceed
                                End If

                                If bProceed = True Then

                                    lrowT = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 8, FontStyle.Regular)
                                    lrowT.Cells.AddText(GarviDex.GetFullSiteName(clData2(ColumnSelectedRowIndex).Sites(0)))
                                    lrowT.Cells.AddText(clData2(ColumnSelectedRowIndex).FullName(False, False, False, False))

                                    'Add the splits
                                    For z = 0 To clData3.Columns.Count - 1
                                        ' Minutes become hours rounded to two places, e.g. 90
                                        ' gives 1.5 and 20 gives 0.33; zero prints as a blank
                                        ' cell.
                                        Dim time As Single = Round(clData3.Rows(x).GetSplitColumnMinutes(z) / 60, 2)
                                        If time = 0 Then
                                            lrowT.Cells.AddText((""))
                                        Else
                                            lrowT.Cells.AddText((time))
                                        End If
                                    Next z

                                    lTotSection.Rows.Add(lrowT)
                                End If

                            End If

                        End If
                    End If
                End If

                'irregularly paid until
                For y As Integer = 0 To CInt(IIf(lblnOneWeek, 6, 13))

                    ' Days run 0 to 6 or 0 to 13 per lblnOneWeek, and every paid split of those
                    ' days is checked.
                    For ip = 0 To clData3.Rows(x).Days(y).PaidSplits.Count - 1

                        ' Holds the ReallocatedFrom site code; an empty string means the split was
                        ' not reallocated and is skipped.
                        Dim sSiteCodeReallocatedTo = clData3.Rows(x).Days(y).PaidSplits(ip).ReallocatedFrom

                        If sSiteCodeReallocatedTo <> "" Then

                            For z = 0 To clData3.Columns.Count - 1

                                Dim lcol As clSubmitted.clTSCol = clData3.Rows(x).Days(y).PaidSplits(ip).SplitColumnMinutes(z)

                                Dim lMinutes As Integer
                                lMinutes = lcol.rawGetMinutes(0)

                                Dim nWage As Single
                                nWage = clData3.Rows(x).Days(y).PaidSplits(ip).SplitColumnMinutes(z).rawGetWage()

                                ' Entries with neither minutes nor wage are not added, so groups
                                ' and lines exist only for real amounts.
                                If lMinutes <> 0 OrElse nWage <> 0 Then

                                    ' Accumulates per site code, staff code and column; the loops
                                    ' below read these back as groups (sites) and lines (staff).
                                    Call lclColumnSummary.AddEntry(sSiteCodeReallocatedTo, clData3.Rows(x).StaffCode, z, lMinutes, nWage)

                                End If
                            Next z
                        End If

                    Next ip

                Next y

            Next x

            'sort the irregularly paid totals by site
            For intCHeck = 0 To lclColumnSummary.Groups.Count - 1

                ' One row per staff line within each site group: site name, staff name, then per
                ' column hours joined to the formatted wage.
                For intCheck2 = 0 To lclColumnSummary.Groups(intCHeck).Lines.Count - 1
                    lrowT = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 8, FontStyle.Regular)
                    lrowT.Cells.AddText(GarviDex.GetFullSiteName(lclColumnSummary.Groups(intCHeck).GroupCode))
                    lrowT.Cells.AddText(_comodMain.StaffName(clData2, False, True, lclColumnSummary.Groups(intCHeck).Lines(intCheck2).LineName, False, False, "", False))

                    Dim SiteTotalTime As Single = 0

                    For y = 0 To clData3.Columns.Count - 1
                        Dim iTotalTime As Single
                        Dim iTotalWage As Single

                        iTotalTime = Round(lclColumnSummary.Groups(intCHeck).Lines(intCheck2).GetMinutes(y) / 60, 2)
                        iTotalWage = lclColumnSummary.Groups(intCHeck).Lines(intCheck2).GetAmount(y)

                        If iTotalTime = 0 AndAlso iTotalWage = 0 Then
                            lrowT.Cells.AddText((""))
                        Else
                            lrowT.Cells.AddText(iTotalTime & StringTable.StringTable.GetMessageText(4824) & Format(iTotalWage, StringTable.StringTable.GetMessageText(245938)))
                        End If

                        ' The running value adds wages, not hours, so the last cell is the wage
                        ' total, e.g. 10.00 and 5.50 give 15.50.
                        SiteTotalTime += iTotalWage
                    Next y
                    lrowT.Cells.AddText(Format(SiteTotalTime, StringTable.StringTable.GetMessageText(245938)))

                    lSection.Rows.Add(lrowT)
                Next

            Next
            '*******************************************
            'END Sort the irregularly paid totals 
            'by site
            '*******************************************

            'add the total of irregularly paid
            If lSection.Rows.Count > 0 Then

                ' Added only when group rows exist; it uses the summary's column totals across all
                ' groups, not a re-sum of printed cells.
                Dim SiteTotalsRow As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 8, FontStyle.Regular)
                SiteTotalsRow.Cells.AddText("")
                SiteTotalsRow.Cells.AddText(StringTable.StringTable.GetMessageText(237476))

                Dim SiteTotalTime As Single = 0

                For y = 0 To clData3.Columns.Count - 1
                    Dim iTotalTime As Single
                    Dim iTotalWage As Single

                    iTotalTime = Round(lclColumnSummary.TotalMinutes(y) / 60, 2)
                    iTotalWage = lclColumnSummary.SumColumn(y)

                    If iTotalTime = 0 AndAlso iTotalWage = 0 Then
                        SiteTotalsRow.Cells.AddText("")
                    Else
                        SiteTotalsRow.Cells.AddText(iTotalTime & StringTable.StringTable.GetMessageText(4824) & Format(iTotalWage, StringTable.StringTable.GetMessageText(245938)))
                    End If

                    SiteTotalTime += iTotalWage
                Next y
                SiteTotalsRow.Cells.AddText(Format(SiteTotalTime, StringTable.StringTable.GetMessageText(245938)))
                lSection.Rows.Add(SiteTotalsRow)
                ' The first two columns are left-aligned and the rest right-aligned; the last row,
                ' the totals row, is then made bold.
                lSection.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 8, FontStyle.Bold)
                lSection.ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleLeft, 8, FontStyle.Regular)

                'now rows
                For colIterator = 2 To lSection(False) - 1
                    lSection.ApplyColumnStyle(colIterator, modPrint.enumTextAlignment.MiddleRight, 8, FontStyle.Regular)
                Next
                lSection.ApplyRowStyle(lSection.Rows.Count - 1, modPrint.enumTextAlignment.MiddleRight, 8, FontStyle.Bold)

                clData.Sections.Add(lSection)
            End If

            If lTotSection.Rows.Count > 0 Then

                ' Sorted on the site name column so staff from the same paying site sit together.
                lTotSection.SortByColumn(0)
                lTotSection.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 8, FontStyle.Bold)
                lTotSection.ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleLeft, 8, FontStyle.Regular)

                'now rows
                For colIterator = 2 To lTotSection(False) - 1
                    lTotSection.ApplyColumnStyle(colIterator, modPrint.enumTextAlignment.MiddleRight, 8, FontStyle.Regular)
                Next

                clData.Sections.Add(lTotSection)

            End If 'there were extra rows to process

        Next

        ' Runs once after every site has been processed.
        Call StartupHelpers.StartupTasks.ShowNoMainSite(aoParent, True, False)  'back to Normal

        ' With no sections the ByRef outputs are left unchanged and the caller gets False.
        If clData.Sections.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(aoParent, StringTable.StringTable.GetMessageText(520286), MsgBoxStyle.OkOnly, Nothing)
            Return False
        Else

            ' Stripping happens before the widths are measured, so orientation reflects only the
            ' columns that remain.
            If LocOpts.Control.HideEmptyTSCols Then
                clData.StripEmptyColumns()
            End If

            Dim columnsMax As Integer = 0 'allow for differing columns across sites (e.g. equipment hire cols missing?)
            For Counter = 0 To clData.Sections.Count - 1
                If clData.Sections(Counter)(False) > columnsMax Then columnsMax = clData.Sections(Counter)(False)
            Next

            ' Landscape when the widest section exceeds 15 columns, e.g. 2 fixed cells, 13
            ' timesheet columns and the total make 16.
            abLandscape = (columnsMax > 15)

            ' The title date depends only on the fortnightly setting, not on each site's
            ' ProcessWeekly flag used for the section dates.
            asTitle = StringTable.StringTable.GetMessageText(520402) & Format(If(GarviDex.FortnightlyTimesheet, adtDateTo, dtDateTo), StringTable.StringTable.GetMessageText(12760))
            aclData = clData

            Return True
        End If

    End Function
End Module
End Namespace
