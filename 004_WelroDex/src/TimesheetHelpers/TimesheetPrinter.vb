' Builds printable timesheet reports as clPrintData sections and shows the print-options dialogs
' for them. There are four kinds: a per-site timesheet summary, a summary of every configured
' site, detailed per-staff timesheets broken down by column, and per-staff shift listings. Where
' period dates are supplied, each period's timesheet is re-read through _comodSerialise and
' converted to clSubmitted before rows are built. Every per-staff section gets its heading from
' SummaryHeading, and staff order comes from GetStaffCodesToPrint, which must run first.
' Empty-column stripping and the small-font restyling are applied after the sections exist,
' because both work on what is already in the print data.
Option Explicit On

Imports WelroDex
Imports WelroDex.clPrintData
Imports WelroDex.modPrint

Namespace TimesheetHelpers
Module TimesheetPrinter

  ''' <summary>
  ''' Holds one site's timesheet, staff list and pay group while the all-sites summary is gathered,
  ''' so that reallocated splits can be moved between sites before any section is built.
  ''' </summary>
  Private Class SiteTimesheet
    Public SiteName As String
    Public FullSiteName As String
    Public Timesheet As clSubmitted
    Public Staff As clStaff
    Public PayGroup As clGroups.clPayGroup
  End Class

  ''' <summary>
  ''' Works out whether the report is weekly and which site name applies, then fills the overall,
  ''' department and hour-type print data through AddTimesheetSummary. siteIndex -1 means no site is
  ''' selected, and the session username is then used as the site name.
  ''' </summary>
  Public Sub PrintTimesheetSummary(ByVal frm As System.Windows.Forms.Form, ByRef printData As clPrintData, ByRef deptPrintData As clPrintData, ByRef hourTypePrintData As clPrintData, siteIndex As Integer, title As String, startDate As Date, useGroupDates As Boolean, timesheet As clSubmitted, staff As clStaff)
    Dim weekly As Boolean
    Dim siteName As String
    Dim showHrsAndCodes, showCodes As Boolean
    Dim payrollSiteIndex As Integer
    Dim showPayGroup As Boolean

    ' Weekly is the inverse of the global fortnightly flag. A site's or payroll site's
    ' ProcessWeekly can only switch it to weekly, never back to fortnightly.
    weekly = Not _comodFiles.GarviDex.FortnightlyTimesheet
    siteName = Cloud.Session.modSession.Username

    If siteIndex <> -1 Then
      If _comodFiles.GarviDex.Sites(siteIndex).ProcessWeekly Then
        weekly = True
      End If

      siteName = _comodFiles.GarviDex.Sites(siteIndex).SiteName

      ' When the site names a separate payroll main site and that site is found, its weekly flag
      ' and site name take over. If IndexOf returns -1, the selected site's own values stay.
      If _comodFiles.GarviDex.Sites(siteIndex).SeparatePayrollForMainSite <> "" Then
        payrollSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(siteIndex).SeparatePayrollForMainSite)

        If payrollSiteIndex <> -1 Then
          If _comodFiles.GarviDex.Sites(payrollSiteIndex).ProcessWeekly Then
            weekly = True
          End If

          siteName = _comodFiles.GarviDex.Sites(payrollSiteIndex).SiteName
        End If
      End If
    End If

    showHrsAndCodes = _comodFiles.GlobalSettings.HrsAndCodesOnTSSummary
    ' Codes need the hours-and-codes setting on and UsingXero(False) returning False, while hours
    ' alone need only the setting.
    showCodes = _comodFiles.GlobalSettings.HrsAndCodesOnTSSummary AndAlso Not _comodMain.UsingXero(False)
    showPayGroup = _comodFiles.GlobalSettings.PayGroupOnTSSummary

    ' The SEE_FINANCIALS permission is passed as showFinancials, and AddTimesheetSummary clears
    ' showDollars when that permission is missing.
    AddTimesheetSummary(title, startDate, timesheet, staff, printData, useGroupDates, weekly, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), _comodFiles.GlobalSettings.DollarsOnTSSummary, showHrsAndCodes, showCodes, showPayGroup, deptPrintData, hourTypePrintData, siteName)

    ' Each of the three print data objects is stripped only after AddTimesheetSummary has added
    ' all of its sections, so column emptiness is judged across the whole report.
    If _comodFiles.LocOpts.Control.HideEmptyTSCols Then
      printData.StripEmptyColumns()
    End If

    If _comodFiles.LocOpts.Control.HideEmptyTSCols Then
      deptPrintData.StripEmptyColumns()
    End If

    If _comodFiles.LocOpts.Control.HideEmptyTSCols Then
      hourTypePrintData.StripEmptyColumns()
    End If
  End Sub

  ''' <summary>
  ''' Sorts and refreshes the timesheet, then adds one section per distinct paid-split department to
  ''' deptPrintData and one overall section to printData. Some session users also get a section in
  ''' hourTypePrintData. All of these sections share the same pay group and flags.
  ''' </summary>
  Private Sub AddTimesheetSummary(ByVal title As String, ByVal startDate As Date, ByVal timesheet As clSubmitted, ByVal staff As clStaff, ByRef printData As clPrintData, ByVal useGroupDates As Boolean, ByVal weekly As Boolean, ByVal showFinancials As Boolean, ByVal showDollars As Boolean, ByVal showHrsAndCodes As Boolean, ByVal showCodes As Boolean, ByVal showPayGroup As Boolean, ByRef deptPrintData As clPrintData, ByRef hourTypePrintData As clPrintData, Optional siteName As String = "")
    Dim payGroup As clGroups.clPayGroup
    Dim hasDepartments As Boolean
    Dim departments As List(Of String)
    Dim ri, di, si, i As Integer

    ' With group dates, the pay group in force at startDate is looked up from the shared groups.
    ' Otherwise the timesheet's own pay groups are used.
    If useGroupDates Then
      payGroup = _comodFiles.Groups.GetPayGroupAt(startDate)
    Else
      payGroup = timesheet.PayGroups
    End If

    hasDepartments = False

    If Not showFinancials Then
      showDollars = False
    End If

    ' Rows are sorted before any section is built so that every section lists staff in the same
    ' order, with the first-name or last-name choice taken from LocOpts.
    timesheet.Rows.Sort(staff, False, _comodFiles.LocOpts.SortTimesheetsbyFirst, False, False)

    ' Wage rates are refreshed using the timesheet's own start date rather than the startDate
    ' parameter.
    timesheet.UpdateWageRatesAndTerminations(staff, siteName, timesheet.TimeSheetStartDate)

    departments = New List(Of String)

    ' Every paid split of every day of every row is scanned, and empty department names are
    ' ignored. Departments keep first-seen order, so splits in "Bar", "", "Kitchen", "Bar" yield
    ' ["Bar", "Kitchen"] and therefore two department sections.
    For ri = 0 To timesheet.Rows.Count - 1
      For di = 0 To timesheet.Rows(ri).Days.Count - 1
        For si = 0 To timesheet.Rows(ri).Days(di).PaidSplits.Count - 1
          If timesheet.Rows(ri).Days(di).PaidSplits(si).Department <> "" Then
            hasDepartments = True

            If Not departments.Contains(timesheet.Rows(ri).Days(di).PaidSplits(si).Department) Then
              departments.Add(timesheet.Rows(ri).Days(di).PaidSplits(si).Department)
            End If
          End If
        Next si
      Next di
    Next ri

    ' When no split carries a department, deptPrintData receives no sections at all.
    If hasDepartments Then
      For i = 0 To departments.Count - 1
        deptPrintData.Sections.Add(_comodMain.SummaryData(siteName, startDate, staff, title, useGroupDates, timesheet, payGroup, departments(i), weekly, showFinancials, showDollars, showHrsAndCodes, showCodes, showPayGroup, False))
      Next i
    End If

    ' The overall section passes an empty department name, in contrast to the per-department
    ' sections above.
    printData.Sections.Add(_comodMain.SummaryData(siteName, startDate, staff, title, useGroupDates, timesheet, payGroup, "", weekly, showFinancials, showDollars, showHrsAndCodes, showCodes, showPayGroup, False))

    ' The hour-type section is built only when the session username equals one of two
    ' message-table strings. For other users, hourTypePrintData stays as the caller passed it.
    If Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(280664) OrElse Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(280684) Then
      hourTypePrintData.Sections.Add(_comodMain.TimesheetsByHourType(startDate, timesheet, title, staff, RosterRules2.StaffRosterHelpers.BuildStaffExt(siteName, _comodFiles.StaffAPI), payGroup, weekly))
    End If
  End Sub

  ''' <summary>
  ''' Builds one summary section per configured site, optionally strips empty columns, restyles wide
  ''' reports, and shows the print-options dialog titled with the week's start date.
  ''' </summary>
  Public Sub PrintSiteSummaries(ByVal frm As System.Windows.Forms.Form, ByVal startDate As Date)
    Dim printData As clPrintData
    Dim reportTitle As String
    Dim si, ci As Integer

    printData = New clPrintData

    BuildSiteSummaries(frm, printData, startDate, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), _comodFiles.GlobalSettings.DollarsOnTSSummary)

    If _comodFiles.LocOpts.Control.HideEmptyTSCols = True Then
      printData.StripEmptyColumns()
    End If

    ' If any section has more than 15 columns, every section gets 8-point centred bordered columns
    ' from index 1 onward. Column 0 keeps its style, and heading row 0 becomes bold 8-point.
    If printData.MaxColumnsInASection() > 15 Then
      For si = 0 To printData.Sections.Count - 1
        For ci = 1 To printData.Sections(si).ColumnCount(False) - 1
          printData.Sections(si).ApplyColumnStyle(ci, enumTextAlignment.MiddleCentre, 8, FontStyle.Regular, enumBorders.All)
        Next ci

        printData.Sections(si).ApplyHeadingRowStyle(0, enumTextAlignment.MiddleCentre, 8, FontStyle.Bold, enumBorders.All)
      Next si
    End If

    ' The title is a message-table prefix followed by the start date formatted as dd/MM/yyyy.
    reportTitle = StringTable.StringTable.GetMessageText(280702) & Format(startDate, "dd/MM/yyyy")

    ' Both dialog classes receive identical arguments; CaptureInProgress only selects which one is
    ' used. The flag built from more than 35 columns in a section is passed through as is.
    If AppSettings.ControlHelpers.CaptureInProgress Then
      Dim printChoice As New DataLibrary.PrintOptionsForm(StringTable.StringTable.GetMessageText(280734), StringTable.StringTable.GetMessageText(280764), reportTitle, printData, New ObsaTo.Core.CustomisedAward, True, printData.MaxColumnsInASection() > 35, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
      printChoice.ShowDialog(frm)
    Else
      Dim printChoice As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(280734), StringTable.StringTable.GetMessageText(280764), reportTitle, printData, New ObsaTo.Core.CustomisedAward, True, printData.MaxColumnsInASection() > 35, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
      printChoice.ShowDialog(frm)
    End If
  End Sub

  ''' <summary>
  ''' Reads each site's timesheet and staff for startDate and converts them for printing. Splits are
  ''' then moved to the site they were reallocated from, and one section per site is added, titled
  ''' with the site's full name.
  ''' </summary>
  Private Sub BuildSiteSummaries(ByVal frm As Form, ByRef printData As clPrintData, ByVal startDate As Date, showFinancials As Boolean, showDollars As Boolean)
    Dim list As List(Of SiteTimesheet)
    Dim li, siteCtr As Integer
    Dim sitedetail As SiteTimesheet
    Dim apiTimesheet As ObsaTo.Core.Timesheet
    Dim apiStaff As ObsaTo.Core.StaffList
    Dim sd As clGarviDexSettings.clSite

    ' Dollars are never shown without the financial permission, whatever the caller passed.
    If Not showFinancials Then
      showDollars = False
    End If

    list = New List(Of SiteTimesheet)

    'Gather all sites for loop
    For siteCtr = 0 To _comodFiles.GarviDex.Sites.Count - 1
      sd = _comodFiles.GarviDex.Sites(siteCtr)

      If sd.SeparatePayrollForMainSite = "" Or True Then
        ' Each configured site gets its own entry keyed by its short site name.
        ' CombineTimesheetData later matches split ReallocatedFrom values against that short name.
        sitedetail = New SiteTimesheet
        sitedetail.SiteName = sd.SiteName
        sitedetail.FullSiteName = sd.FullSiteName

        ' apiTimesheet is reset before each read so that nothing from the previous site's
        ' iteration is passed into this site's read.
        apiTimesheet = Nothing
        _comodSerialise.CentralisedReadTimesheet(frm, False, False, sd.SiteName, startDate, New clSubmitted.clRows, New ObsaTo.Core.Timesheet.DayList, sitedetail.Timesheet, Nothing, apiTimesheet, False, False, True, False)

        apiStaff = Nothing
        _comodSerialise.ReadStaff(frm, False, False, sd.SiteName, sitedetail.Staff, New ObsaTo.Core.StaffList, apiStaff, False, False, False, False, True, False, True, Nothing, False)

        ' With pay-group batches, this site's batch is loaded before GetPayGroupAt, so the pay
        ' group read on the next line belongs to this site. Swapping the two steps would pick up
        ' the previous site's groups.
        If _comodFiles.GarviDex.UsePayGroupBatches Then
          _comodSerialise.CentralisedReadPayGroups(_comodFiles.GarviDex.Sites(siteCtr).PayGroupBatch)
        End If

        sitedetail.PayGroup = _comodFiles.Groups.GetPayGroupAt(startDate)

        ' Staff and timesheet are rebuilt from the API objects returned by the reads. This
        ' replaces whatever the read calls placed in the SiteTimesheet fields.
        sitedetail.Staff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(apiStaff)

        sitedetail.Timesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(startDate, apiTimesheet, False, Nothing)

        list.Add(sitedetail)
      End If

      sd = Nothing
    Next siteCtr

    StartupHelpers.StartupTasks.ShowNoMainSite(frm, True, False)

    ' Reallocated splits must be moved before sections are built, or each site's section would
    ' show hours under the site where they were entered.
    CombineTimesheetData(list)

    For li = 0 To list.Count - 1
      ' The weekly flag here comes only from the global fortnightly setting; per-site
      ' ProcessWeekly is not consulted.
      printData.Sections.Add(_comodMain.SummaryData(list(li).SiteName, startDate, list(li).Staff, list(li).FullSiteName, False, list(li).Timesheet, list(li).PayGroup, "", Not _comodFiles.GarviDex.FortnightlyTimesheet, showFinancials, showDollars, True, False, False, True))
    Next li
  End Sub

  ''' <summary>
  ''' Moves every paid split whose ReallocatedFrom names another gathered site into that site's
  ''' timesheet, on the same staff row and day, then re-sorts every timesheet's rows. Splits naming
  ''' no gathered site stay where they are.
  ''' </summary>
  Private Sub CombineTimesheetData(ByRef timesheets As List(Of SiteTimesheet))
    Dim li, ri, i, si, ti, lastDay As Integer
    Dim masteritem As clSubmitted.clRow
    Dim reallocatedFrom As String

    For li = 0 To timesheets.Count - 1 'Each Timesheet
      'Loop through each row in submitted
      For ri = 0 To timesheets(li).Timesheet.Rows.Count - 1
        masteritem = timesheets(li).Timesheet.Rows(ri)

        ' Days 0 to 13 cover a fortnight and days 0 to 6 a week. The global setting decides which
        ' applies, for every site.
        If _comodFiles.GarviDex.FortnightlyTimesheet Then
          lastDay = 13
        Else
          lastDay = 6
        End If

        For i = 0 To lastDay
          ' Splits are walked backwards so that RemoveAt only shifts indices already visited. With
          ' splits 0 to 2, removing 2 and then 1 leaves split 0 still at index 0.
          For si = masteritem.Days(i).PaidSplits.Count - 1 To 0 Step -1
            reallocatedFrom = masteritem.Days(i).PaidSplits(si).ReallocatedFrom

            If reallocatedFrom <> "" Then
              'move the split to the timesheet of the site it was reallocated from
              For ti = 0 To timesheets.Count - 1
                If timesheets(ti).SiteName = reallocatedFrom Then
                  ' AddIfNew returns the target site's row for this staff code and non-payroll
                  ' flag, creating the row when that site has none.
                  Dim newmergeditem As clSubmitted.clRow = timesheets(ti).Timesheet.Rows.AddIfNew(masteritem.StaffCode, masteritem.IsNonPayrollEntry)

                  ' A clone is added so the target row does not share the object being removed
                  ' here. The day's splits are re-sorted because the clone is appended at the end.
                  newmergeditem.Days(i).PaidSplits.Add(Clone(Of clSubmitted.clPaidSplit)(masteritem.Days(i).PaidSplits(si)))
                  newmergeditem.Days(i).SortPaidSplits()

                  masteritem.Days(i).PaidSplits.RemoveAt(si)

                  Exit For
                End If
              Next ti
            End If
          Next si
        Next i

        masteritem = Nothing
      Next ri
    Next li

    ' Rows are re-sorted because AddIfNew may have added rows to a site's timesheet during the
    ' moves.
    For li = 0 To timesheets.Count - 1
      timesheets(li).Timesheet.Rows.Sort(timesheets(li).Staff, False, False, False, False)
    Next li
  End Sub

  ''' <summary>
  ''' For users whose session username equals one of four message-table strings, this fills external
  ''' payroll codes and builds both a detailed column timesheet and a shift listing for each staff
  ''' member. All other users get only shift listings, after being asked whether to split by site.
  ''' </summary>
  Public Sub PrintDetailTimesheets(ByVal frm As System.Windows.Forms.Form, ByRef printData As clPrintData, ByVal staffCodes As List(Of String), timesheet As clSubmitted, ByVal startDate As DateTime, ByVal endDate As DateTime, useDateRange As Boolean, periodDates As List(Of DateTime), central As Boolean, ByVal staff As clStaff, siteName As String, title As String, isPayrollSummary As Boolean, sites() As String, siteIndex As Integer, useExternalCodes As Boolean)
    Dim sortedCodes As New List(Of String)
    Dim ShitSummary As Boolean = False

    If Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183306) OrElse Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183326) OrElse Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(134248) OrElse Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(236252) Then
      'Set external Payroll Codes
      For t As Integer = 0 To staff.Count - 1
        If staff.Item(t).Custom.Count > 0 Then
          If Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183306) OrElse Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183326) Then
            If staff.Item(t).Custom(0) <> "" Then
              staff.Item(t).ExternalPayrollCode = staff.Item(t).Custom(0)
            End If
          ElseIf Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(134248) Then
            If staff.Item(t).Custom.Count > 1 AndAlso staff.Item(t).Custom(1) <> "" Then
              staff.Item(t).ExternalPayrollCode = staff.Item(t).Custom(1)
            End If
          End If
        End If
      Next

      Using New DelayCursor(frm)
        ' askBySite is False here, so no question is shown and this call does not return False.
        ' Exit Sub inside Using still disposes the DelayCursor.
        If GetStaffCodesToPrint(frm, "Detail Timesheets", staffCodes, sortedCodes, ShitSummary, False, False, sites, siteIndex, staff, useExternalCodes) = False Then Exit Sub

        Dim secondblock As Boolean
        secondblock = False

        ' secondblock is True only for more than one staff member, and never for payroll summaries
        ' or during capture. It is passed as firstBlock for the first staff member only, so the
        ' notes prompt appears at most once.
        If sortedCodes.Count > 1 Then
          secondblock = True
        End If
        If isPayrollSummary OrElse AppSettings.ControlHelpers.CaptureInProgress Then
          secondblock = False
        End If

        ' Wage rates are refreshed once against startDate before the per-staff loop, so every
        ' staff section reads the same rates.
        timesheet.UpdateWageRatesAndTerminations(staff, siteName, startDate)

        'Adds each exported payroll code to the report;
        For i As Integer = 0 To sortedCodes.Count - 1
          ' pdsIndex marks the first section added for this staff member, so the restyle below
          ' touches only that staff member's new sections. The over-15 test, however, looks at
          ' every section.
          Dim pdsIndex As Integer = printData.Sections.Count
          DetailedTimesheets(frm, printData, sortedCodes.Item(i), timesheet, secondblock = True AndAlso i = 0, ShitSummary, GetExternalPayRollDetail(central, staff, sortedCodes.Item(i), siteName), _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), False, sites, periodDates, True, startDate, endDate, useDateRange, central, siteName, title, isPayrollSummary, staff)
          If _comodFiles.LocOpts.Control.HideEmptyTSCols Then printData.StripEmptyColumns()
          If printData.MaxColumnsInASection() > 15 Then
            For t As Integer = pdsIndex To printData.Sections.Count - 1
              'Apply special formatting to deal with large numbers of weeks. Repeat for each section.
              For colnum As Integer = 1 To printData.Sections(t).ColumnCount(False) - 1
                printData.Sections(t).ApplyColumnStyle(colnum, enumTextAlignment.MiddleCentre, 8, FontStyle.Regular, enumBorders.All)
              Next colnum
              printData.Sections(t).ApplyHeadingRowStyle(0, enumTextAlignment.MiddleCentre, 8, FontStyle.Bold, enumBorders.All)
            Next t

          End If

          ' The shift listing here is split by site (splitBySite True), so each site a staff
          ' member's non-zero splits were reallocated from gets its own section.
          AddShiftDetailSections(frm, printData, sortedCodes.Item(i), timesheet, GetExternalPayRollDetail(central, staff, sortedCodes(i), siteName), ShitSummary, False, sites, periodDates, True, siteName, title, startDate, endDate, useDateRange, isPayrollSummary, staff, central)
        Next
      End Using 'delay cursor
    Else

      Using New DelayCursor(frm)
        Dim bySite As Boolean = False

        ' bySite reflects the user's Yes/No answer, and Cancel makes GetStaffCodesToPrint return
        ' False, which ends printing.
        If GetStaffCodesToPrint(frm, "Detail Timesheets", staffCodes, sortedCodes, ShitSummary, bySite, True, sites, siteIndex, staff, useExternalCodes) = False Then Exit Sub

        For i As Integer = 0 To sortedCodes.Count - 1
          AddShiftDetailSections(frm, printData, sortedCodes(i), timesheet, GetExternalPayRollDetail(central, staff, sortedCodes(i), siteName), ShitSummary, bySite, sites, periodDates, False, siteName, title, startDate, endDate, useDateRange, isPayrollSummary, staff, central)
        Next

      End Using 'delay cursor
    End If
  End Sub

  ''' <summary>
  ''' Returns the full name of the staff member's first listed site when printing centrally and that
  ''' site differs from siteName; otherwise it returns an empty string. For example, with Sites(0) =
  ''' "B" and siteName "A", B's full name is returned and later shown in the heading as "(Group:
  ''' ...)".
  ''' </summary>
  Private Function GetExternalPayRollDetail(ByVal central As Boolean, ByVal staff As clStaff, ByVal staffCode As String, ByVal siteName As String) As String
    Dim result As String
    Dim sIndex As Integer

    result = ""

    If central Then
      sIndex = staff.IndexOf(staffCode, True)

      If sIndex <> -1 Then
        If staff(sIndex).Sites.Count > 0 Then
          'staff member belongs to another site, show its full name
          If staff(sIndex).Sites(0) <> siteName Then
            result = _comodFiles.GarviDex.GetFullSiteName(staff(sIndex).Sites(0))
          End If
        End If
      End If
    End If

    Return result
  End Function

  ''' <summary>
  ''' Sets weekly from the global and site settings, optionally asks whether the report is by site,
  ''' and returns the staff codes ordered by display name or external code. It returns False only
  ''' when that question is cancelled.
  ''' </summary>
  Private Function GetStaffCodesToPrint(ByVal frm As Form, ByVal reportName As String, ByVal staffCodes As List(Of String), ByRef sortedCodes As List(Of String), ByRef weekly As Boolean, ByRef bySite As Boolean, ByVal askBySite As Boolean, ByVal sites() As String, ByVal siteIndex As Integer, ByVal staff As clStaff, ByVal useExternalCodes As Boolean) As Boolean
    Dim answer As Windows.Forms.DialogResult
    Dim lb As ListBox
    Dim staffIndex, listIndex As Integer

    weekly = Not _comodFiles.GarviDex.FortnightlyTimesheet

    If siteIndex <> -1 AndAlso _comodFiles.GarviDex.Sites(siteIndex).ProcessWeekly Then
      weekly = True
    End If

    bySite = False

    ' The question is asked only when askBySite is set and a sites array exists. The second button
    ' (No) is the default, No leaves bySite False, and Cancel aborts.
    If askBySite = True AndAlso (sites IsNot Nothing) Then
      answer = MessageDialogs.MessageBoxCompat.ShowMessage(frm, "Are you printing data from the site: " & reportName & "?",
                               MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton2, Nothing)
      If answer <> DialogResult.Cancel Then
        If answer = DialogResult.Yes Then
          bySite = True
        End If
      Else
        Return False
      End If
    End If

    sortedCodes = New List(Of String)
    ' An unshown sorted ListBox serves as a sort helper. Items.Add returns the index where each
    ' text landed, and inserting the code at that same index keeps sortedCodes parallel. For
    ' example, adding Smith gives [S1], then Adams at 0 gives [A1, S1], then Jones at 1 gives [A1,
    ' J1, S1].
    lb = New ListBox

    lb.Sorted = True

    'sort the staff codes by name or external payroll code
    For i As Integer = 0 To staffCodes.Count - 1
      staffIndex = staff.IndexOf(staffCodes(i), True)

      ' Staff not found, or external codes not requested, sort by full name. Otherwise they sort
      ' by external payroll code, with Nothing treated as an empty string.
      If staffIndex = -1 OrElse Not useExternalCodes Then
        listIndex = lb.Items.Add(staff.FullNameFromCode(staffCodes(i), False, _comodFiles.LocOpts.SortTimesheetsbyFirst, False, False))
        sortedCodes.Insert(listIndex, staffCodes(i))
      Else
        listIndex = lb.Items.Add(If(staff(staffIndex).ExternalPayrollCode, ""))
        sortedCodes.Insert(listIndex, staffCodes(i))
      End If
    Next

    Return True
  End Function

  ''' <summary>
  ''' Builds one section per site entry for a staff member. Each included day gets a row of total
  ''' hours including roles, worked hours, and each merged split's time range. "Split n" headings
  ''' grow as wider days are found, and a final row totals each column in hours.
  ''' </summary>
  Private Sub AddShiftDetailSections(ByVal frm As System.Windows.Forms.Form, ByVal printData As clPrintData, ByVal staffCode As String, ByVal timesheet As clSubmitted, ByVal externalDetail As String, ByVal weekly As Boolean, ByVal bySite As Boolean, ByVal sites() As String, ByVal periodDates As List(Of Date), ByVal splitBySite As Boolean, ByVal siteName As String, ByVal title As String, ByVal startDate As Date, ByVal endDate As Date, ByVal useDateRange As Boolean, ByVal isPayrollSummary As Boolean, ByVal staff As clStaff, ByVal central As Boolean)
    Dim perioddate As Date
    Dim paygroup As clGroups.clPayGroup
    Dim wagerate As Single
    Dim maxsplits As Integer

    'Gets the StaffAPI-Timesheet data
    If periodDates.Count = 0 Then
      perioddate = startDate
    Else
      perioddate = periodDates(periodDates.Count - 1)

      Dim tmptimesheet As ObsaTo.Core.Timesheet = Nothing

      If central Then
        _comodSerialise.CentralisedReadTimesheet(frm, False, False, siteName, perioddate, New clSubmitted.clRows, New ObsaTo.Core.Timesheet.DayList, timesheet, Nothing, tmptimesheet, False, False, False, False)
      Else
        _comodSerialise.StandAloneReadTimesheet(frm, Cloud.Session.modSession.Username, perioddate, Nothing, tmptimesheet, timesheet, False, False, False)
      End If
      'translation to legacy clsTimesheet from api data
      timesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(perioddate, tmptimesheet, False, Nothing)
    End If

    Clone(Of clSubmitted)(timesheet)
    'locates the current pay group for the period
    paygroup = _comodFiles.Groups.GetPayGroupAt(perioddate)

    'Localise pay column
    wagerate = timesheet.GetWageRate(staffCode)
    ' When not printing by site, sites becomes a single empty entry, so exactly one section is
    ' built with an empty site argument.
    If bySite = False Then
      ReDim sites(0)
      sites(0) = ""
    End If

    ' When splitting by site, sites becomes the sorted distinct ReallocatedFrom values of the
    ' staff member's non-zero splits. If the staff member has no row or no such splits, sites ends
    ' up empty and no section is added.
    If splitBySite = True Then
      Dim rowi As Integer, split As clSubmitted.clPaidSplit
      'row index
      rowi = timesheet.Rows.IndexOf(staffCode)
      'list of strings to be added to which will become the siteunits
      Dim deptlist As New List(Of String)

      If rowi <> -1 Then
        For di As Integer = 0 To If(weekly, 6, 13)
          For sui As Integer = 0 To timesheet.Rows(rowi).Days(di).PaidSplits.Count - 1
            'return the split at a particular index
            split = timesheet.Rows(rowi).Days(di).PaidSplits.Item(sui)

            ' Check if a timesheet entry is not zero.
            If split.TotalMinutesInclRoles <> 0 OrElse split.GetSplitColumnMinutes <> 0 Then
              'If it's already been added don't add it again
              If Not deptlist.Contains(split.ReallocatedFrom) Then
                'If it's not already in the list then add it to the list
                deptlist.Add(split.ReallocatedFrom)
              End If
            End If
            split = Nothing
          Next sui
        Next di
      End If

      'sorts the list alphabetically
      deptlist.Sort()
      'redefines sites as array
      ReDim sites(deptlist.Count - 1)
      'for each in the list, it adds to the array
      For i As Integer = 0 To deptlist.Count - 1
        sites(i) = deptlist.Item(i)
      Next
    End If

    maxsplits = 0

    For ri As Integer = 0 To sites.Count - 1
      Dim thissitem As String = sites(ri)
      ' A non-empty site code is shown as " - " plus the site's full name (or the code itself if
      ' no site matches) plus a message-table suffix.
      If splitBySite = True AndAlso thissitem <> "" Then
        For i As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
          If _comodFiles.GarviDex.Sites(i).SiteName = thissitem Then
            thissitem = _comodFiles.GarviDex.Sites(i).FullSiteName

            Exit For
          End If
        Next

        thissitem = " - " & thissitem & StringTable.StringTable.GetMessageText(16844)
      End If

      'Create new timesheet
      'Getting the relevant data for the report
      Dim secdetail As clPrintData.SectionDetail = SummaryHeading(title, startDate, endDate, useDateRange, isPayrollSummary, staff, paygroup, timesheet, StringTable.StringTable.GetMessageText(225988), staffCode, externalDetail, weekly, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), wagerate, thissitem)

      ' The three fixed headings match the three fixed cells of each day row: date, hours
      ' including roles, and worked hours. Split headings follow from the fourth column onward.
      Dim headerrow As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
      headerrow.Cells.AddText("Day", enumTextAlignment.MiddleCentre, enumBorders.All, enumBorders.Bottom, False, Nothing)
      headerrow.Cells.AddText("Date", enumTextAlignment.MiddleCentre, enumBorders.All, enumBorders.Bottom, False, Nothing)
      headerrow.Cells.AddText("Total Hours", enumTextAlignment.MiddleCentre, enumBorders.All, enumBorders.Bottom, False, Nothing)

      Dim splits As List(Of clSubmitted.clPaidSplit)

      ' totals(0) holds minutes including roles and totals(1) worked minutes. Split i accumulates
      ' in totals(i + 2) once the array is widened.
      Dim totals(1) As Integer

      ' The loop runs once with the current timesheet when there are no period dates; otherwise it
      ' runs once per period date, re-reading and converting that period's timesheet each time.
      For i As Integer = 0 To If(periodDates.Count = 0, 0, periodDates.Count - 1)
        If periodDates.Count > 0 Then
          perioddate = periodDates(i)

          Dim periodtimesheet As ObsaTo.Core.Timesheet = Nothing
          If central Then
            _comodSerialise.CentralisedReadTimesheet(frm, False, False, siteName, periodDates(i), New clSubmitted.clRows, New ObsaTo.Core.Timesheet.DayList, timesheet, Nothing, periodtimesheet, False, False, False, False)
          Else
            _comodSerialise.StandAloneReadTimesheet(frm, Cloud.Session.modSession.Username, periodDates(i), Nothing, periodtimesheet, timesheet, False, False, False)
          End If
          'translation to legacy clsTimesheet from api data
          timesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(periodDates(i), periodtimesheet, False, Nothing)
        End If

        Dim staffrow As Integer = timesheet.Rows.IndexOf(staffCode)

        If staffrow <> -1 Then
          ' Only split numbers beyond those already headed get new headings. For example, if
          ' period 1 peaks at 2 splits and period 2 at 3, period 2 adds just "Split 3".
          Dim firstnewsplit As Integer = maxsplits

          For di As Integer = 0 To IIf(_comodFiles.GarviDex.FortnightlyTimesheet = True, 13, 6)
            If splitBySite = True Then
              splits = timesheet.Rows(staffrow).Days(di).GetMergedSplitsAtSite(sites(ri), timesheet.Columns)
            Else
              splits = timesheet.Rows(staffrow).Days(di).GetMergedSplits(timesheet.Columns)
            End If

            ' maxsplits counts every merged split, including zero-length ones that are later
            ' skipped when cells are added.
            If splits.Count > maxsplits Then maxsplits = splits.Count
          Next

          For maxnum As Integer = firstnewsplit To maxsplits - 1
            headerrow.Cells.AddText("Split " & maxnum + 1, enumTextAlignment.MiddleCentre, enumBorders.All, enumBorders.Bottom, False, Nothing)
          Next

          ' The array is widened to maxsplits + 2 entries, so indices 0 and 1 keep the day totals
          ' and the split totals follow.
          ReDim Preserve totals(maxsplits + 1)

          Dim workedroles As List(Of String)

          workedroles = GetRolesCountedInWorkedHours(paygroup, False, True)

          'works for both weekly or fortnightly
          For di As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
            Dim daytoinclude As Boolean = True

            If periodDates.Count > 0 Then
              ' With period dates, days outside startDate to endDate are skipped. A period
              ' starting 1 Mar with a 3–9 Mar range drops days 0 and 1.
              daytoinclude = Not (perioddate.AddDays(di) < startDate) AndAlso Not (perioddate.AddDays(di) > endDate)
            End If

            If daytoinclude = True Then
              Dim detectedtotals As Boolean = False
              Dim clday As clSubmitted.clDay = timesheet.Rows(staffrow).Days(di)
              Dim rowdetail As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

              rowdetail.Cells.AddText(Format(perioddate.AddDays(di), "ddd dd MMM yyyy"), enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)

              Dim totalmin As Integer = 0

              If splitBySite = True Then
                totalmin = clday.TotalMinutesInclRolesAtSite(sites(ri))
              Else
                totalmin = clday.TotalMinutesInclRoles(sites(ri))
              End If

              If totalmin = 0 Then
                rowdetail.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
              Else
                detectedtotals = True
                ' Minutes are shown as hours to two decimals, so 450 minutes prints as "7.50".
                ' Zero prints as an empty cell.
                rowdetail.Cells.AddText(Format(totalmin / 60, "#0.00"), enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
              End If
              totals(0) += totalmin

              If splitBySite = True Then
                totalmin = clday.TotalMinutesAtSite(workedroles, sites(ri), True)
              Else
                totalmin = clday.TotalMinutes(workedroles, sites(ri), True)
              End If

              If totalmin = 0 Then
                rowdetail.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
              Else
                detectedtotals = True
                rowdetail.Cells.AddText(Format(totalmin / 60, "#0.00"), enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
              End If
              totals(1) += totalmin
              If splitBySite = True Then
                splits = timesheet.Rows(staffrow).Days(di).GetMergedSplitsAtSite(sites(ri), timesheet.Columns)
              Else
                splits = timesheet.Rows(staffrow).Days(di).GetMergedSplits(timesheet.Columns)
              End If

              For si As Integer = 0 To splits.Count - 1
                ' Splits whose start equals their end add neither a cell nor a total.
                If splits(si).Span.StartTime = splits(si).Span.EndTime Then
                  Continue For
                End If

                If daytoinclude = True Then
                  If splits(si).Span.Minutes > 0 Then detectedtotals = True

                  rowdetail.Cells.AddText(SplitTime(splits(si)), enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)

                  ' The time range is always printed, but only unroled splits or roles counted as
                  ' worked add to that split's total.
                  If splits(si).RoleType = "" OrElse workedroles.Contains(splits(si).RoleType) Then
                    totals(si + 2) += splits(si).Span.Minutes
                  End If
                End If
              Next

              'The 2nd to the last statement is to ensure that no empty rows appear in individual report for the staff 
              'that aren't working on dates shifted from.
              If detectedtotals OrElse periodDates.Count = 0 Then
                secdetail.Rows.Add(rowdetail)

                ' Rows for days with entries in DayPHParts are shaded light yellow on black text.
                If timesheet.DayPHParts(di).Count > 0 Then
                  secdetail.ApplyRowColours(secdetail.Rows.Count - 1, Color.Black, Color.LightYellow)

                End If
              End If
            End If
          Next
        End If
      Next

      ' The heading row is added only after all periods are processed, so it includes every "Split
      ' n" heading found in any period.
      secdetail.HeadingRows.Add(headerrow)
      Dim totalrow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

      totalrow.Cells.AddText("Total", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)

      ' The total row has maxsplits + 2 value cells, one for each totals entry, with zero totals
      ' left blank.
      For i As Integer = 0 To maxsplits + 1
        If totals(i) = 0 Then
          totalrow.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
        Else
          totalrow.Cells.AddText(Format(totals(i) / 60, "#0.00"), enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
        End If
      Next

      secdetail.Rows.Add(totalrow)

      secdetail.ApplyColumnStyle(0, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, enumBorders.All)

      For i As Integer = 1 To secdetail.ColumnCount(False) - 1
        secdetail.ApplyColumnStyle(i, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, enumBorders.All)

      Next

      printData.Sections.Add(secdetail)

    Next

  End Sub

  ''' <summary>
  ''' Formats a split as its start and end times joined by a message-table separator. When the split
  ''' has a role, the role is appended inside message-table delimiters.
  ''' </summary>
  Private Function SplitTime(ByVal split As clSubmitted.clPaidSplit) As String
    Dim result As String

    result = split.Span.StartTime.ToString(True, False) & StringTable.StringTable.GetMessageText(25248) & split.Span.EndTime.ToString(True, False)

    If split.RoleType <> "" Then
      result = result & StringTable.StringTable.GetMessageText(16838) & split.RoleType & StringTable.StringTable.GetMessageText(16844)
    End If

    Return result
  End Function

  ''' <summary>
  ''' Builds one section per site entry for a staff member. Each included day gets a row of total
  ''' hours, worked hours and one cell per pay column shown for that staff member. An adjustments
  ''' row and a totals row follow, and columns found in later periods are appended as they appear.
  ''' </summary>
  Private Sub DetailedTimesheets(ByVal frm As System.Windows.Forms.Form, ByRef printData As clPrintData, ByVal staffCode As String, timesheet As clSubmitted, ByVal firstBlock As Boolean, ByVal weekly As Boolean, ByVal externalDetail As String, ByVal showFinancials As Boolean, ByVal bySite As Boolean, ByVal sites() As String, ByVal periodDates As List(Of Date), ByVal splitBySite As Boolean, ByVal startDate As Date, ByVal endDate As Date, ByVal useDateRange As Boolean, ByVal central As Boolean, ByVal siteName As String, ByVal title As String, ByVal isPayrollSummary As Boolean, ByVal staff As clStaff)
    Dim perioddate As Date
    Dim paygroup As clGroups.clPayGroup
    Dim wagerate As Single
    Dim staffrow As Integer

    If periodDates.Count = 0 Then
      perioddate = startDate

      ' The notes prompt is offered only for a single-period report, only to the first block, and
      ' only when the timesheet has daily notes. Accepting it adds the notes before any staff
      ' section.
      If firstBlock = True AndAlso timesheet.ContainsDailyNotes Then
        If MessageDialogs.MessageBoxCompat.ShowMessage(frm, "Add Notes to reports?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) = DialogResult.Yes Then
          'add notes to reports
          modConvertToPrintableData.Process_Print_Notes(printData, startDate, timesheet, title, weekly)
        End If
      End If
    Else
      perioddate = periodDates(periodDates.Count - 1)

      Dim tmptimesheet As ObsaTo.Core.Timesheet = Nothing
      If central Then
        _comodSerialise.CentralisedReadTimesheet(frm, False, False, siteName, perioddate, New clSubmitted.clRows, New ObsaTo.Core.Timesheet.DayList, timesheet, Nothing, tmptimesheet, False, False, False, False)
      Else
        _comodSerialise.StandAloneReadTimesheet(frm, Cloud.Session.modSession.Username, perioddate, Nothing, tmptimesheet, timesheet, False, False, False)
      End If

      timesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(perioddate, tmptimesheet, False, Nothing)
    End If

    paygroup = _comodFiles.Groups.GetPayGroupAt(perioddate)
    'Localise date column
    If timesheet.Columns.Count = 0 Then timesheet.InitialiseColumns(paygroup)

    'Localise pay column
    wagerate = timesheet.GetWageRate(staffCode)

    If bySite = False Then
      ReDim sites(0)
      sites(0) = ""
    End If

    ' The site list is collected as in AddShiftDetailSections, except that a Nothing
    ' ReallocatedFrom is written back to the split as an empty string before it is compared.
    If splitBySite = True Then
      staffrow = timesheet.Rows.IndexOf(staffCode) 'actual staff index to use

      Dim sitesincluded As New List(Of String)

      If staffrow <> -1 Then
        For di As Integer = 0 To If(weekly, 6, 13)
          For sui As Integer = 0 To timesheet.Rows(staffrow).Days(di).PaidSplits.Count - 1
            Dim ppdata As clSubmitted.clPaidSplit = timesheet.Rows.Item(staffrow).Days(di).PaidSplits.Item(sui)

            ' Check if a timesheet entry is not zero.
            If ppdata.TotalMinutesInclRoles <> 0 OrElse ppdata.GetSplitColumnMinutes <> 0 Then

              If ppdata.ReallocatedFrom Is Nothing = True Then ppdata.ReallocatedFrom = ""

              If sitesincluded.Contains(ppdata.ReallocatedFrom) = False Then
                sitesincluded.Add(ppdata.ReallocatedFrom)
              End If
            End If
            ppdata = Nothing
          Next sui
        Next di
      End If

      sitesincluded.Sort()

      ReDim sites(sitesincluded.Count - 1)

      'for each in the list, it adds to the array
      For i As Integer = 0 To sitesincluded.Count - 1
        sites(i) = sitesincluded(i)
      Next

    End If

    For ri As Integer = 0 To sites.Count - 1
      Dim thissitem As String = sites(ri)

      'This is the actual detailed timesheet section
      If splitBySite = True AndAlso thissitem <> "" Then
        For i As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
          If _comodFiles.GarviDex.Sites(i).SiteName = thissitem Then
            thissitem = _comodFiles.GarviDex.Sites(i).FullSiteName

            Exit For
          End If
        Next

        thissitem = " - " & thissitem & StringTable.StringTable.GetMessageText(16844)
      End If

      Dim secdetail As clPrintData.SectionDetail = SummaryHeading(title, startDate, endDate, useDateRange, isPayrollSummary, staff, paygroup, timesheet, StringTable.StringTable.GetMessageText(235908), staffCode, externalDetail, weekly, showFinancials, wagerate, thissitem)
      Dim deptcol As New List(Of String)
      Dim headerrow As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

      headerrow.Cells.AddText("Day", enumTextAlignment.MiddleLeft, enumBorders.Bottom, enumBorders.All, False, Nothing)
      headerrow.Cells.AddText("Date", enumTextAlignment.MiddleLeft, enumBorders.Bottom, enumBorders.All, False, Nothing)
      headerrow.Cells.AddText("Total Hours", enumTextAlignment.MiddleLeft, enumBorders.Bottom, enumBorders.All, False, Nothing)

      ' deptcol keeps column names in heading order. The cell for deptcol index k is at row cell k
      ' + 3, after the date, total and worked cells.
      For ei As Integer = 0 To timesheet.Columns.Count - 1
        If ShowColumnForStaff(central, timesheet.Staff, staffCode, paygroup, timesheet.Columns.Item(ei).Name) Then
          deptcol.Add(timesheet.Columns.Item(ei).Name) 'For use in reading off the rows

          headerrow.Cells.AddText(timesheet.Columns(ei).NameOrAlias, enumTextAlignment.MiddleLeft, enumBorders.Bottom, enumBorders.All, False, Nothing)
        End If
      Next

      Dim workedroles As List(Of String)

      workedroles = GetRolesCountedInWorkedHours(paygroup, False, True)

      ' totals starts with Columns.Count + 2 entries: 0 for minutes including roles, 1 for worked
      ' minutes, and k + 2 for deptcol index k. It grows by one for each column appended later.
      Dim totals(timesheet.Columns.Count + 1) As Single

      For i As Integer = 0 To If(periodDates.Count = 0, 0, periodDates.Count - 1)
        If periodDates.Count > 0 Then
          perioddate = periodDates(i)

          Dim ltmptimesheet As ObsaTo.Core.Timesheet = Nothing
          If central Then
            _comodSerialise.CentralisedReadTimesheet(frm, False, False, siteName, periodDates(i), New clSubmitted.clRows, New ObsaTo.Core.Timesheet.DayList, timesheet, Nothing, ltmptimesheet, False, False, False, False)
          Else
            _comodSerialise.StandAloneReadTimesheet(frm, Cloud.Session.modSession.Username, periodDates(i), Nothing, ltmptimesheet, timesheet, False, False, False)
          End If

          timesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(periodDates(i), ltmptimesheet, False, Nothing)
        End If

        staffrow = timesheet.Rows.IndexOf(staffCode)

        For di As Integer = 0 To IIf(weekly, 6, 13)
          If staffrow <> -1 Then
            Dim daytoinclude As Boolean = True

            If periodDates.Count > 0 Then
              daytoinclude = Not (perioddate.AddDays(di) < startDate) AndAlso Not (perioddate.AddDays(di) > endDate)
            End If

            If daytoinclude = True Then
              Dim detectedtotals As Boolean = False
              Dim clday As clSubmitted.clDay = timesheet.Rows(staffrow).Days(di)
              Dim rowdetail As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)


              rowdetail.Cells.AddText(Format(perioddate.AddDays(di), "ddd dd MMM yyyy"), enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)

              Dim totalmin As Integer = 0

              If splitBySite = True Then
                totalmin = clday.TotalMinutesInclRolesAtSite(sites(ri))
              Else
                totalmin = clday.TotalMinutesInclRoles(sites(ri))
              End If

              If totalmin = 0 Then
                rowdetail.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
              Else
                detectedtotals = True
                ' Day hours are shown to four decimals, so 100 minutes prints as "1.6667". The
                ' total row rounds to two.
                rowdetail.Cells.AddText(Format(Math.Round(totalmin / 60, 4), "###0.0000"), enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
              End If

              totals(0) += totalmin

              If splitBySite = True Then
                totalmin = clday.TotalMinutesAtSite(workedroles, sites(ri), True)
              Else
                totalmin = clday.TotalMinutes(workedroles, sites(ri), True)
              End If

              If totalmin = 0 Then
                rowdetail.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
              Else
                detectedtotals = True
                rowdetail.Cells.AddText(Format(Math.Round(totalmin / 60, 4), "###0.0000"), enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
              End If

              ' A blank cell is reserved for every column already known, and the column loop below
              ' fills cells by index.
              For ii As Integer = 0 To deptcol.Count - 1
                rowdetail.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
              Next

              totals(1) += totalmin

              For ci As Integer = 0 To timesheet.Columns.Count - 1
                If ShowColumnForStaff(central, timesheet.Staff, staffCode, paygroup, timesheet.Columns.Item(ci).Name) Then
                  Dim coli As Integer = deptcol.IndexOf(timesheet.Columns.Item(ci).Name)

                  ' A column that first becomes visible in a later period is appended to deptcol,
                  ' the heading and totals. Every existing row and the current row also get a
                  ' blank cell, so all rows keep the same width as the heading.
                  If coli = -1 Then
                    deptcol.Add(timesheet.Columns.Item(ci).Name)

                    headerrow.Cells.AddText(timesheet.Columns(ci).NameOrAlias, enumTextAlignment.MiddleLeft, enumBorders.Bottom, enumBorders.All, False, Nothing)

                    ReDim Preserve totals(totals.Length)

                    For bi As Integer = 0 To secdetail.Rows.Count - 1
                      secdetail.Rows.Item(bi).Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
                    Next bi

                    rowdetail.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)

                    coli = deptcol.Count - 1
                  End If

                  Dim totalsinglecol As Single = 0

                  ' Role columns sum the day's role minutes by column name. Other columns sum the
                  ' row's split-column minutes by column index and day.
                  If splitBySite = True Then
                    If timesheet.Columns(ci).AssignAsRole Then
                      totalsinglecol = clday.RoleMinutesAtSite(timesheet.Columns(ci).Name, sites(ri), False)
                    Else
                      totalsinglecol = timesheet.Rows(staffrow).GetSplitColumnMinutesAtSite(ci, sites(ri), di)
                    End If
                  Else
                    If timesheet.Columns(ci).AssignAsRole Then
                      totalsinglecol = clday.RoleMinutes(timesheet.Columns(ci).Name, sites(ri), False)
                    Else
                      totalsinglecol = timesheet.Rows(staffrow).GetSplitColumnMinutes(ci, sites(ri), di)
                    End If
                  End If

                  If totalsinglecol <> 0 Then
                    detectedtotals = True
                    rowdetail.Cells.Item(coli + 3).Body.Text = Format(Math.Round(totalsinglecol / 60, 4), "###0.0000")
                  End If

                  totals(coli + 2) += totalsinglecol
                End If
              Next
              If detectedtotals OrElse periodDates.Count = 0 Then
                secdetail.Rows.Add(rowdetail)

                If timesheet.DayPHParts(di).Count > 0 Then secdetail.ApplyRowColours(secdetail.Rows.Count - 1, Color.Black, Color.LightYellow)
              End If
            End If
          End If
        Next

        ' The adjustments row is built only for the first site section, once per period, after
        ' that period's days. Adjustments are hours, so they are multiplied by 60 into minute
        ' totals and added to the column total and to totals(0), but not to worked minutes.
        If staffrow <> -1 AndAlso ri = 0 Then
          Dim adjustment As Single
          Dim detectedtotals As Boolean

          detectedtotals = False

          Dim rowdetail As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

          rowdetail.Cells.AddText("Adjustments", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)

          rowdetail.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
          rowdetail.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)

          For bi As Integer = 0 To deptcol.Count - 1
            rowdetail.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
          Next

          For ci As Integer = 0 To timesheet.Columns.Count - 1
            If ShowColumnForStaff(central, timesheet.Staff, staffCode, paygroup, timesheet.Columns.Item(ci).Name) Then
              Dim coli As Integer = deptcol.IndexOf(timesheet.Columns.Item(ci).Name)

              If coli = -1 Then
                deptcol.Add(timesheet.Columns.Item(ci).Name)

                headerrow.Cells.AddText(timesheet.Columns(ci).NameOrAlias, enumTextAlignment.MiddleLeft, enumBorders.Bottom, enumBorders.All, False, Nothing)

                ReDim Preserve totals(totals.Length)

                For bi As Integer = 0 To secdetail.Rows.Count - 1
                  secdetail.Rows.Item(bi).Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
                Next bi

                rowdetail.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)

                coli = deptcol.Count - 1
              End If

              adjustment = timesheet.Rows(staffrow).Adjustments(ci)

              If adjustment <> 0 Then
                detectedtotals = True
                rowdetail.Cells.Item(coli + 3).Body.Text = Format(adjustment, "#0.00")
                totals(coli + 2) += adjustment * 60
                totals(0) += adjustment * 60
              End If
            End If


          Next

          ' The adjustments row is added only when at least one shown column has a non-zero
          ' adjustment.
          If detectedtotals Then secdetail.Rows.Add(rowdetail)

        End If
      Next
      secdetail.HeadingRows.Add(headerrow)
      Dim totalrow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
      totalrow.Cells.AddText("Total", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)

      ' The total row covers the two day totals plus every column in deptcol, converting minutes
      ' to hours rounded to two decimals. Zero totals are left blank.
      For i As Integer = 0 To deptcol.Count + 1
        If totals(i) = 0 Then
          totalrow.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
        Else
          totalrow.Cells.AddText(Format(Math.Round(totals(i) / 60, 2), "#0.00"), enumTextAlignment.NotSet, enumBorders.All, enumBorders.All, False, Nothing)
        End If

      Next

      secdetail.Rows.Add(totalrow)
      ' The day column is left-aligned and every numeric column is right-aligned.
      secdetail.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, enumBorders.All)

      For i As Integer = 1 To secdetail.ColumnCount(False) - 1
        secdetail.ApplyColumnStyle(i, enumTextAlignment.MiddleRight, 12, FontStyle.Regular, enumBorders.All)
      Next

      printData.Sections.Add(secdetail)
    Next
  End Sub

  ''' <summary>
  ''' A column is hidden when the staff member's pay group does not use it. When printing centrally,
  ''' a column is also hidden if the pay group marks it HideCentral. Staff not found skip the group
  ''' check, and columns unknown to the pay group are shown.
  ''' </summary>
  Private Function ShowColumnForStaff(ByVal central As Boolean, ByVal staff As clStaff, ByVal staffCode As String, ByVal paygroup As clGroups.clPayGroup, ByVal columnName As String) As Boolean
    Dim staffIndex, colIndex As Integer
    Dim staffPayGroup As String
    Dim groupList As Boolean

    'find the right staff entry
    staffIndex = staff.IndexOf(staffCode, True)

    groupList = True

    If staffIndex <> -1 Then
      staffPayGroup = staff(staffIndex).PayGroup

      If Not paygroup.GroupUsesColumn(staffPayGroup, columnName, False) Then
        groupList = False
      End If
    End If

    If groupList Then
      If central Then
        'find out if original column is enabled for group
        colIndex = paygroup.IndexOfColumn(columnName)

        If colIndex <> -1 Then
          Return Not paygroup.Columns(colIndex).HideCentral
        Else
          Return True
        End If
      End If
    End If

    Return groupList
  End Function

  ''' <summary>
  ''' Builds detailed column timesheets for the chosen staff members, adds roster data, and, when
  ''' not central, shows the shift print-options dialog. That dialog can print departments and saves
  ''' the empty-columns option afterwards.
  ''' </summary>
  Public Sub PrintDetailShifts(ByVal frm As System.Windows.Forms.Form, ByRef printData As clPrintData, ByRef deptPrintData As clPrintData, ByRef summaryPrintData As clPrintData, ByVal staffCodes As List(Of String), ByVal timesheet As clSubmitted, ByVal startDate As Date, ByVal endDate As Date, ByVal central As Boolean, ByVal staff As clStaff, ByVal siteName As String, ByVal title As String, ByVal sites() As String, ByVal useDateRange As Boolean, ByVal periodDates As List(Of Date), ByVal payGroup As clGroups.clPayGroup, ByVal isPayrollSummary As Boolean, ByVal siteIndex As Integer, ByVal useExternalCodes As Boolean)
    Dim sortedCodes As New List(Of String)
    Dim weekly As Boolean = False
    Dim bySite As Boolean = False
    Dim deletepdf As Boolean = True

    ' A date-range report clears the caller's department and summary print data, since both are
    ' passed ByRef, and stops the dialog from deleting the PDF.
    If useDateRange = True Then
      deptPrintData = Nothing
      summaryPrintData = Nothing
      deletepdf = False
    End If

    ' GetStaffCodesToPrint also sets weekly and bySite here. On Cancel nothing is built, no dialog
    ' is shown and controls are not re-enabled.
    If GetStaffCodesToPrint(frm, "Detail Shifts", staffCodes, sortedCodes, weekly, bySite, True, sites, siteIndex, staff, useExternalCodes) = True Then
      Dim secondblock As Boolean
      Dim pdftoprompt As clPrintData
      Dim secfrom As String
      Dim lclAward As ObsaTo.Core.CustomisedAward
      Dim rChoice As DepartmentPrinting.PrintOptionsForm

      pdftoprompt = New clPrintData
      secondblock = sortedCodes.Count > 1
      If isPayrollSummary Then secondblock = False

      For i As Integer = 0 To sortedCodes.Count - 1
        DetailedTimesheets(frm, printData, sortedCodes.Item(i), timesheet, secondblock = True AndAlso i = 0, weekly, GetExternalPayRollDetail(central, staff, sortedCodes.Item(i), siteName), _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), bySite, sites, periodDates, False, startDate, endDate, useDateRange, central, siteName, title, isPayrollSummary, staff)
      Next

      ' The central path styles printData and hands it to RosterPrintData in both print-data
      ' positions, without showing any dialog here.
      If central = True Then
        If _comodFiles.LocOpts.Control.HideEmptyTSCols Then printData.StripEmptyColumns()
        If printData.MaxColumnsInASection() > 15 Then
          For i As Integer = 0 To printData.Sections.Count - 1
            'Apply special formatting to deal with large numbers of weeks. Repeat for each section.
            For colnum As Integer = 1 To printData.Sections(i).ColumnCount(False) - 1
              printData.Sections(i).ApplyColumnStyle(colnum, enumTextAlignment.MiddleCentre, 8, FontStyle.Regular, enumBorders.All)
            Next colnum
            printData.Sections(i).ApplyHeadingRowStyle(0, enumTextAlignment.MiddleCentre, 8, FontStyle.Bold, enumBorders.All)
          Next i

        End If

        _comodMain.RosterPrintData(timesheet, startDate, staff, payGroup, printData, printData)
      Else

        secfrom = "Shifts - " & Format(startDate, "dd/MM/yyyy")

        ' The dialog's main report is a stripped copy of printData, while printData keeps all its
        ' columns for the department printing that can be requested from the dialog.
        pdftoprompt = Clone(Of clPrintData)(printData)
        pdftoprompt.StripEmptyColumns()

        _comodMain.RosterPrintData(timesheet, startDate, staff, payGroup, printData, pdftoprompt)

        lclAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        rChoice = Nothing

        If AppSettings.ControlHelpers.CaptureInProgress Then
          rChoice = New DataLibrary.PrintOptionsForm(StringTable.StringTable.GetMessageText(238348), StringTable.StringTable.GetMessageText(238348), secfrom, pdftoprompt, lclAward, True, False, StringTable.StringTable.GetMessageText(281156), printData, deptPrintData, True, StringTable.StringTable.GetMessageText(281196), deletepdf, False, False, summaryPrintData, "", False)
        Else
          rChoice = New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(238348), StringTable.StringTable.GetMessageText(238348), secfrom, pdftoprompt, lclAward, True, False, StringTable.StringTable.GetMessageText(281156), printData, deptPrintData, True, StringTable.StringTable.GetMessageText(281196), deletepdf, False, False, summaryPrintData, "", False)
        End If

        'First of all get current print options settings
        _comodSerialise.ReadLocOpts(frm, "", "")

        'Only chance to set printopts when looking at report...
        'initialise choice to printopts

        rChoice.chkOpt.Checked = _comodFiles.LocOpts.showEmptyColumnsOnBreakdowns

        'show printchoice option
        rChoice.chkOpt.Visible = True

        ' The departments panel visibility is refreshed on load and whenever the print-shifts
        ' choice changes.
        AddHandler rChoice.Load, Sub() rChoice.UpdateDeptsPanelVisibility()

        AddHandler rChoice.radPrintShifts.CheckedChanged, Sub() rChoice.UpdateDeptsPanelVisibility()

        ' Department printing is wired up only without a date range, matching the department print
        ' data cleared above. The handler is detached after the modal dialog closes.
        If useDateRange = False Then
          AddHandler rChoice.PrintRequested, AddressOf _comodMain.RosterPrintDepartments
        End If

        rChoice.ShowDialog(frm)

        If useDateRange = False Then
          RemoveHandler rChoice.PrintRequested, AddressOf _comodMain.RosterPrintDepartments
        End If

        'hide printchoice option now that report has been done
        rChoice.chkOpt.Visible = False

        'write new print options setting if required
        _comodSerialise.ReadLocOpts(frm, "", "")
        _comodFiles.LocOpts.showEmptyColumnsOnBreakdowns = rChoice.chkOpt.Checked
        _comodSerialise.WriteLocOpts(frm)
        rChoice.Dispose()

      End If

      _comodLockForm.ForceReEnableControls(Nothing)
    End If
  End Sub

  ''' <summary>
  ''' Composes the section heading text for a staff report from message-table parts: external group,
  ''' title, site, report name, staff full name, pay group, period, and an award rate shown only
  ''' with financial access outside payroll summaries. The pay group comes from the timesheet's
  ''' staff entry, falling back to GetPayGroup.
  ''' </summary>
  Private Function SummaryHeading(ByVal title As String, ByVal startDate As Date, ByVal endDate As Date, ByVal useDateRange As Boolean, ByVal isPayrollSummary As Boolean, ByVal staff As clStaff, ByVal payGroup As clGroups.clPayGroup, ByVal timesheet As clSubmitted, ByVal reportName As String, ByVal staffCode As String, ByVal externalDetail As String, ByVal weekly As Boolean, ByVal showFinancials As Boolean, ByVal wageRate As Single, ByVal siteText As String) As clPrintData.SectionDetail
    Dim fullName As String
    Dim staffIndex As Integer
    Dim payGroupName, groupText, awardText, periodText As String
    Dim staffGroup As clGroups.clGroup

    staff.FullNameFromCode(staffCode, False, _comodFiles.LocOpts.SortTimesheetsbyFirst, False, True)
    fullName = staff.FullNameFromCode(staffCode, True, _comodFiles.LocOpts.SortTimesheetsbyFirst, False, True)

    staffIndex = timesheet.Staff.IndexOf(staffCode, True)

    payGroupName = ""

    If staffIndex <> -1 Then
      payGroupName = timesheet.Staff.Item(staffIndex).PayGroup
    End If

    If payGroupName = "" Then
      staffGroup = _comodMain.GetPayGroup(staff, staffCode, payGroup)

      If staffGroup Is Nothing = False Then
        payGroupName = staffGroup.Name
      End If
    End If

    groupText = ""

    If externalDetail <> "" Then
      groupText = " (Group: " & externalDetail & ") "
    End If

    awardText = ""

    If showFinancials AndAlso Not isPayrollSummary Then
      awardText = StringTable.StringTable.GetMessageText(245966) & Format(wageRate, StringTable.StringTable.GetMessageText(4932)) & StringTable.StringTable.GetMessageText(245976)
    End If

    ' Without a date range, the period ends 6 days after the start for weekly reports and 13 days
    ' after for fortnightly ones. For example, a weekly report starting 1 Mar ends 7 Mar.
    If useDateRange Then
      periodText = Format(startDate, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(63582) & Format(endDate, StringTable.StringTable.GetMessageText(22826))
    Else
      periodText = Format(startDate, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(63582) & Format(IIf(weekly, startDate.AddDays(6), startDate.AddDays(13)), StringTable.StringTable.GetMessageText(22826))
    End If

    Return New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(7064) & groupText & title & If(siteText = "", "", StringTable.StringTable.GetMessageText(4832) & siteText) & StringTable.StringTable.GetMessageText(4832) & IIf(isPayrollSummary, StringTable.StringTable.GetMessageText(281266), "") & reportName & StringTable.StringTable.GetMessageText(126568) & fullName & StringTable.StringTable.GetMessageText(44902) & payGroupName & StringTable.StringTable.GetMessageText(281296) & periodText & awardText & StringTable.StringTable.GetMessageText(7064), 10, 14, 100, False)
  End Function

End Module
End Namespace
