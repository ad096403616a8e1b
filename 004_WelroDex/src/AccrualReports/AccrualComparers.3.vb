' Gathers a site's staff list, submitted timesheet and clock-in data, then builds printable report
' sections and print notes from them. LoadStaffList and LoadSourceData fill the staff, timesheet
' and weekly clock objects through ByRef parameters, and BuildSectionRows needs those objects
' already filled. BuildSectionRows compares each person's rostered shift with their first and last
' clock punches, one week at a time, and appends a sorted section to the shared clPrintData.
' ShowReport hands the finished clPrintData to a print options dialog. BuildSitePrintData works
' separately, looping over several sites and appending timesheet notes to the same kind of print
' data.
Imports WelroDex
Imports WelroDex.TimesheetUtilsv2_0
Imports ObsaTo.Core

Namespace AccrualReports
Partial Module AccrualComparers

#Region "Public Functions"

    ''' <summary>
    ''' Adds one section to prd for a single week of a site. The section holds a row for each
    ''' staff-day where the rostered shift and the clock times differ by more than ingMinutes, or
    ''' where one of the two is missing. A week with no such rows adds nothing to prd.
    ''' </summary>
    Private Sub BuildSectionRows(staffMember As clStaff, ByRef prd As clPrintData, submitted As clSubmitted,
                                 clkWeek1 As clClockTimes, clkWeek2 As clClockTimes, SiteName As String,
                                 secondWeek As Boolean, startDate As Date, includeExceptions As Boolean, ingMinutes As Integer)
        Dim tblSection As clPrintData.SectionDetail
        Dim tblRowLabel As clPrintData.HeadingRowDetail
        Dim entries As List(Of PrintEntry)
        Dim day As Integer, dayNoToUse As Integer
        Dim clk As clClockTimes
        Dim rowIndex As Integer, entryIndex As Integer
        Dim arrSplits As List(Of clSubmitted.clPaidSplit)
        Dim blnInclude As Boolean
        Dim strShiftStart As String, strClockIn As String, strShiftFinish As String, strClockOut As String
        Dim tmp_clkIn As clTime
        Dim blnHasClock As Boolean
        Dim ShiftStart As clTime, ShiftFinish As clTime
        Dim entryNo As Integer
        Dim entry As PrintEntry
        Dim row As clPrintData.RowDetail
        Dim tmp_clkOut As clTime

        ' The section title joins two message texts, the site name and startDate formatted with a
        ' message-table pattern.
        tblSection = New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(218904) & SiteName & _
                            StringTable.StringTable.GetMessageText(218950) & _
                            Format(startDate, StringTable.StringTable.GetMessageText(22826)), 20, 28, 100, False)

        ' The heading has seven labelled cells, and each data row below adds seven cells in the
        ' same order.
        tblRowLabel = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        tblRowLabel.Cells.AddText(StringTable.StringTable.GetMessageText(29224), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, clPrintData.enumBorders.None, False, Nothing)
        tblRowLabel.Cells.AddText(StringTable.StringTable.GetMessageText(219000), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, clPrintData.enumBorders.None, False, Nothing)
        tblRowLabel.Cells.AddText(StringTable.StringTable.GetMessageText(131624), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, clPrintData.enumBorders.None, False, Nothing)
        tblRowLabel.Cells.AddText(StringTable.StringTable.GetMessageText(219010), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, clPrintData.enumBorders.None, False, Nothing)
        tblRowLabel.Cells.AddText(StringTable.StringTable.GetMessageText(219032), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, clPrintData.enumBorders.None, False, Nothing)
        tblRowLabel.Cells.AddText(StringTable.StringTable.GetMessageText(219056), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, clPrintData.enumBorders.None, False, Nothing)
        tblRowLabel.Cells.AddText(StringTable.StringTable.GetMessageText(219080), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM, clPrintData.enumBorders.None, False, Nothing)
        tblSection.HeadingRows.Add(tblRowLabel)

        entries = New List(Of PrintEntry)
        For day = 0 To 6
            'for each CLOCK TIMES ACTIVITY of day..
            dayNoToUse = day + If(secondWeek, 7, 0)
            ' The clock object holds one week, so its day index wraps with Mod 7, while the
            ' submitted rows span both weeks. For example, secondWeek with day 3 gives dayNoToUse
            ' 10: clkWeek2 day 3 and submitted day 10.
            clk = If(secondWeek, clkWeek2, clkWeek1)
            For rowIndex = 0 To submitted.Rows.Count - 1
                ' IndexOf returns -1 when this staff code has no clock entry that day, and the
                ' check below relies on that.
                entryIndex = clk.Days(dayNoToUse Mod 7).Entries.IndexOf(submitted.Rows(rowIndex).StaffCode)
                arrSplits = submitted.Rows(rowIndex).Days(dayNoToUse).GetMergedSplits(submitted.Columns)
                blnInclude = False
                ' Each time starts as the same placeholder text, so a missing shift or clock still
                ' prints something in its cell.
                strShiftStart = StringTable.StringTable.GetMessageText(25248)
                strClockIn = StringTable.StringTable.GetMessageText(25248)
                strShiftFinish = StringTable.StringTable.GetMessageText(25248)
                strClockOut = StringTable.StringTable.GetMessageText(25248)
                tmp_clkIn = Nothing
                tmp_clkOut = Nothing
                blnHasClock = False

                ' Only the first and last punches of the day are used as clock-in and clock-out.
                ' Any punches in between are ignored.
                If entryIndex <> -1 AndAlso clk.Days(dayNoToUse Mod 7).Entries(entryIndex).ClockTimes.Count > 0 Then
                    blnHasClock = True
                    tmp_clkIn = clk.Days(dayNoToUse Mod 7).Entries(entryIndex).ClockTimes(0).Time
                    strClockIn = tmp_clkIn.ToString(False, False)
                    tmp_clkOut = clk.Days(dayNoToUse Mod 7).Entries(entryIndex).ClockTimes(clk.Days(dayNoToUse Mod 7).Entries(entryIndex).ClockTimes.Count - 1).Time
                    strClockOut = tmp_clkOut.ToString(False, False)
                End If

                ' The shift runs from the start of the first merged split to the end of the last,
                ' so breaks between splits are not compared.
                If arrSplits.Count > 0 Then
                    ShiftStart = arrSplits(0).Span.StartTime
                    ShiftFinish = arrSplits(arrSplits.Count - 1).Span.EndTime
                    strShiftStart = ShiftStart.ToString(False, False)
                    strShiftFinish = ShiftFinish.ToString(False, False)
                    If blnHasClock Then
                        ' With a single punch, clock-in and clock-out are the same time. The row
                        ' is included either when exceptions are requested or when both the start
                        ' and the finish differences exceed the tolerance.
                        If clk.Days(dayNoToUse Mod 7).Entries(entryIndex).ClockTimes.Count = 1 Then
                            If includeExceptions Then blnInclude = True
                            If CompareTimes(tmp_clkIn, ShiftStart) > ingMinutes AndAlso CompareTimes(ShiftFinish, tmp_clkOut) > ingMinutes Then
                                blnInclude = True
                            End If
                        Else
                            ' With two or more punches, either a late start or an early finish
                            ' beyond ingMinutes is enough to include the row.
                            strClockOut = tmp_clkOut.ToString(False, False)
                            If CompareTimes(tmp_clkIn, ShiftStart) > ingMinutes Then blnInclude = True
                            If ShiftFinish - tmp_clkOut > ingMinutes Then blnInclude = True
                        End If
                    ElseIf includeExceptions Then
                        ' A rostered shift with no clock punches is reported only when exceptions
                        ' are requested.
                        blnInclude = True
                    End If
                ElseIf blnHasClock Then
                    ' Clock punches with no rostered shift are always reported.
                    blnInclude = True
                End If

                If blnInclude Then
                    ' The date adds the unshifted day (0 to 6) to startDate, so startDate must be
                    ' the first day of the week being printed.
                    entries.Add(New PrintEntry(_comodMain.StaffName(staffMember, False, False, submitted.Rows(rowIndex).StaffCode, False, False, "", False),
                                               startDate.AddDays(day), strShiftStart, strClockIn, strShiftFinish, strClockOut))
                End If
            Next
        Next

        ' An empty week adds no section, so prd gets no heading without rows.
        If entries.Count > 0 Then
            ' Row order comes entirely from PrintEntryComparer, not from the roster or day order.
            entries.Sort(New PrintEntryComparer())
            For entryNo = 0 To entries.Count - 1
                entry = entries(entryNo)
                row = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                ' The seven cells line up with the seven heading labels, and the date is printed
                ' twice using two different format patterns.
                row.Cells.AddText(entry.EmployeeName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                row.Cells.AddText(Format(entry.Date, StringTable.StringTable.GetMessageText(219136)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                row.Cells.AddText(Format(entry.Date, StringTable.StringTable.GetMessageText(219148)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                row.Cells.AddText(entry.Project, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                row.Cells.AddText(entry.Task, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                row.Cells.AddText(entry.Category, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                row.Cells.AddText(entry.Remarks, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                tblSection.Rows.Add(row)
                entry = Nothing
            Next
            ' Column 0 is left-aligned after the rows are added, overriding the centred alignment
            ' set on each row.
            tblSection.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.None)
            prd.Sections.Add(tblSection)
        End If
    End Sub

    ''' <summary>
    ''' Chooses between the centralised payroll-bureau reads and the local file reads. In both cases
    ''' submitted is finally replaced by the printable conversion of the API timesheet.
    ''' </summary>
    Private Sub LoadSourceData(frm As Form, SiteName As String, startDate As Date, ByRef submitted As clSubmitted,
                               ByRef clkWeek1 As clClockTimes, ByRef clkWeek2 As clClockTimes)
        Dim clsApiSubmitted As Timesheet = Nothing

        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            _comodSerialise.CentralisedReadTimesheet(frm, False, True, SiteName, startDate, New clSubmitted.clRows(), New Timesheet.DayList(),
                                                     submitted, Nothing, clsApiSubmitted, False, False, True, False)
            ' The clSubmitted filled by the read above is discarded in favour of this conversion.
            submitted = modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(startDate, clsApiSubmitted, False, Nothing)
            ' The bureau path always reads both weeks' clock files, with the second starting seven
            ' days later.
            _comodSerialise.CentralisedReadClockFile(frm, False, SiteName, startDate, clkWeek1, False, True)
            _comodSerialise.CentralisedReadClockFile(frm, False, SiteName, startDate.AddDays(7), clkWeek2, False, True)
        Else
            _comodSerialise.ReadSubmittedOrTimesheet(frm, SiteName, startDate, clsApiSubmitted, submitted, False, True, False, False)
            submitted = modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(startDate, clsApiSubmitted, False, Nothing)
            clkWeek1 = _comodSerialise.ReadLocalClockFile(SiteName, startDate, False, -1, False, False)
            ' For weekly timesheets clkWeek2 is not assigned here and keeps whatever the caller
            ' passed in.
            If _comodFiles.GarviDex.FortnightlyTimesheet Then
                clkWeek2 = _comodSerialise.ReadLocalClockFile(SiteName, startDate.AddDays(7), False, -1, False, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The staff reader fills apiStaff, and staffMember is then replaced by the converted print
    ''' staff, whatever the reader put in it.
    ''' </summary>
    Private Sub LoadStaffList(frm As Form, SiteName As String, ByRef staffMember As clStaff)
        Dim apiStaff As StaffList
        apiStaff = New StaffList()
        _comodSerialise.ReadStaff(frm, _comodMain.gbUsingSiteLevelDepartments, False, SiteName, staffMember, Nothing, apiStaff,
                                  False, False, False, False, True, False, True, Nothing, False)
        staffMember = CType(ToPrintStaff(apiStaff), clStaff)
    End Sub

    ''' <summary>
    ''' Wraps the finished print data in a print options form shown against frmOwner.
    ''' </summary>
    Private Sub ShowReport(reportName As String, prd As clPrintData, frmOwner As Form)
        ShowDialogFor(New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(520030), StringTable.StringTable.GetMessageText(520066),
                                                              reportName, prd, New CustomisedAward(), False, False, "", Nothing, Nothing,
                                                              False, "", False, False, False, Nothing, "", False), frmOwner)
    End Sub

    ''' <summary>
    ''' Appends print notes for each requested site to prd and sets str_v to a title containing the
    ''' start date. lst_intSiteIndexes is read by the same position as lst_strSiteNames, so it must
    ''' be at least as long. The names are not used, because each site's name comes from its index.
    ''' Returns False as soon as one site's timesheet cannot be read, leaving the notes from earlier
    ''' sites in prd and str_v unchanged.
    ''' </summary>
    Public Function BuildSitePrintData(ByVal frmtarget As Form, ByRef prd As clPrintData, ByVal dteStartDate As Date, ByRef str_v As String,
                                       ByVal lst_strSiteNames As List(Of String), ByVal lst_intSiteIndexes As List(Of Integer),
                                       ByVal dteWeekStart As Date) As Boolean
        Dim Site_Start_Date As Date = dteWeekStart.AddDays(7)

        For s = 0 To lst_strSiteNames.Count - 1
            Dim siteIndex As Integer = lst_intSiteIndexes(s)
            Dim curr_site_name As String = _comodFiles.GarviDex.Sites(siteIndex).SiteName

            ' Fortnightly sites that are not processed weekly start at dteWeekStart, and all
            ' others start a week later. For example, with dteWeekStart on the 1st, a weekly site
            ' uses the 8th.
            Dim Site_Start_Date_Adjusted As Date = CDate(IIf(_comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not _comodFiles.GarviDex.Sites(siteIndex).ProcessWeekly,
                                                             dteWeekStart, Site_Start_Date))

            ' Notes are limited to one week unless timesheets are fortnightly and the site is not
            ' processed weekly.
            Dim thisWeekOnly As Boolean = Not _comodFiles.GarviDex.FortnightlyTimesheet
            If _comodFiles.GarviDex.Sites(siteIndex).ProcessWeekly Then
                thisWeekOnly = True
            End If

            Dim submitted As New clSubmitted
            Dim clsApiSubmitted As Timesheet = Nothing

            ' A failed read stops the whole loop, so later sites get no notes.
            If Not _comodSerialise.CentralisedReadTimesheet(frmtarget, False, False, curr_site_name, Site_Start_Date_Adjusted, New clSubmitted.clRows(),
                                                            New Timesheet.DayList(), submitted, Nothing, clsApiSubmitted, False, False, True, False) Then
                BuildSitePrintData = False
                Exit Function
            End If

            submitted = modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(Site_Start_Date_Adjusted, clsApiSubmitted, False, Nothing)

            ' Notes are added to prd under the site's full name, not the short name used for
            ' reading.
            modConvertToPrintableData.Process_Print_Notes(prd, Site_Start_Date_Adjusted, submitted, _comodFiles.GarviDex.Sites(siteIndex).FullSiteName,
                                                          thisWeekOnly)
        Next s

        StartupHelpers.StartupTasks.ShowNoMainSite(frmtarget, True, True)
        ' The title date follows only the global fortnightly setting, not each site's
        ' ProcessWeekly flag. Unlike the start dates in the loop, it can therefore differ from the
        ' date used for a weekly site.
        str_v = StringTable.StringTable.GetMessageText(370862) & Format(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, dteWeekStart, Site_Start_Date),
                                                                        StringTable.StringTable.GetMessageText(12760))
        BuildSitePrintData = True
    End Function

#End Region

End Module
End Namespace
