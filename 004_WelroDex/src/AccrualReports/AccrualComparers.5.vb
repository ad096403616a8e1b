' Builds an exception report for the sites checked in a list view, using one of two paths chosen
' by the payroll format. BuildExceptionReport first reads each checked site's timesheet and staff
' into matching lists, where index i of each list belongs to the same site. For the
' MICROPAY_DALSALIO format it runs a clDalsaLio process, which asks OnGetStaffFile for staff files
' through an event. Every other format goes through ConfirmAndExportLeave, which asks the user for
' leave columns and builds the report from them. The form passed to BuildExceptionReport is kept
' in _ownerForm2 so that the event handler can reuse it.
Imports System.IO
Imports WelroDex
Imports ObsaTo
Imports WelroDex.modEnums
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.FrmsTouchScreen
Imports WelroDex.MessageBox
Imports WelroDex.StaffUtilsv2_0

Namespace AccrualReports
Partial Module AccrualComparers

    ''' <summary>
    ''' Returns False when a checked site is flagged, a timesheet read fails or the leave export is
    ''' cancelled or empty. ExceptionReport, msg, DateFolderCreated and SubFolder are set only on
    ''' success paths, and some success paths leave ExceptionReport as the caller passed it.
    ''' </summary>
    Public Function BuildExceptionReport(
                  ByVal f As Form,
                  WeekEndingDate As Date,
                   ByRef ExceptionReport As clPrintData,
                   ByVal lst As ListView,
                   ByRef msg As String,
                   FromDate As Date,
                   ToDate As Date,
                   ByRef DateFolderCreated As String,
                   ByRef SubFolder As String) As Boolean

        Dim dbWeekEndingDate, dbNextWeekDate As DateTime

        ' This must be set before Process runs below, because OnGetStaffFile reads _ownerForm2 and
        ' not a parameter.
        _ownerForm2 = f

        Dim submittedItems As List(Of clSubmittedItem)
        submittedItems = New List(Of clSubmittedItem)()

        Dim workingStaff As List(Of clStaff)
        workingStaff = New List(Of clStaff)()

        ' This is the default week ending, FromDate plus 7 days. Fortnightly sites that are not
        ' processed weekly use FromDate itself instead.
        dbNextWeekDate = FromDate.AddDays(7)

        Dim weeklyOT As Boolean
        Dim strError As String = ""

        ' Collects the text of every checked item whose background is exactly RGB(255,200,200). If
        ' any are found, they are listed in one message and nothing is processed.
        For l = 0 To lst.CheckedItems.Count - 1
            If lst.CheckedItems(l).BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer)) Then
                strError &= lst.CheckedItems(l).Text & vbCrLf
            End If
        Next

        If strError <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(f, "You are not tagged with " & strError, MsgBoxStyle.OkOnly, Nothing)

            StartupHelpers.StartupTasks.RunStartupTask()

            Return False
        End If

        For [iS] = 0 To lst.CheckedItems.Count - 1
            Dim siteId As Integer = CInt(lst.CheckedItems([iS]).Tag)

            ' For example, with fortnightly timesheets on and ProcessWeekly off for the site, the
            ' sheet is read for FromDate; in every other case it is read for FromDate plus 7 days.
            dbWeekEndingDate = CDate(IIf(_comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not _comodFiles.GarviDex.Sites.Item(siteId).ProcessWeekly, FromDate, dbNextWeekDate))

            ' Weekly overtime applies when timesheets are not fortnightly, and also for any site
            ' processed weekly, even when they are.
            weeklyOT = Not _comodFiles.GarviDex.FortnightlyTimesheet

            If _comodFiles.GarviDex.Sites.Item(siteId).ProcessWeekly Then
                weeklyOT = True
            End If

            Dim site As clGarviDexSettings.clSite = _comodFiles.GarviDex.Sites.Item(siteId)

            ' The MYOB settings are created on first use, so IndexOfCompanyFile below is never called
            ' on Nothing.
            If _comodFiles.GlobalSettings.MYOB Is Nothing Then
                _comodFiles.GlobalSettings.MYOB = New clGlobalSettings.MyobSettings
            End If

            ' An index of -1 means that no company file is matched to this site name, which
            ' selects the first constructor below.
            Dim companyFileIndex As Integer = _comodFiles.GlobalSettings.MYOB.IndexOfCompanyFile(site.SiteName)

            Dim newItem As clSubmittedItem = New clSubmittedItem()

            Dim cols As New clSubmitted.clRows

            Dim wageTimesheet As ObsaTo.Core.Timesheet = Nothing
            ' A failed read ends the whole build with False, and items already gathered for
            ' earlier sites are dropped.
            If Not _comodSerialise.CentralisedReadTimesheet(f _
                 , False _
                 , False _
                 , site.SiteName _
                 , dbWeekEndingDate _
                 , cols _
                 , New ObsaTo.Core.Timesheet.DayList _
                 , newItem.Sheet _
                 , Nothing _
                 , wageTimesheet _
                 , False _
                 , False _
                 , True _
                 , False _
                 ) Then Return False

            ' The customised award is applied to this site's wage timesheet, and the result is
            ' passed to whichever constructor is chosen below.
            Dim customAward As ObsaTo.Core.CustomisedAward = ApplyCustomAward(wageTimesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

            If companyFileIndex = -1 Then
                ' With no company file, the item gets a blank company file, fresh advanced
                ' settings and a blank job number.
                newItem = New clSubmittedItem(site.Server, site.Password, "", _
                                                              New clGlobalSettings.MyobSettings.clMYOBAdvanced, _
                                                              New clSubmitted, _
                                                              New ObsaTo.Core.Timesheet(), _
                                                              site.SiteName, site.FullSiteName, dbWeekEndingDate, weeklyOT, site.PayGroupBatch, "", "", site.SeparatePayrollForMainSite, _
                                                              customAward)
            Else
                Dim jobNumber As String = _comodFiles.GlobalSettings.MYOB.CompanyFiles(companyFileIndex).JobNumber

                ' Both HR3 formats clear the job number that was taken from the company file.
                If _comodFiles.GarviDex.PayrollFormat = enmPayrollFormat.HR3 Then
                    jobNumber = ""
                ElseIf _comodFiles.GarviDex.PayrollFormat = enmPayrollFormat.HR3_TEXT_FILE Then
                    jobNumber = ""
                End If

                newItem = New clSubmittedItem(site.Server, site.Password, _comodFiles.GlobalSettings.MYOB.CompanyFiles(companyFileIndex).CompanyFile, _comodFiles.GlobalSettings.MYOB.CompanyFiles(companyFileIndex).MYOBAdvanced, _
                                                           New clSubmitted, _
                                                           New ObsaTo.Core.Timesheet(), site.SiteName, site.FullSiteName, dbWeekEndingDate, weeklyOT, site.PayGroupBatch, jobNumber, "", site.SeparatePayrollForMainSite, _
                                                           customAward)
            End If

            Dim staff As New clStaff
            Dim siteStaffList As New ObsaTo.Core.StaffList

            Call ReadStaff(f, _comodMain.gbUsingSiteLevelDepartments, False, site.SiteName, staff, Nothing, siteStaffList, False, True, True, True, True, False, True, Nothing, False)
            ' ReadStaff fills siteStaffList, and the staff object is then replaced by its
            ' printable conversion.
            staff = ConvertToclStaffForPrinting(siteStaffList)

            ' This replaces the sheet filled by the read above with one converted from the wage
            ' timesheet and the rows read for the site.
            newItem.Sheet = ConvertToclSubmittedForPrinting(dbWeekEndingDate, wageTimesheet, True, cols)
            ' The two lists are added to in the same iteration, which keeps workingStaff aligned
            ' index for index with submittedItems.
            workingStaff.Add(staff)
            newItem.NonPayrollRows = _comodMain.Clone(Of clSubmitted.clRows)(cols)

            submittedItems.Add(newItem)
            site = Nothing
        Next

        If _comodFiles.GarviDex.PayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO Then
            StartupHelpers.StartupTasks.ShowNoMainSite(f, True, True)

            Dim Mer_AlsaTia As New clDalsaLio(ToDate)

            Dim dbProcessDate As Date = CDate(Format(ToDate, ""))

            ' The handler is removed again after Process, whether Process succeeds or not.
            AddHandler Mer_AlsaTia.GetStaffFile, AddressOf OnGetStaffFile

            If Mer_AlsaTia.Process(f, dbProcessDate, submittedItems, "") Then
                ' Count - 1 is the last index, so the loop reads staff for every configured site,
                ' not only the checked ones.
                Dim totalSites As Integer = _comodFiles.GarviDex.Sites.Count - 1

                For syc = 0 To totalSites Step +1
                    Dim o As New clStaff
                    Dim nS As New ObsaTo.Core.StaffList

                    Call ReadStaff(f, _comodMain.gbUsingSiteLevelDepartments, False, _comodFiles.GarviDex.Sites(syc).SiteName, o, Nothing, nS, False, False, False, False, True, False, True, Nothing, False)
                    o = ConvertToclStaffForPrinting(nS)
                    Call AssignStaffRecord(o, Mer_AlsaTia)
                Next

                StartupHelpers.StartupTasks.RunStartupTask()

                ' Only the first section is styled and handed back, and only when it has rows;
                ' otherwise ExceptionReport is left as it was and the function still returns True.
                Dim exceptionSection As clPrintData.SectionDetail = Mer_AlsaTia.ExceptionReport.Sections(0)

                If exceptionSection.Rows.Count > 0 Then
                    ' Columns 0 to 3 get the same left alignment, size 12 regular text and full
                    ' borders.
                    exceptionSection.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.All)
                    exceptionSection.ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.All)
                    exceptionSection.ApplyColumnStyle(2, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.All)
                    exceptionSection.ApplyColumnStyle(3, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.All)

                    exceptionSection.Rows.Sort(2, False, 1, True)

                    msg = "" & Format(ToDate, "")
                    DateFolderCreated = ""
                    SubFolder = ""

                    ExceptionReport = Mer_AlsaTia.ExceptionReport
                End If

                exceptionSection = Nothing
            End If

            RemoveHandler Mer_AlsaTia.GetStaffFile, AddressOf OnGetStaffFile
        Else
            msg = "Meridian Alsatia N " _
                & If(_comodFiles.GarviDex.FortnightlyTimesheet, "fortnightly", "weekly") _
                & " file was exported from: " & Format(WeekEndingDate, "")

            ' The leave path relies on submittedItems and workingStaff staying index-aligned.
            If Not ConfirmAndExportLeave(f, submittedItems, workingStaff, ExceptionReport) Then Return False
        End If

        StartupHelpers.StartupTasks.RunStartupTask()
        Return True
    End Function

    ''' <summary>
    ''' Answers the GetStaffFile event from clDalsaLio. It reads the staff for the site code it is
    ''' given and sets the ByRef s to their printable form for the processor to use.
    ''' </summary>
    Private Sub OnGetStaffFile(ByVal code As String, ByRef s As clStaff, ByRef c As ObsaTo.Core.StaffList, ByVal e As Boolean)
        Call ReadStaff(_ownerForm2, _comodMain.gbUsingSiteLevelDepartments, False, code, s, Nothing, c, False, False, False, False, True, False, True, Nothing, False)
        s = ConvertToclStaffForPrinting(c)
    End Sub

    ''' <summary>
    ''' Returns False with exceptionReport untouched when there are no items, when the column form
    ''' is cancelled, or when the export produces no sections; each of these shows a message or
    ''' calls ShowNoMainSite first.
    ''' </summary>
    Public Function ConfirmAndExportLeave(ByVal f As Form, ByVal submittedItems As List(Of clSubmittedItem), ByVal workingStaff As List(Of clStaff), ByRef exceptionReport As clPrintData) As Boolean
        Dim columnNames As New List(Of String)

        If submittedItems.Count < 1 Then
            modMessageBox.Show(f, "", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            StartupHelpers.StartupTasks.ShowNoMainSite(f, True, True)
            Return False
        End If

        ' Column names come only from the first item whose sheet has any columns, with duplicates
        ' skipped. For example, items with 0, 3 and 5 columns offer the 3 names from the second
        ' item.
        For Each item As clSubmittedItem In submittedItems
            If item.Sheet.Columns.Count > 0 Then
                For Each column As clSubmitted.clColumn In item.Sheet.Columns
                    If Not columnNames.Contains(column.Name) Then
                        columnNames.Add(column.Name)
                    End If
                Next
                Exit For
            End If
        Next

        Dim columnsForm As New frmLeaveInOTColumns(columnNames, "")

        If columnsForm.DialogResult = DialogResult.Cancel Then
            Return False
        End If

        Dim checkedColumns As List(Of String) = columnsForm.getCheckedItems()

        Dim export As New clExportAttache()
        ' The export is built from the parallel item and staff lists, filtered to the columns the
        ' user checked.
        export.getLeave(submittedItems, workingStaff, checkedColumns, _comodFiles.LocOpts)

        If export.outExceptionReport.Sections.Count > 0 Then
            ' The user chooses the report columns, and any columns left empty are then removed
            ' before the report is returned.
            Dim report As clPrintData = export.outExceptionReport.askForColumns()
            report.StripEmptyColumns()
            exceptionReport = report

            StartupHelpers.StartupTasks.ShowNoMainSite(f, True, True)
            Return True
        Else
            modMessageBox.Show(f, "", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            StartupHelpers.StartupTasks.ShowNoMainSite(f, True, True)
            Return False
        End If
    End Function

    Private Sub AssignStaffRecord(ByVal s As clStaff, ByRef m As clDalsaLio)

    End Sub
End Module
End Namespace
