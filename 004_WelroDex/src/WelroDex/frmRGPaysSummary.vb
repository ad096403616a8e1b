' Builds a summary of worked hours and wages for each site and staff member from timesheets over a
' chosen date range, optionally split by department. LoadSteps sets up the wizard steps for sites,
' dates and departments, and ValidTabInfo checks each one. The site and department handlers keep
' the date and department selectors in line with the chosen sites. GetData walks each selected
' site's timesheets down to shift splits and writes qualifying splits into the per-site table
' dtPSChargeout. SumResults then folds that table into dtSiteStaff, which gathers all sites and is
' returned. Shared settings, access data and the staff list are swapped for each site and restored
' afterwards, whether the run succeeds or fails.
Namespace WelroDex
Public Class frmRGPaysSummary
  Inherits frmRGBaseReport

  Dim BaseReportID, BaseReportName As String
  Dim Access_Renamed As Utils
  Dim frmSites As frmRGSiteListSelection
  Dim frmDates As frmRGDateRangeOrPeriodSelection
  Dim frmDepts As frmRGDeptSelection

  ''' <summary>
  ''' dtSiteStaff is created once per GetData call and gathers the summed rows of every site.
  ''' dtPSChargeout is rebuilt for each site and holds that site's raw split rows until SumResults
  ''' folds them in.
  ''' </summary>
  Dim dtSiteStaff, dtPSChargeout As DataTable

  ''' <summary>
  ''' Runs on form load. The Loading flag is set around the setup, and DoNotDatabind is turned on
  ''' before Loading is cleared.
  ''' </summary>
  Private Sub InitializeReport(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    Loading = True
    ReportID = BaseReportID
    ReportTitle = BaseReportName
    Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    DoNotDatabind = True
    Loading = False
  End Sub

  ''' <summary>
  ''' Adds three steps with indexes 0, 1 and 2, matching the cases in ValidTabInfo. The handlers are
  ''' attached after the collectors, because the handlers refer to frmSites and frmDepts.
  ''' </summary>
  Public Overrides Sub LoadSteps()
    Dim intStep = -1

    intStep = AddStep("Initial Selections", "Select Period End or Date Range", 0, Nothing)
    AddCollectorToStep(intStep, frmSites, DockStyle.Fill)
    ' Sets the date selector's default property, with True, to take its periods from timesheets
    ' before the selector is placed on its step.
    frmDates(True) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet

    intStep = AddStep(StringTable.StringTable.GetMessageText(548742), StringTable.StringTable.GetMessageText(553418), 1, Nothing)
    AddCollectorToStep(intStep, frmDates, DockStyle.Fill)

    intStep = AddStep("Select Staff For Report", "Select Site(s) and Staff", 2, Nothing)
    AddCollectorToStep(intStep, frmDepts, DockStyle.Fill)

    AddHandler Me.ReportReady, AddressOf SetReportGridStyle
    AddHandler Me.frmSites.GridSelectionChanged, AddressOf SiteGridChanged
    AddHandler Me.frmDepts.ucchkSelDept.CheckedChanged, AddressOf LoadDepts
  End Sub

  ''' <summary>
  ''' Collects a message for each problem on the given step and shows them all in a single dialog.
  ''' The step counts as valid only when no message was collected.
  ''' </summary>
  Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
    Dim blnValid As Boolean
    Dim missingInfo As List(Of String)
    Dim missInfo, MessageText As String

    blnValid = True
    missingInfo = New List(Of String)

    Select Case TabIndex
      Case 0
        If frmSites.SelectedSitesList(False).Count = 0 Then
          missingInfo.Add("No Site Was Selected.")
          blnValid = False
        End If
      Case 1
        ' The start date may equal the end date, so a one-day range passes this check.
        blnValid = frmDates.dtpStart.Value <= frmDates.dtpEnd.Value
        If Not blnValid Then
          missingInfo.Add(StringTable.StringTable.GetMessageText(549072))
          blnValid = False
        End If
      Case 2
        ' A department must be chosen only when the department checkbox is ticked. Otherwise an
        ' empty selection is allowed, and GetData then treats it as all departments.
        If frmDepts.ucchkSelDept(False) Then
          If frmDepts.SelectedDept.Count = 0 Then
            missingInfo.Add("No Dept Was Selected.")
            blnValid = False
          End If
        End If
    End Select

    ' This recomputes validity from the message list alone, so the earlier assignments to blnValid
    ' have no effect on the result.
    blnValid = missingInfo.Count = 0

    MessageText = ""
    For Each missInfo In missingInfo
      MessageText = MessageText & missInfo & vbCrLf
    Next missInfo

    If MessageText <> "" Then
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, MessageText, MsgBoxStyle.Exclamation, Nothing)
    End If

    Return blnValid
  End Function

  ''' <summary>
  ''' Handles changes to the site grid. GetData uses frmSites(False) as the number of sites to loop
  ''' over. When it is above 1, only date-range entry is offered. Otherwise the period picker is
  ''' enabled and given the selected site list.
  ''' </summary>
  Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As EventArgs)
    If frmSites(False) > 1 Then
      frmDates.ShowPeriodSel = False
      frmDates.ShowDateSel = True
    Else
      frmDates.SiteList = frmSites.SelectedSitesGarviDexList
      frmDates.ShowPeriodSel = True
    End If
    ' Passing the site grid as sender makes LoadDepts clear the department checkbox, so
    ' departments must be picked again for the new sites.
    LoadDepts(sender, e)
  End Sub

  ''' <summary>
  ''' Handles both the department checkbox and site changes, and tells them apart by the sender. A
  ''' checkbox change marks the department list for update when ticked and supplies the current
  ''' sites. Any other sender unticks the checkbox.
  ''' </summary>
  Public Sub LoadDepts(ByVal Sender As Object, ByVal e As EventArgs)
    If Sender Is frmDepts.ucchkSelDept Then
      frmDepts.UpdateNeeded = frmDepts.ucchkSelDept(False)
      If frmDepts.UpdateNeeded Then
        frmDepts.SiteList = frmSites.SelectedSitesGarviDexList
      End If
    Else
      frmDepts.ucchkSelDept(False) = False
    End If
  End Sub

  ''' <summary>
  ''' Runs on ReportReady. It adds a bold WhiteSmoke row style with no word wrap and applies it to
  ''' each data row whose staff column reads "Total".
  ''' </summary>
  Public Sub SetReportGridStyle()
    Dim lnCount As Integer
    Dim objStyle As C1.Win.C1FlexGrid.CellStyle

    objStyle = ReportGrid.Styles.Add(StringTable.StringTable.GetMessageText(181262))
    objStyle.BackColor = Color.WhiteSmoke
    objStyle.WordWrap = False
    objStyle.Font = New Font(Me.Font.FontFamily, 8, FontStyle.Bold)

    'Highlight the total lines.
    For lnCount = ReportGrid.Rows.Fixed + ReportGrid.Rows.Frozen To ReportGrid.Rows.Count - 1
      With Me.ReportGrid
        If .Rows(lnCount).IsNode Then Continue For
        If IsDBNull(.Rows(lnCount).Item(StringTable.StringTable.GetMessageText(29224))) Then Continue For
        If .Rows(lnCount).Item(StringTable.StringTable.GetMessageText(29224)) Is Nothing Then Continue For
        If .Rows(lnCount).Item(StringTable.StringTable.GetMessageText(29224)).ToString() = "Total" Then
          .Rows(lnCount).Style = .Styles(StringTable.StringTable.GetMessageText(181262))
        End If
      End With
    Next
  End Sub

  ''' <summary>
  ''' Replaces the caller's table through ByRef with a new, empty one. The department column exists
  ''' only when chkGroupByDept is ticked, which is why GetData and SumResults check the same box
  ''' before writing that column. The hours and wages columns are Decimal.
  ''' </summary>
  Public Sub MakeDataTable(ByRef dt As DataTable)
    Dim dcStaff, dcHours, dcWages, dcSite, dcDept, dcKey As DataColumn

    dt = New DataTable
    With dt
      dcStaff = New DataColumn
      dcStaff.ColumnName = StringTable.StringTable.GetMessageText(29224)
      dcStaff.DataType = GetType(String)
      dcStaff.Caption = StringTable.StringTable.GetMessageText(319434)
      .Columns.Add(dcStaff)

      dcKey = New DataColumn
      dcKey.ColumnName = StringTable.StringTable.GetMessageText(131624)
      dcKey.DataType = GetType(String)
      dcKey.Caption = StringTable.StringTable.GetMessageText(131624)
      .Columns.Add(dcKey)

      If chkGroupByDept.Checked Then
        dcDept = New DataColumn
        dcDept.ColumnName = StringTable.StringTable.GetMessageText(514438)
        dcDept.DataType = GetType(String)
        dcDept.Caption = StringTable.StringTable.GetMessageText(44968)
        .Columns.Add(dcDept)
      End If

      dcHours = New DataColumn
      dcHours.ColumnName = StringTable.StringTable.GetMessageText(573026)
      dcHours.DataType = GetType(Decimal)
      dcHours.Caption = StringTable.StringTable.GetMessageText(522104)
      .Columns.Add(dcHours)

      dcWages = New DataColumn
      dcWages.ColumnName = StringTable.StringTable.GetMessageText(158520)
      dcWages.DataType = GetType(Decimal)
      dcWages.Caption = StringTable.StringTable.GetMessageText(522132)
      .Columns.Add(dcWages)

      dcSite = New DataColumn
      dcSite.ColumnName = StringTable.StringTable.GetMessageText(46654)
      dcSite.DataType = GetType(String)
      dcSite.Caption = StringTable.StringTable.GetMessageText(319492)
      .Columns.Add(dcSite)
    End With
  End Sub

  Public Overrides Function GetData() As DataTable
    Dim strStartCode, strSiteCode, strSiteName, strStaffCode, strStaffName As String
    Dim lnCount, lnCount1, lnCount2 As Integer
    Dim objSites As SortedList(Of String, clsSiteFiles), frmSite As clsSiteFiles
    Dim dtPeriodEnd, dtPeriodStart, dtSheetStart, dtSheetEnd, dtDay As Date
    Dim blnUseRoles As Boolean
    Dim lstSelectedDepts As List(Of String)
    Dim lstRoles As List(Of String)
    Dim objTimeSheets As List(Of ObsaTo.Core.Timesheet)
    Dim objTimeSheet As ObsaTo.Core.Timesheet
    Dim objStaffList, objSavedStaffList As ObsaTo.Core.StaffList
    Dim objStaffItem As ObsaTo.Core.StaffListItem
    Dim objPayGroups As ObsaTo.Core.PayGroup
    Dim objColumn As ObsaTo.Core.PayGroup.Column
    Dim objSplit As ObsaTo.Core.Timesheet.Split
    Dim objGarviDexSettings As clGarviDexSettings
    Dim objAccess As clAccess
    Dim blnPrintSubSitesSeperatly As Boolean
    Dim blnCanView, blnIsLeave As Boolean
    Dim intDays, intShift, intStaffIndex, intCol, intColKey As Integer
    Dim intMinutes As Integer
    Dim sngWages As Single
    Dim objMainRow As DataRow
    Dim colProps As clGRidActions.ClColumnProperties

    ' Built once, before the site loop, so rows from every site build up in the same table.
    MakeDataTable(dtSiteStaff)      'Make the structure.

    strStartCode = Cloud.Session.modSession.Username
    objGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)          'The settings are changed per site and will be needed again to reset them.
    objAccess = _comodMain.Clone(_comodFiles.Access)
    ' The shared staff list is swapped for each site below. This saved reference is put back at
    ' the end of the method and in the Catch block.
    objSavedStaffList = _comodFiles.StaffAPI

    ShowTotalsAtTop = True

    objSites = New SortedList(Of String, clsSiteFiles)        'Make available to hold the sites.

    dtPeriodStart = frmDates.dtpStart.Value.Date
    dtPeriodEnd = frmDates.dtpEnd.Value.Date
    blnUseRoles = True
    lstSelectedDepts = frmDepts.SelectedDept

    ' Sub-sites are reported separately only when the checkbox is ticked and the setting allows
    ' it. A location that is the centralised payroll bureau always reports them separately.
    blnPrintSubSitesSeperatly = If(frmSites.chkReportAsSubsites.Checked, _comodFiles.GarviDex.PrintSubSitesSeperatelty, False)
    If _comodFiles.GarviDex.CentralisedPayrollBureau Then
      If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
        blnPrintSubSitesSeperatly = True
      End If
    End If

    Try
      For lnCount = 0 To frmSites(False) - 1
        ' A fresh table for each site means SumResults totals only this site's splits before the
        ' next pass clears them.
        MakeDataTable(dtPSChargeout)
        strSiteCode = frmSites.SelectedSitesList(True).Keys(lnCount)

        ' The progress counter runs from 1 up to the number of selected sites.
        ShowProgress(lnCount + 1, frmSites(False), "Processing...")

        frmSite = CompilerShims.RosterHelpers.GetSiteFiles(Me, strSiteCode, objGarviDexSettings, objAccess)

        ' When the account cannot be loaded, the site adds no rows, but the form is still unlocked
        ' below.
        If CompilerShims.RosterHelpers.TryLoadAccount(strSiteCode) Then
          objTimeSheets = frmSite.Site_ListOfTimeSheets(Me, dtPeriodStart, dtPeriodEnd, False, False, False)
          objStaffList = frmSite.Site_Stafflist()                              'Get the staff list from the site. It has the payrates.

          If blnPrintSubSitesSeperatly Then
            For lnCount2 = 0 To objTimeSheets.Count - 1
              ' Each timesheet passes through the centralised dummy-site adjustment before any
              ' days are read from it.
              objTimeSheets.Item(lnCount2) = CType(frmSite.AdjustForDummysites_FromCentralised(objTimeSheets.Item(lnCount2)), ObsaTo.Core.Timesheet)
              objStaffList = CType(frmSite.AdjustForDummysites_FromCentralised(objStaffList), ObsaTo.Core.StaffList)
            Next
          End If
          ' Later staff lookups on the shared module now see this site's staff list until it is
          ' restored.
          _comodFiles.StaffAPI = objStaffList          'Replace the current staff list with the site staff list.

          frmSite.Site_PayGroups(Me)
          frmSite.Site_Departments(False)
          strSiteName = frmSite.SiteName()

          For lnCount2 = 0 To objTimeSheets.Count - 1            'Go through the timesheets.
            objTimeSheet = objTimeSheets.Item(lnCount2)          'Get the timesheet we will work with.
            dtSheetStart = objTimeSheet.StartDate
            dtSheetEnd = objTimeSheet.EndDate

            ' Keeps a sheet that contains the period end, or that ends inside the period. For
            ' example, with a period of the 1st to the 14th, a sheet from the 10th to the 16th
            ' passes the first test and one from the 3rd to the 9th passes the second, while one
            ' from the 15th to the 21st fails both. Days outside the period are removed by the day
            ' check below.
            If (dtSheetEnd >= dtPeriodEnd And dtSheetStart <= dtPeriodEnd) OrElse (dtSheetEnd <= dtPeriodEnd And dtSheetEnd >= dtPeriodStart) Then
              objPayGroups = objTimeSheet.PayGroups
              ' blnUseRoles is always True here, so lstRoles comes from the roles counted in
              ' worked hours for this sheet's pay groups.
              lstRoles = If(blnUseRoles, _comodMain.GetRolesCountedInWorkedHours(objPayGroups, False, True), Nothing)

              For intDays = 0 To objTimeSheet.Days.Count - 1          'Look at all the days in the time sheet.
                If DateAdd(DateInterval.Day, intDays, dtSheetStart) >= dtPeriodStart And DateAdd(DateInterval.Day, intDays, dtSheetStart) <= dtPeriodEnd Then      'Is the day in the period?
                  dtDay = dtSheetStart.AddDays(intDays)

                  ' Days are looked up by date, worked out as the sheet start plus the day offset.
                  For intShift = 0 To objTimeSheet.Days(dtDay).Shifts.Count - 1        'Look at all the shifts on a day.
                    strStaffCode = objTimeSheet.Days(dtDay).Shifts(intShift).StaffCode
                    intStaffIndex = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(objStaffList, strStaffCode, True)      'Find the staff code on the staff list
                    objStaffItem = frmSite.StaffRecord(strStaffCode)

                    ' When departments are restricted and not all are accessible, shifts of staff
                    ' outside the allowed departments are skipped.
                    If frmSite.RestrictDepartments() Then
                      If Not frmSite.AllDepartmentsAccessible() Then
                        If Not frmSite.EmployeeInAllowedDepts(objStaffItem) Then Continue For
                      End If
                    End If

                    strStaffName = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.StaffName(strSiteCode, objStaffList, False, _comodFiles.LocOpts.ShowSurnameLast, strStaffCode, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, "", False, False)

                    ' A staff code not found on the list gives index -1, so blnCanView stays
                    ' False. That shift's minutes still count, but its wages stay 0.
                    blnCanView = False
                    If intStaffIndex <> -1 Then
                      blnCanView = CompilerShims.RosterHelpers.CanViewStaffItem(objStaffList.Items(intStaffIndex))
                    End If

                    For lnCount1 = 0 To objTimeSheet.Days(dtDay).Shifts(intShift).Splits.Count - 1     'Look at all the splits for the shift.
                      objSplit = objTimeSheet.Days(dtDay).Shifts(intShift).Splits(lnCount1)

                      ' An empty department selection lets every split through.
                      If lstSelectedDepts.Count <> 0 Then
                        If Not lstSelectedDepts.Contains(objSplit.Department) Then Continue For
                      End If

                      If objSplit.TSColumns.Count > 0 Then
                        objMainRow = dtPSChargeout.NewRow()
                        intMinutes = 0
                        sngWages = 0

                        ' Minutes count when no role list applies, when the split has no role, or
                        ' when its role is on the list. For example, a split from 09:00 to 12:30
                        ' adds 210 minutes.
                        If lstRoles Is Nothing OrElse objSplit.Role = "" OrElse lstRoles.Contains(objSplit.Role) Then
                          intMinutes = CInt(intMinutes + (objSplit.EndTime - objSplit.StartTime).TotalMinutes)
                        End If

                        For intCol = 0 To objSplit.TSColumns.Count - 1
                          intColKey = objSplit.TSColumns.Keys(intCol)
                          objColumn = objTimeSheet.PayGroups.Columns(intColKey)
                          If Not objColumn.ExclFromHrsPaid Then
                            blnIsLeave = objColumn.IsLeave
                          End If
                          If blnCanView Then
                            If Not objColumn.ExclFromHrsPaid Then
                              ' Wages are added unless the column is both NotToPayroll and
                              ' InBudget, and never for columns excluded from hours paid.
                              If Not objColumn.NotToPayroll OrElse Not objColumn.InBudget Then
                                ' The stored amount is divided by 100000, so 2500000 adds 25 to
                                ' the split's wages.
                                sngWages += CSng(objSplit.TSColumns(intColKey).BeforeBonusCentsTimes1000 / 100000)
                              End If
                            End If
                          End If
                          objColumn = Nothing
                        Next

                        ' Splits with no counted minutes and no wages produce no row.
                        If intMinutes <> 0 OrElse sngWages <> 0 Then
                          objMainRow(StringTable.StringTable.GetMessageText(46654)) = strSiteName
                          objMainRow(StringTable.StringTable.GetMessageText(29224)) = strStaffName
                          ' The key joins the formatted day, a separator and the split's position
                          ' in the shift. It fills a column that is hidden from the grid further
                          ' down.
                          objMainRow(StringTable.StringTable.GetMessageText(131624)) = Format(dtDay, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(573036) & CStr(lnCount1)
                          If chkGroupByDept.Checked Then
                            objMainRow(StringTable.StringTable.GetMessageText(514438)) = objSplit.Department
                          End If
                          objMainRow(StringTable.StringTable.GetMessageText(573026)) = intMinutes
                          objMainRow(StringTable.StringTable.GetMessageText(158520)) = sngWages
                          dtPSChargeout.Rows.Add(objMainRow)
                        End If
                      End If
                    Next
                  Next
                End If
              Next
            End If
          Next

          ' Must run before the next site's MakeDataTable call, which throws away this site's
          ' split rows.
          SumResults()
        End If

        CompilerShims.RosterHelpers.UnlockForm(Nothing, strStartCode, True, False)
      Next

      _comodLockForm.ForceReEnableControls(Nothing)
    Catch ex As Exception
      CompilerShims.RosterHelpers.UnlockForm(Nothing, strStartCode, True, False)
      _comodLockForm.ForceReEnableControls(Nothing)
      _comodFiles.GarviDex = _comodMain.Clone(objGarviDexSettings)
      _comodFiles.Access = _comodMain.Clone(objAccess)
      _comodFiles.StaffAPI = objSavedStaffList
      Throw ex
    End Try

    ' The site column groups the report and starts a new page for each site. The department column
    ' does the same when grouping by department. The hours and wages columns get totals.
    colProps = GridActions.addColumn(StringTable.StringTable.GetMessageText(46654), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
    colProps.PageBreak = True
    colProps.GroupBy = True

    GridActions.addColumn(StringTable.StringTable.GetMessageText(131624), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

    If chkGroupByDept.Checked Then
      colProps = GridActions.addColumn(StringTable.StringTable.GetMessageText(514438), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
      colProps.PageBreak = True
      colProps.GroupBy = True
    End If

    colProps = GridActions.addColumn(StringTable.StringTable.GetMessageText(573026), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
    colProps.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
    colProps.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

    colProps = GridActions.addColumn(StringTable.StringTable.GetMessageText(158520), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
    colProps.ColumnFormat = StringTable.StringTable.GetMessageText(552036)
    colProps.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

    GridActions.ShowGrandTotal = True
    _ReportGroup.ShowGroups = True
    _ReportGroup.FilterRow = True

    ' Rebuilds the report title from the date range used for this run.
    TitleValuesChanged(Nothing, Nothing)

    CompilerShims.RosterHelpers.UnlockForm(Nothing, strStartCode, True, False)

    ' Puts back the clones taken before the loop, so per-site changes do not outlast the report.
    _comodFiles.GarviDex = _comodMain.Clone(objGarviDexSettings)
    _comodFiles.Access = _comodMain.Clone(objAccess)
    _comodFiles.StaffAPI = objSavedStaffList

    Return dtSiteStaff                'Return the table for printing.
  End Function

  ''' <summary>
  ''' Sets the title to the base name followed by the start and end dates, each written as day, full
  ''' month and four-digit year, joined by text from the string table.
  ''' </summary>
  Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As EventArgs)
    Dim strBaseName, strTimeSheetFor, strPeriodBegin As String
    Dim dtDate As Date

    strBaseName = BaseReportName
    dtDate = frmDates.dtpStart.Value
    strPeriodBegin = dtDate.ToString("d MMMM yyyy")
    dtDate = frmDates.dtpEnd.Value
    strTimeSheetFor = dtDate.ToString("d MMMM yyyy")

    strBaseName = strBaseName & StringTable.StringTable.GetMessageText(550102) & strPeriodBegin & StringTable.StringTable.GetMessageText(125730) & strTimeSheetFor

    ReportTitle = strBaseName
  End Sub

  ''' <summary>
  ''' Returns an empty string for 0. Otherwise it gives hours to two decimals, so 90 minutes gives
  ''' "1.50".
  ''' </summary>
  Private Function CostsFormatted(ByVal Minutes As Integer) As String
    If Minutes = 0 Then Return ""
    Return Format(Minutes / 60, "0.00")     'Converts minutes to hours
  End Function

  ''' <summary>
  ''' Returns an empty string for 0. Otherwise it gives the amount to two decimals, so 12.5 gives
  ''' "12.50".
  ''' </summary>
  Private Function CostAmountFormatted(ByVal Amount As Single) As String
    If Amount = 0 Then Return ""
    Return Format(Amount, "0.00")
  End Function

  ''' <summary>
  ''' Groups the current site's split rows by site and staff, plus department when grouping by
  ''' department, and sums their minutes and wages. It appends one row per group to dtSiteStaff,
  ''' ordered by site and then staff. An empty table adds nothing.
  ''' </summary>
  Private Sub SumResults()
    Dim Total As DataRow

    If Not dtPSChargeout.Rows.Count > 0 Then
      Exit Sub
    End If

    If chkGroupByDept.Checked Then
      'Hours and wages by department
      Dim lsHours = (From r In dtPSChargeout.AsEnumerable()
                     Group r By Name = New With {Key .SiteName = r(StringTable.StringTable.GetMessageText(46654)), Key .StaffName = r(StringTable.StringTable.GetMessageText(29224)), Key .Dept = r(StringTable.StringTable.GetMessageText(514438))} Into Group
                     Order By Name.SiteName, Name.StaffName
                     Select Name.SiteName, Name.StaffName, Name.Dept,
                            SumHrs = Group.Sum(Function(dr) Convert.ToDecimal(dr(StringTable.StringTable.GetMessageText(573026)))),
                            SumWage = Group.Sum(Function(dr) Convert.ToDecimal(dr(StringTable.StringTable.GetMessageText(158520))))).ToList()

      For Each lsItem In lsHours
        Total = dtSiteStaff.NewRow
        Total.Item(StringTable.StringTable.GetMessageText(46654)) = lsItem.SiteName
        Total.Item(StringTable.StringTable.GetMessageText(29224)) = lsItem.StaffName
        Total.Item(StringTable.StringTable.GetMessageText(514438)) = lsItem.Dept
        ' Converts the summed minutes to hours, so splits of 210 and 90 minutes give 300 / 60 = 5.
        Total.Item(StringTable.StringTable.GetMessageText(573026)) = lsItem.SumHrs / 60
        Total.Item(StringTable.StringTable.GetMessageText(158520)) = lsItem.SumWage
        dtSiteStaff.Rows.Add(Total)
      Next
    Else
      'Hours and wages by site and staff
      Dim lsWages = (From r In dtPSChargeout.AsEnumerable()
                     Group r By Name = New With {Key .SiteName = r(StringTable.StringTable.GetMessageText(46654)), Key .StaffName = r(StringTable.StringTable.GetMessageText(29224))} Into Group
                     Order By Name.SiteName, Name.StaffName
                     Select Name.SiteName, Name.StaffName,
                            SumHrs = Group.Sum(Function(dr) Convert.ToDecimal(dr(StringTable.StringTable.GetMessageText(573026)))),
                            SumWage = Group.Sum(Function(dr) Convert.ToDecimal(dr(StringTable.StringTable.GetMessageText(158520))))).ToList()

      For Each lsItem In lsWages
        Total = dtSiteStaff.NewRow
        Total.Item(StringTable.StringTable.GetMessageText(46654)) = lsItem.SiteName
        Total.Item(StringTable.StringTable.GetMessageText(29224)) = lsItem.StaffName
        ' Applies the same minutes-to-hours conversion as the department branch. Without the
        ' department key, each staff member gets one row per site.
        Total.Item(StringTable.StringTable.GetMessageText(573026)) = lsItem.SumHrs / 60
        Total.Item(StringTable.StringTable.GetMessageText(158520)) = lsItem.SumWage
        dtSiteStaff.Rows.Add(Total)
      Next
    End If

  End Sub

End Class
End Namespace
