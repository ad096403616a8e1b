' Drives the payroll and timesheet exports started from the timesheet screen. Most public
' functions settle an output folder, gather what one exporter class needs from the shared
' _comodFiles state and the submitted timesheet, call that exporter, and tell the user the
' outcome. Site details come from the first site, Sites(0), and most functions get the award
' through _comodMain.UseCustomisedAwardFromTimesheetOrServer. Folder choices live in
' _comodFiles.LocOpts and are saved with _comodSerialise.WriteLocOpts. GetExportPath decides, for
' several functions, between the per-user timesheet folder and the saved submit location.
' BuildStaffHoursReport builds its own text report and writes it to disk itself.
Imports WelroDex
Imports ObsaTo.Core
Imports WelroDex.clGlobalSettings
Imports WelroDex.Cloud.Session.modSession
Imports WelroDex.MessageBox
Imports WelroDex.StaffUtilsv2_0
Namespace TimesheetExport
Module ExportHelpers
    ''' <summary>
    ''' Runs a PayrollExporter export for the chosen payroll format and returns the exporter's own
    ''' success flag. The flag comes back through the exported argument of PerformExport. Because a
    ''' success message is shown only for formats without their own message, callers should not show
    ''' a second message for those formats.
    ''' </summary>
    Public Function RunPayrollExport(ByVal owner As Form, ByVal runningParallel _
            As Boolean, ByVal settings As clGarviDexSettings, ByVal myob _
            As clGlobalSettings.MyobSettings, ByVal startDate As Date, ByVal submitted _
            As clSubmitted, ByVal apiTimesheet As Timesheet, ByVal apiPayDetails _
            As PayDetails, ByVal useTimesheetFolder As Boolean, ByVal messagePrefix As String _
                ) As Boolean
        Dim exporter As PayrollExporter, companyFile As String, myobAdvanced As _
            clGlobalSettings.MyobSettings.clMYOBAdvanced, award As CustomisedAward, submittedItem _
                As clSubmittedItem
        Dim exportByDepartment, hasOwnMessage, exported As Boolean
        Dim exportPath As String

        exported = False
        exporter = New PayrollExporter
        ' Both handlers are attached before PerformExport and detached after it returns. That way
        ' they are live for the whole export and no longer afterwards.
        AddHandler exporter.Progress_Changed, AddressOf OnProgressChanged
        AddHandler exporter.GetStaffFile, AddressOf OnGetStaffFile
        ' If no MYOB company file is set up, the company file stays empty and the MYOB Advanced
        ' settings stay at their defaults. Otherwise only the first company file is used, and its
        ' URL and client credentials are copied in.
        companyFile = ""
        myobAdvanced = New clGlobalSettings.MyobSettings.clMYOBAdvanced
        If myob.CompanyFiles.Count > 0 Then
            companyFile = myob.CompanyFiles(0).CompanyFile
            myobAdvanced.URL = myob.CompanyFiles(0).MYOBAdvanced.URL
            myobAdvanced.ClientId = myob.CompanyFiles(0).MYOBAdvanced.ClientId
            myobAdvanced.ClientSecret = myob.CompanyFiles(0).MYOBAdvanced.ClientSecret
        End If
        ' The award is looked up in the batch keyed by the empty string, so pay-group batches play
        ' no part in choosing it here.
        award = _comodMain.UseCustomisedAwardFromTimesheetOrServer(submitted, _
            _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
        ' The weekly flag is the opposite of FortnightlyTimesheet. The TABS client ID is sent,
        ' lowercased, only for the E_PAYROLL_CSV format; every other format gets an empty string
        ' in that position.
        submittedItem = New clSubmittedItem(_comodFiles.GarviDex.Sites(0).Server, _
        _comodFiles.GarviDex.Sites(0).Password, companyFile, myobAdvanced, submitted, _
                              apiTimesheet, WelroDex.Cloud.Session.modSession.Username, _
                            _comodFiles.GarviDex.Sites(0).FullSiteName, startDate, _
                              Not _comodFiles.GarviDex.FortnightlyTimesheet, "", _
                              If(settings.PayrollFormat = modEnums.enmPayrollFormat.E_PAYROLL_CSV, _
                              _comodFiles.GarviDex.TABSClientID.ToLower, ""), "", "", _
                    award)
        exportByDepartment = False
        ' Splitting by department needs both things: departments switched on and at least one
        ' department defined. Even then, only the RECKON_IIF_FILE, CRYSTAL_PAYROLL_CSV and
        ' PAYS_ONLINE formats use it.
        If _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0 Then
            Select Case settings.PayrollFormat
                Case modEnums.enmPayrollFormat.RECKON_IIF_FILE, _
                    modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                    exportByDepartment = True
                Case modEnums.enmPayrollFormat.PAYS_ONLINE
                    exportByDepartment = True
            End Select
        End If

        ' The two branches make the same PerformExport call and differ only in the folder used.
        ' Only the submit-location branch writes exportPath back to LocOpts, so exporting into the
        ' timesheet folder never replaces the saved submit location.
        If useTimesheetFolder Then
            exportPath = _comodFiles.Paths.Timesheet(WelroDex.Cloud.Session.modSession.Host, WelroDex.Cloud.Session.modSession.Username)
            exporter.PerformExport(owner, runningParallel, settings, myob, exportPath, _
                apiPayDetails, _comodFiles.StaffAPI, submittedItem, exported, "", "", _
                _comodMain.GetMYOBJobSplitType(settings.PayrollFormat, myob), App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, _
                True, startDate, "", New clPrintData, False, exportByDepartment, True, False)
        Else
            exportPath = _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation
            exporter.PerformExport(owner, runningParallel, settings, myob, exportPath, _
                apiPayDetails, _comodFiles.StaffAPI, submittedItem, exported, "", "", _
                _comodMain.GetMYOBJobSplitType(settings.PayrollFormat, myob), App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, _
                True, startDate, "", New clPrintData, False, exportByDepartment, True, False)
            _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation = exportPath
        End If
        RemoveHandler exporter.Progress_Changed, AddressOf OnProgressChanged
        RemoveHandler exporter.GetStaffFile, AddressOf OnGetStaffFile

        ' The formats listed below report their own result, so the generic success message is left
        ' out for them. A format missing from this list gets that message as well.
        hasOwnMessage = False
        Select Case settings.PayrollFormat
            Case modEnums.enmPayrollFormat.ROCKFAST, modEnums.enmPayrollFormat.MYOB_TEXT_FILE, _
                modEnums.enmPayrollFormat.DATAPAY, modEnums.enmPayrollFormat.E_PAYDAY_CSV, _
                modEnums.enmPayrollFormat.SMOOTHPAY, modEnums.enmPayrollFormat.INFINET_CLOUD, modEnums.enmPayrollFormat.PAY_PACK, modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV,
                        modEnums.enmPayrollFormat.E_PAYROLL_CSV, modEnums.enmPayrollFormat.NORVOTOR, modEnums.enmPayrollFormat.PAY_FOCUS, modEnums.enmPayrollFormat.COMPANION_SOFTWARE,
                            modEnums.enmPayrollFormat.HR3_TEXT_FILE, modEnums.enmPayrollFormat.MYOB_IMS, modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV, modEnums.enmPayrollFormat.PAY_SAUCE_CSV,
                                modEnums.enmPayrollFormat.MYOB_ACE, modEnums.enmPayrollFormat.SMARTLY
                hasOwnMessage = True
        End Select

        ' Nothing is shown on failure. The message is the caller's prefix, a string-table text,
        ' the export folder and a closing string-table text.
        If exported Then
            If Not hasOwnMessage Then
                modMessageBox.Show(owner, messagePrefix & StringTable.StringTable.GetMessageText(990422) & _
                    exportPath & StringTable.StringTable.GetMessageText(34868))
            End If
        End If
        Return exported
    End Function
    ''' <summary>
    ''' Progress reports from the exporter arrive here and are ignored.
    ''' </summary>
    Private Sub OnProgressChanged(ByVal message As String, ByVal progress As Integer)

    End Sub
    ''' <summary>
    ''' Answers the exporter's request for staff data. It ignores fileName and forPrinting and
    ''' always hands back the shared API staff list, both as is and converted to clStaff.
    ''' </summary>
    Private Sub OnGetStaffFile(ByVal fileName As String, ByRef staff As _
clStaff, ByRef apiStaff As StaffList, ByVal forPrinting As Boolean)

        staff = modAPIStaffv2_0.ConvertToclStaffForPrinting(_comodFiles.StaffAPI)
        apiStaff = _comodFiles.StaffAPI
    End Sub
    ''' <summary>
    ''' Writes a Wage Easy export into a folder the user picks, starting from the last folder used.
    ''' Returns False if the user cancels or if clExportWageEasy.WriteFile fails.
    ''' </summary>
    Public Function ExportWageEasyTimesheets(ByVal owner As Form, ByVal runningParallel _
            As Boolean, ByVal settings As clGarviDexSettings, ByVal myob _
            As clGlobalSettings.MyobSettings, ByVal submitted As clSubmitted) As Boolean

        Dim folderDialog As FolderBrowserDialog, exporter As clExportWageEasy, _
            payGroupBatch$

        folderDialog = New FolderBrowserDialog()
        folderDialog.Description = StringTable.StringTable.GetMessageText(990488)
        ' Setting SelectedPath can throw for a stored path the dialog rejects. The exception is
        ' swallowed, so the dialog simply opens without a starting folder.
        Try
            folderDialog.SelectedPath = _
                _comodFiles.LocOpts.Control.TSOutputPath
        Catch ex As Exception
        End Try
        If folderDialog.ShowDialog <> DialogResult.OK Then
            Return False
        End If
        ' The chosen folder is saved before the export runs. A failed export still leaves the new
        ' folder remembered.
        _comodFiles.LocOpts.Control.TSOutputPath = folderDialog.SelectedPath
        _comodSerialise.WriteLocOpts(owner)
        payGroupBatch = ""

        exporter = New clExportWageEasy
        Dim startDate As DateTime = submitted.TimeSheetStartDate
        ' A second timesheet built for printing is passed next to the submitted one. Nothing is
        ' passed in the first argument, and the start date is taken from the submitted timesheet.
        Dim printSubmitted As clSubmitted = _
            App.RosterHelpers.GetSubmittedForPrinting(Nothing, startDate, False)

        ' This changes the shared department settings, not a local copy. After any export without
        ' central control, Depts.Use stays False for whatever reads it later.
        If Not _comodFiles.Depts.CentralControl Then
            _comodFiles.Depts.Use = False
        End If
        ' A pay-group batch name is sent only when both UsePayGroupBatches and MYOBByBatch are
        ' set; otherwise an empty string goes to the exporter.
        If _comodFiles.GarviDex.UsePayGroupBatches Then
            If _comodFiles.GarviDex.MYOBByBatch Then
                payGroupBatch = _comodFiles.GarviDex.Sites(0).PayGroupBatch
            End If
        End If
        If exporter.WriteFile(owner, runningParallel, myob, _
                settings.Sites(0).FullSiteName, _
                App.RosterHelpers.CurrentStaff, _
                _comodFiles.LocOpts.Control.TSOutputPath, startDate, _
                submitted, printSubmitted, _
                _comodFiles.Depts, payGroupBatch) Then

            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes an Accrivia export into the saved submit location. It asks for a folder only when
    ''' none is saved yet, and returns False on cancel or when clExportAccrivia.WriteFile fails.
    ''' </summary>
    Public Function ExportAccriviaTimesheets(ByVal owner As Form, ByVal runningParallel _
            As Boolean, ByVal myob As clGlobalSettings.MyobSettings, _
            ByVal submitted As clSubmitted) As Boolean
        Dim payGroupBatch As String, folderDialog As FolderBrowserDialog

        ' Local options are reloaded from storage first, so the empty check below sees the stored
        ' submit location and not a stale one held in memory.
        _comodSerialise.ReadLocOpts(owner, "", "")
        If _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation = "" Then
            folderDialog = New FolderBrowserDialog
            folderDialog.Description = _
                StringTable.StringTable.GetMessageText(990598)
            ' The dialog only opens when the saved location is empty, so this starting path is
            ' always the empty string. The Try keeps the pattern used by the other pickers.
            Try
                folderDialog.SelectedPath = _
                    _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation
            Catch ex As Exception
            End Try
            If folderDialog.ShowDialog = DialogResult.OK Then
                _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation = folderDialog.SelectedPath
                _comodSerialise.WriteLocOpts(owner)
            Else
                Return False
            End If
        End If
        payGroupBatch = ""
        Dim exporter As New clExportAccrivia, startDate As DateTime = submitted.TimeSheetStartDate

        App.RosterHelpers.GetSubmittedForPrinting(Nothing, startDate, False)
        ' The empty Then branch means Depts.Use is cleared only when central control is off, the
        ' same rule WageEasy and the others follow.
        If _comodFiles.Depts.CentralControl Then
        Else
            _comodFiles.Depts.Use = False
        End If
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _
            _comodFiles.GarviDex.MYOBByBatch Then

            payGroupBatch = _
                _comodFiles.GarviDex.Sites(0).PayGroupBatch
        End If
        ' The last two arguments are the first site's full name and its SeparatePayrollForMainSite
        ' flag. Only the submitted timesheet is passed, not a separate printing copy.
        If exporter.WriteFile(owner, _
        runningParallel, myob, _
        App.RosterHelpers.CurrentStaff, _
        _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation, _
        startDate, submitted, _
              _comodFiles.Depts, payGroupBatch, _comodFiles.GarviDex.Sites(0).FullSiteName, _
              _comodFiles.GarviDex.Sites(0).SeparatePayrollForMainSite) Then

            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Writes an Employment Innovations export into a folder the user picks, starting from
    ''' LocOpts.Time.ExportDirectory. Returns False on cancel or when the exporter's WriteFile
    ''' fails.
    ''' </summary>
    Public Function ExportEmploymentInnovations(ByVal owner As Form, ByVal runningParallel As _
            Boolean, ByVal myob As clGlobalSettings.MyobSettings, ByVal submitted As _
            clSubmitted) As Boolean
        Dim folderDialog As FolderBrowserDialog, folderChosen As Boolean, payGroupBatch$

        ' The loop ends after the first pass either way: OK sets folderChosen and leaves the loop,
        ' and cancel leaves the whole function with False.
        Do
            folderDialog = New FolderBrowserDialog()
            folderDialog.Description = _
                StringTable.StringTable.GetMessageText(990708)
            Try
                folderDialog.SelectedPath = _
                    _comodFiles.LocOpts.Time.ExportDirectory
            Catch ex As Exception

            End Try
            If folderDialog.ShowDialog = _
                    DialogResult.OK Then
                _comodFiles.LocOpts.Time.ExportDirectory = folderDialog.SelectedPath
                _comodSerialise.WriteLocOpts(owner)
                folderChosen = True
            Else
                ExportEmploymentInnovations = False
                Exit Function
            End If
        Loop Until folderChosen
        payGroupBatch = ""
        Dim exporter As New clExportEmploymentInnovations, startDate As DateTime = submitted.TimeSheetStartDate, award _
            As CustomisedAward

        App.RosterHelpers.GetSubmittedForPrinting(Nothing, startDate, False)
        If Not _comodFiles.Depts.CentralControl Then

            _comodFiles.Depts.Use = False
        End If
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then
            payGroupBatch = _comodFiles.GarviDex.Sites(0).PayGroupBatch
        End If
        ' Unlike the other exports, the award is looked up under the pay-group batch name. When
        ' batches are off, that name is the empty string and the lookup matches the others.
        award = _comodMain.UseCustomisedAwardFromTimesheetOrServer(submitted, _
            _comodFiles.CustomisedAwardBatches.Items(payGroupBatch).CustomisedAward)
        ' The False argument before the award is passed as a fixed value. The result is turned
        ' directly into this function's True or False.
        If Not exporter.WriteFile(owner, runningParallel, _
                                              myob, _
                       App.RosterHelpers.CurrentStaff, _
                        _comodFiles.LocOpts.Time.ExportDirectory, startDate, submitted, _
                        _comodFiles.Depts, payGroupBatch, _
                         _comodFiles.GarviDex.Sites(0).FullSiteName, _
                         _comodFiles.GarviDex.Sites(0).SeparatePayrollForMainSite, False, award) Then

            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Writes a TABS XML file into a folder the user picks, for the given payroll format. After a
    ''' successful write it always shows a message with any text the exporter put in errorText
    ''' appended.
    ''' </summary>
    Public Function ExportTabsXml(ByVal owner As Form, ByVal runningParallel As Boolean, _
                                ByVal payrollFormat As modEnums.enmPayrollFormat, ByVal submitted As clSubmitted) As Boolean

        Dim folderDialog As FolderBrowserDialog, errorText$, payGroupBatch$

        folderDialog = New FolderBrowserDialog()
        folderDialog.Description = _
        StringTable.StringTable.GetMessageText(990844)
        Try
            folderDialog.SelectedPath = _
                _comodFiles.LocOpts.Time.ExportDirectory
        Catch ex As Exception
        End Try
        ' LocOpts is saved only after the user picks OK. On cancel the function returns before
        ' reaching WriteLocOpts.
        If folderDialog.ShowDialog = DialogResult.OK Then

            _comodFiles.LocOpts.Time.ExportDirectory = _
                folderDialog.SelectedPath
        Else
            Return False
        End If
        _comodSerialise.WriteLocOpts(owner)
        Dim globalSettings As clGlobalSettings = _
            _comodFiles.GlobalSettings
        Dim garviDexSettings As clGarviDexSettings = _
            _comodFiles.GarviDex
        Dim tabsExporter As New clExportTABS
        Dim startDate As DateTime = submitted.TimeSheetStartDate, _
            payGroup As clGroups.clPayGroup, _
            batches As List(Of clExportTABS.clTABSBatch)

        App.RosterHelpers.GetSubmittedForPrinting(Nothing, startDate, False)
        If Not _comodFiles.Depts.CentralControl Then
            _comodFiles.Depts.Use = False
        End If
        If _comodFiles.GarviDex.UsePayGroupBatches Then
            If _comodFiles.GarviDex.MYOBByBatch Then
                payGroupBatch = _comodFiles.GarviDex.Sites(0).PayGroupBatch
            End If
        End If
        ' The pay group is the one in force on the timesheet start date. Exactly one batch is
        ' built, tied to the first site's TABS location ID.
        payGroup = _comodFiles.Groups.GetPayGroupAt(startDate)
        batches = _
            New List(Of clExportTABS.clTABSBatch)
        batches.Add(New clExportTABS.clTABSBatch(submitted, _
                                                             _comodFiles.GarviDex.Sites(0).TABSLocationID, False))
        errorText = ""
        Dim award As CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(submitted, _
        _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
        ' The folder is LocOpts.Time.ExportDirectory, the one just chosen. The whole department
        ' list is passed, and the pay-group batch worked out above is not used as a batch name
        ' here.
        Dim written As Boolean = tabsExporter.WriteXML(owner, WelroDex.Cloud.Session.modSession.Username, _
                              payGroup, Not _comodFiles.GarviDex.FortnightlyTimesheet, _
            _comodFiles.GarviDex.Sites(0).FullSiteName, App.RosterHelpers.CurrentStaff, _
            _comodFiles.LocOpts.Time.ExportDirectory, startDate, _
            True, _comodFiles.GarviDex.Sites(0).MaintainWageRates, _
            _comodFiles.GarviDex.Sites(0).TABSLocationID, _
            batches, payrollFormat, False, errorText, _
                                      runningParallel, _
            award, "", _comodFiles.GarviDex.AssignHrsToMainDept, False, _
            _comodFiles.Depts.Items, False, False)

        If Not written Then
            Return False
        End If
        ' The message is shown even when errorText is empty. In that case only the string-table
        ' text appears.
        MessageDialogs.MessageBoxCompat.ShowMessage(owner, _
            StringTable.StringTable.GetMessageText(153128) & errorText, MsgBoxStyle.OkOnly, Nothing)
        Return True
    End Function
    ''' <summary>
    ''' Returns a timesheet in which every day whose selectedDays entry is False is replaced with a
    ''' fresh clSubmitted.clDay on every row. Selected days keep their data. The work is done on the
    ''' result of _comodMain.Clone, not on source itself.
    ''' </summary>
    Private Function ClearUnselectedDays(ByVal source As clSubmitted, selectedDays _
            As Boolean()) As clSubmitted

        Dim copy As clSubmitted = _
            _comodMain.Clone(Of clSubmitted)(source)
        Dim dayIndex, rowIndex As Integer
        ' Days 0 to 13 are always walked, which covers a fortnight. selectedDays therefore needs
        ' at least 14 entries, or indexing it throws. For example, with only days 0 to 6 selected,
        ' days 7 to 13 are cleared on each row.
        For dayIndex = 0 To 13
            If Not selectedDays(dayIndex) Then
                For rowIndex = 0 To copy.Rows.Count - 1
                    copy.Rows(rowIndex).Days(dayIndex) = _
                     New clSubmitted.clDay
                Next
            End If
        Next
        Return copy
    End Function
    ''' <summary>
    ''' Writes an Attache export into the folder from GetExportPath and returns WriteFile's result.
    ''' It returns False without writing if no folder is available.
    ''' </summary>
    Public Function ExportAttache(ByVal owner _
            As Form, ByVal runningParallel As Boolean, _
        ByVal myob As clGlobalSettings.MyobSettings, _
        ByVal startDate As Date, ByVal outputName As _
        String, ByVal weekly As Boolean, ByVal submitted _
        As clSubmitted, ByVal useTimesheetFolder As Boolean) As Boolean

        Dim exportPath$

        exportPath = GetExportPath(useTimesheetFolder, _
        owner)
        If exportPath = "" Then
            ExportAttache = False
            Exit Function
        End If

        ' Award lookup uses the empty-string batch key, as in RunPayrollExport.
        Dim exporter As New clExportAttache, award As CustomisedAward = _
            _comodMain.UseCustomisedAwardFromTimesheetOrServer(submitted, _
            _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
        ' The date passed is the period's last day: start plus 6 days for a weekly period and plus
        ' 13 for a fortnight. For example, a fortnight starting on day 0 of the period ends on day
        ' 13.
        ExportAttache = exporter.WriteFile(owner, runningParallel, _
            _comodFiles.GarviDex.Sites(0).FullSiteName, _
            _comodFiles.GarviDex.Sites(0).SiteName, "", App.RosterHelpers.CurrentStaff, _
            outputName, exportPath, startDate.AddDays(IIf(weekly, 6, 13)), _
            weekly, submitted, "", False, myob, award)
    End Function
    ''' <summary>
    ''' Writes Landmark files using the next payrun number. The stored counter goes up only when the
    ''' write succeeds, so a failed export uses the same number again next time.
    ''' </summary>
    Public Function ExportLandmark(ByVal owner As Form, ByVal startDate _
            As Date, ByVal submitted As clSubmitted, ByVal useTimesheetFolder As Boolean) _
            As Boolean
        Dim exportPath$, errorText$
        exportPath$ = GetExportPath(useTimesheetFolder, owner)
        If exportPath$ = "" Then
            Return False
        End If
        errorText$ = ""
        Dim exporter As New clExportLandmark
        ' Options are reloaded so the payrun number is taken from storage. If the last stored
        ' payrun is 41, the export is numbered 42.
        _comodSerialise.ReadLocOpts(owner, "", "")
        Dim award As CustomisedAward = _
            _comodMain.UseCustomisedAwardFromTimesheetOrServer(submitted, _
            _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
        Dim written As Boolean = exporter.WriteFiles(owner, _
            App.RosterHelpers.CurrentStaff, _
        _comodFiles.LocOpts.LastPayrunNumber + 1, exportPath$, _
            startDate, False, submitted, _
            useTimesheetFolder, award, errorText$)
        ' Any error text from the exporter is shown whether or not the write succeeded.
        If errorText$ = "" Then
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(owner, _
                errorText$, MsgBoxStyle.OkOnly, Nothing)
        End If
        ' The options are read again before the increment, so the counter that gets saved is the
        ' freshly read value plus one. After export 42 it holds 42.
        If written Then
            _comodSerialise.ReadLocOpts(owner, "", "")
            _comodFiles.LocOpts.LastPayrunNumber = _comodFiles.LocOpts.LastPayrunNumber + 1
            _comodSerialise.WriteLocOpts(owner)
        End If
        Return written
    End Function
    ''' <summary>
    ''' Writes a PAYPAC file into the folder from GetExportPath and returns the exporter's result.
    ''' It passes an empty department list, a weekly flag that is the opposite of
    ''' FortnightlyTimesheet, and a flag for whether the roster is set up by department.
    ''' </summary>
    Public Function ExportPaypac(ByVal owner As Form, ByVal startDate _
            As Date, ByVal submitted As clSubmitted, ByVal useTimesheetFolder As Boolean _
            ) As Boolean
        Dim exportPath As String, exporter As clExportPAYPAC, _
award As CustomisedAward
        exportPath = GetExportPath(useTimesheetFolder, owner)
        If exportPath = "" Then
            Return False
        End If
        exporter = New clExportPAYPAC
        award = _comodMain.UseCustomisedAwardFromTimesheetOrServer(submitted, _
        _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
        Return exporter.WriteFile(owner, WelroDex.Cloud.Session.modSession.Username, _
                                             New List(Of clGarviDexSettings.clDepartment), _
                App.RosterHelpers.CurrentStaff, exportPath, startDate, _
                    submitted, Not _comodFiles.GarviDex.FortnightlyTimesheet, False, _
                    _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT, _
                    award)
    End Function
    ''' <summary>
    ''' Writes a TABS XML file for a single batch into the folder from GetExportPath, then shows any
    ''' exporter error text and returns the write result. The optional arguments let a caller run
    ''' one export per batch, each with its own batch name, location and last-batch flag.
    ''' </summary>
    Public Function ExportTabsWithBatch(ByVal owner As _
        Form, ByVal runningParallel As Boolean, _
            ByVal payrollFormat As modEnums.enmPayrollFormat, ByVal startDate As _
                Date, ByVal submitted As clSubmitted, _
                    ByVal useTimesheetFolder As _
            Boolean, Optional ByVal batchName As String = "", Optional ByVal locationId As _
            String = "", Optional ByVal assignHoursToMainDept As Boolean = False, _
                Optional ByVal lastFlag As Boolean = False) _
            As Boolean
        Dim exportPath As String, errorText As String, batches As List(Of clExportTABS.clTABSBatch)

        exportPath = GetExportPath(useTimesheetFolder, owner)
        If exportPath = "" Then
            Return False
        End If
        errorText = ""
        batches = New List(Of clExportTABS.clTABSBatch)
        ' A non-empty locationId replaces the first site's TABS location ID for the batch.
        If locationId <> "" Then
            batches.Add(New clExportTABS.clTABSBatch(submitted, _
            locationId, False))
        Else
            batches.Add(New clExportTABS.clTABSBatch(submitted, _
            _comodFiles.GarviDex.Sites(0).TABSLocationID, False))
        End If

        Dim tabsExporter As New clExportTABS
        Dim award As CustomisedAward = _
            _comodMain.UseCustomisedAwardFromTimesheetOrServer(submitted, _
            _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
        ' The location argument falls back to the TABS client ID, not to the site's TABS location
        ' ID, when locationId is empty. The site name is empty and the department list is Nothing.
        Dim written As Boolean = tabsExporter.WriteXML(owner, WelroDex.Cloud.Session.modSession.Username, _
               _comodFiles.Groups.GetPayGroupAt(startDate), _
                           Not _comodFiles.GarviDex.FortnightlyTimesheet, "", _
                           App.RosterHelpers.CurrentStaff, exportPath, startDate, _
                           False, _comodFiles.GarviDex.Sites(0).MaintainWageRates, _
                           IIf(locationId = "", _comodFiles.GarviDex.TABSClientID, locationId), _
                           batches, payrollFormat, useTimesheetFolder, _
                           errorText, runningParallel, _
                           award, batchName, assignHoursToMainDept, _
                           False, Nothing, False, lastFlag)

        ' Unlike ExportTabsXml, nothing is shown on success. A message appears only when the
        ' exporter put text in errorText.
        If Not (errorText = "") Then
            MessageDialogs.MessageBoxCompat.ShowMessage(owner, errorText, MsgBoxStyle.OkOnly, Nothing)
        End If
        Return written
    End Function
    ''' <summary>
    ''' Writes a per-staff hours report for the period as text. For each staff member and department
    ''' it lists day lines, an adjustments line, a totals line and a closing line. Hours are minutes
    ''' divided by 60, so 450 minutes shows as 7.5, and zero values are left blank. Returns False if
    ''' no folder is available or the write fails.
    ''' </summary>
    Public Function BuildStaffHoursReport(ByVal owner As Form, ByVal staff _
            As clStaff, ByVal startDate As Date, _
            ByVal submitted As clSubmitted, ByVal folder As String, _
            ByVal fileName As String, ByVal useTimesheetFolder As Boolean) _
            As Boolean

        Dim reportText As String, rolesCounted As List(Of String), _
            staffIndex%, rowIndex%, columnIndex%, dayIndex%, departmentIndex%, lastDay%
        Dim totalInclRoles As Single, totalWorked As Single, minutes As Single, hours As Single, _
            columnTotals As Single()
        Dim departmentName As String, dayLines As String, hasMinutes, hasSplitHours As Boolean

        ' An explicit folder is used as given. Only an empty one is resolved through
        ' GetExportPath, and if that comes back empty too the report is abandoned.
        If folder = "" Then
            folder = GetExportPath(useTimesheetFolder, owner)
        End If
        If folder = "" Then
            Return False
        End If
        ' The header is a string-table text, then one string-table piece plus the name or alias of
        ' each column, then a closing text.
        reportText = StringTable.StringTable.GetMessageText(990946)
        For columnIndex = 0 To submitted.Columns.Count - 1
            reportText = reportText & StringTable.StringTable.GetMessageText(21468) & submitted.Columns(columnIndex).NameOrAlias()
        Next
        reportText &= StringTable.StringTable.GetMessageText(991006)
        ' This is the list of roles that count as worked hours for the pay group on the start
        ' date. It feeds the worked-hours figure on each day line.
        rolesCounted = _comodMain.GetRolesCountedInWorkedHours(_comodFiles.Groups.GetPayGroupAt(startDate), False, True)
        For rowIndex = 0 To submitted.Rows.Count - 1
            ' A row whose staff code is not found in staff, where IndexOf returns -1, is skipped.
            ' So is a staff member that ShowOnTimesheet rules out.
            staffIndex = staff.IndexOf(submitted.Rows(rowIndex).StaffCode, True)
            If staffIndex = -1 Then Continue For
            If Not _comodMain.ShowOnTimesheet(staff, submitted.Rows(rowIndex).StaffCode, True) Then Continue For

            ' With no departments defined, the row gets one pass with an empty department name.
            ' The Else branch below repeats the same block once for each department.
            If _comodFiles.GarviDex.Departments.Count = 0 Then
                totalInclRoles = 0
                totalWorked = 0
                departmentName = ""
                hasMinutes = True
                ' A row with no split-column minutes for this department adds nothing to the
                ' report.
                If submitted.Rows(rowIndex).GetSplitColumnMinutes(departmentName) = 0 Then
                    hasMinutes = False
                End If
                If hasMinutes Then
                    ' A new column-totals array is made for each staff and department pass, so
                    ' totals never carry over from one staff member or department to the next.
                    columnTotals = New Single(submitted.Columns.Count - 1) {}
                    hasSplitHours = False
                    dayLines = ""
                    ' Index 6 gives 7 days for a weekly timesheet, and index 13 gives 14 days for
                    ' a fortnightly one.
                    lastDay = CInt(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))
                    For dayIndex = 0 To lastDay
                        dayLines = dayLines & StringTable.StringTable.GetMessageText(4824) & _
                            Format(startDate.AddDays(dayIndex), StringTable.StringTable.GetMessageText(22826))
                        ' The first figure is total minutes including roles, and the second counts
                        ' only the roles in rolesCounted. Both also add to the period totals shown
                        ' on the totals line.
                        minutes = submitted.Rows(rowIndex).Days(dayIndex).TotalMinutesInclRoles(departmentName)
                        totalInclRoles += minutes
                        dayLines &= StringTable.StringTable.GetMessageText(21468) & _
                            IIf(minutes = 0, "", Format(minutes / 60, StringTable.StringTable.GetMessageText(134282)))
                        minutes = submitted.Rows(rowIndex).Days(dayIndex).TotalMinutes(rolesCounted, departmentName)
                        totalWorked += minutes
                        dayLines &= StringTable.StringTable.GetMessageText(21468) & _
                            IIf(minutes = 0, "", Format(minutes / 60, StringTable.StringTable.GetMessageText(134282)))
                        ' Each column's hours for the day are added to that column's total. Any
                        ' non-zero value marks the block as worth writing.
                        For columnIndex = 0 To submitted.Columns.Count - 1
                            hours = submitted.Rows(rowIndex).Days(dayIndex).GetSplitColumnMinutes(columnIndex, departmentName) / 60
                            columnTotals(columnIndex) += hours
                            dayLines &= StringTable.StringTable.GetMessageText(21468) & _
                                IIf(hours = 0, "", Format(hours, StringTable.StringTable.GetMessageText(134282)))
                            If hours <> 0 Then
                                hasSplitHours = True
                            End If
                        Next
                        dayLines = dayLines & StringTable.StringTable.GetMessageText(21468) & staff(staffIndex).FirstName & _
                            StringTable.StringTable.GetMessageText(4832) & staff(staffIndex).Surname.ToUpper & _
                            StringTable.StringTable.GetMessageText(21468) & _
                            If(_comodFiles.GarviDex.PayrollCodeOnTSCSV, staff(staffIndex).ExternalPayrollCode & StringTable.StringTable.GetMessageText(4832), "") & _
                            StringTable.StringTable.GetMessageText(21468) & departmentName
                    Next
                    ' The day lines are built but dropped if every column was zero on every day,
                    ' even when the role totals are not zero.
                    If hasSplitHours Then
                        reportText &= dayLines
                        reportText &= StringTable.StringTable.GetMessageText(991056)
                        ' Row adjustments, in minutes, are written in hours and also added to the
                        ' column totals. The totals line therefore includes adjustments: 120
                        ' minutes of adjustment on top of 8 logged hours gives a column total of
                        ' 10.
                        For columnIndex = 0 To submitted.Columns.Count - 1
                            hours = submitted.Rows(rowIndex).Adjustments(columnIndex) / 60
                            columnTotals(columnIndex) += hours
                            reportText &= StringTable.StringTable.GetMessageText(21468) & _
                                IIf(hours = 0, "", Format(hours, StringTable.StringTable.GetMessageText(134282)))
                        Next
                        reportText = reportText & StringTable.StringTable.GetMessageText(21468) & staff(staffIndex).FirstName & _
                            StringTable.StringTable.GetMessageText(4832) & staff(staffIndex).Surname.ToUpper & _
                            StringTable.StringTable.GetMessageText(21468) & _
                            If(_comodFiles.GarviDex.PayrollCodeOnTSCSV, staff(staffIndex).ExternalPayrollCode & StringTable.StringTable.GetMessageText(4832), "") & _
                            StringTable.StringTable.GetMessageText(21468) & departmentName
                        ' Both period totals are turned from minutes into hours here, in the same
                        ' way as the day values.
                        reportText &= StringTable.StringTable.GetMessageText(991092) & _
                            IIf(totalInclRoles = 0, "", Format(totalInclRoles / 60, StringTable.StringTable.GetMessageText(134282))) & _
                            StringTable.StringTable.GetMessageText(21468) & _
                            IIf(totalWorked = 0, "", Format(totalWorked / 60, StringTable.StringTable.GetMessageText(134282)))
                        For columnIndex = 0 To submitted.Columns.Count - 1
                            reportText &= StringTable.StringTable.GetMessageText(21468) & _
                                IIf(columnTotals(columnIndex) = 0, "", Format(columnTotals(columnIndex), StringTable.StringTable.GetMessageText(134282)))
                        Next
                        reportText = reportText & StringTable.StringTable.GetMessageText(21468) & staff(staffIndex).FirstName & _
                            StringTable.StringTable.GetMessageText(4832) & staff(staffIndex).Surname.ToUpper & _
                            StringTable.StringTable.GetMessageText(21468) & _
                            If(_comodFiles.GarviDex.PayrollCodeOnTSCSV, staff(staffIndex).ExternalPayrollCode & StringTable.StringTable.GetMessageText(4832), "") & _
                            StringTable.StringTable.GetMessageText(21468) & departmentName
                        ' The closing line has one empty cell for each column before its final
                        ' string-table text.
                        reportText &= StringTable.StringTable.GetMessageText(991116)
                        For columnIndex = 0 To submitted.Columns.Count - 1
                            reportText &= StringTable.StringTable.GetMessageText(21468)
                        Next
                        reportText &= StringTable.StringTable.GetMessageText(134476)
                    End If
                End If
            Else
                ' Same logic as the single pass above, run once for each department name.
                For departmentIndex = 0 To _comodFiles.GarviDex.Departments.Count - 1
                    totalInclRoles = 0
                    totalWorked = 0
                    departmentName = _comodFiles.GarviDex.Departments(departmentIndex).Name
                    hasMinutes = True
                    If submitted.Rows(rowIndex).GetSplitColumnMinutes(departmentName) = 0 Then
                        hasMinutes = False
                    End If
                    ' When departments are shown separately, a department the staff member does
                    ' not belong to is skipped, even if the row has minutes under its name.
                    If _comodFiles.GarviDex.ShowDepartmentsSeparatelyOnTimesheet Then
                        If _comodFiles.GarviDex.Departments.Count > 0 Then
                            If departmentName <> "" Then
                                If Not _comodMain.InDepartment(staff(staffIndex).Code, departmentName) Then
                                    hasMinutes = False
                                End If
                            End If
                        End If
                    End If
                    If hasMinutes Then
                        columnTotals = New Single(submitted.Columns.Count - 1) {}
                        hasSplitHours = False
                        dayLines = ""
                        lastDay = CInt(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))
                        For dayIndex = 0 To lastDay
                            dayLines = dayLines & StringTable.StringTable.GetMessageText(4824) & _
                                Format(startDate.AddDays(dayIndex), StringTable.StringTable.GetMessageText(22826))
                            minutes = submitted.Rows(rowIndex).Days(dayIndex).TotalMinutesInclRoles(departmentName)
                            totalInclRoles += minutes
                            dayLines &= StringTable.StringTable.GetMessageText(21468) & _
                                IIf(minutes = 0, "", Format(minutes / 60, StringTable.StringTable.GetMessageText(134282)))
                            minutes = submitted.Rows(rowIndex).Days(dayIndex).TotalMinutes(rolesCounted, departmentName)
                            totalWorked += minutes
                            dayLines &= StringTable.StringTable.GetMessageText(21468) & _
                                IIf(minutes = 0, "", Format(minutes / 60, StringTable.StringTable.GetMessageText(134282)))
                            For columnIndex = 0 To submitted.Columns.Count - 1
                                hours = submitted.Rows(rowIndex).Days(dayIndex).GetSplitColumnMinutes(columnIndex, departmentName) / 60
                                columnTotals(columnIndex) += hours
                                dayLines &= StringTable.StringTable.GetMessageText(21468) & _
                                    IIf(hours = 0, "", Format(hours, StringTable.StringTable.GetMessageText(134282)))
                                If hours <> 0 Then
                                    hasSplitHours = True
                                End If
                            Next
                            dayLines = dayLines & StringTable.StringTable.GetMessageText(21468) & staff(staffIndex).FirstName & _
                                StringTable.StringTable.GetMessageText(4832) & staff(staffIndex).Surname.ToUpper & _
                                StringTable.StringTable.GetMessageText(21468) & _
                                If(_comodFiles.GarviDex.PayrollCodeOnTSCSV, staff(staffIndex).ExternalPayrollCode & StringTable.StringTable.GetMessageText(4832), "") & _
                                StringTable.StringTable.GetMessageText(21468) & departmentName
                        Next
                        If hasSplitHours Then
                            reportText &= dayLines
                            reportText &= StringTable.StringTable.GetMessageText(991056)
                            For columnIndex = 0 To submitted.Columns.Count - 1
                                hours = submitted.Rows(rowIndex).Adjustments(columnIndex) / 60
                                columnTotals(columnIndex) += hours
                                reportText &= StringTable.StringTable.GetMessageText(21468) & _
                                    IIf(hours = 0, "", Format(hours, StringTable.StringTable.GetMessageText(134282)))
                            Next
                            reportText = reportText & StringTable.StringTable.GetMessageText(21468) & staff(staffIndex).FirstName & _
                                StringTable.StringTable.GetMessageText(4832) & staff(staffIndex).Surname.ToUpper & _
                                StringTable.StringTable.GetMessageText(21468) & _
                                If(_comodFiles.GarviDex.PayrollCodeOnTSCSV, staff(staffIndex).ExternalPayrollCode & StringTable.StringTable.GetMessageText(4832), "") & _
                                StringTable.StringTable.GetMessageText(21468) & departmentName
                            reportText &= StringTable.StringTable.GetMessageText(991092) & _
                                IIf(totalInclRoles = 0, "", Format(totalInclRoles / 60, StringTable.StringTable.GetMessageText(134282))) & _
                                StringTable.StringTable.GetMessageText(21468) & _
                                IIf(totalWorked = 0, "", Format(totalWorked / 60, StringTable.StringTable.GetMessageText(134282)))
                            For columnIndex = 0 To submitted.Columns.Count - 1
                                reportText &= StringTable.StringTable.GetMessageText(21468) & _
                                    IIf(columnTotals(columnIndex) = 0, "", Format(columnTotals(columnIndex), StringTable.StringTable.GetMessageText(134282)))
                            Next
                            reportText = reportText & StringTable.StringTable.GetMessageText(21468) & staff(staffIndex).FirstName & _
                                StringTable.StringTable.GetMessageText(4832) & staff(staffIndex).Surname.ToUpper & _
                                StringTable.StringTable.GetMessageText(21468) & _
                                If(_comodFiles.GarviDex.PayrollCodeOnTSCSV, staff(staffIndex).ExternalPayrollCode & StringTable.StringTable.GetMessageText(4832), "") & _
                                StringTable.StringTable.GetMessageText(21468) & departmentName
                            reportText &= StringTable.StringTable.GetMessageText(991116)
                            For columnIndex = 0 To submitted.Columns.Count - 1
                                reportText &= StringTable.StringTable.GetMessageText(21468)
                            Next
                            reportText &= StringTable.StringTable.GetMessageText(134476)
                        End If
                    End If
                Next
            End If
        Next
        ' Timesheet notes for the start date are appended once after all staff rows.
        reportText = reportText & StringTable.StringTable.GetMessageText(991126) & _
            submitted.Notes(startDate, True, StringTable.StringTable.GetMessageText(370528))
        Try
            ' The file is written in ASCII and replaced, not appended to, if it already exists.
            ' Any exception is shown to the user, and the function returns False.
            My.Computer.FileSystem.WriteAllText(folder & StringTable.StringTable.GetMessageText(17466) & fileName, _
                reportText, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(owner, _
                StringTable.StringTable.GetMessageText(991154) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try
        ' The success message names the full file path. It is shown only when writing to the
        ' submit location, not to the timesheet folder.
        If Not useTimesheetFolder Then
            MessageDialogs.MessageBoxCompat.ShowMessage(owner, _
                StringTable.StringTable.GetMessageText(991200) & folder & StringTable.StringTable.GetMessageText(17466) & _
                fileName & StringTable.StringTable.GetMessageText(34868), MsgBoxStyle.OkOnly, Nothing)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns the per-user timesheet folder when useTimesheetFolder is set. Otherwise it returns
    ''' the saved submit location, first letting the user choose a new one if the saved folder does
    ''' not exist. An empty result means no folder is available, and every caller treats it as a
    ''' reason to stop.
    ''' </summary>
    Private Function GetExportPath(ByVal useTimesheetFolder As Boolean, _
            ByVal owner As Form) As String
        Dim exportPath As String, memoryStickForm As frmMemoryStick
        ' The timesheet folder is built from the session's host and username.
        exportPath$ = _comodFiles.Paths.Timesheet(WelroDex.Cloud.Session.modSession.Host, _
            WelroDex.Cloud.Session.modSession.Username)
        If useTimesheetFolder Then
            Return exportPath$
        End If
        ' If the saved location exists, no dialog is shown and it is returned as it is.
        If Not My.Computer.FileSystem.DirectoryExists( _
            _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation) Then

            memoryStickForm = New frmMemoryStick(StringTable.StringTable.GetMessageText(626494), _
                _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation)
            memoryStickForm.ShowDialog(owner)
            ' Cancelling the dialog gives back an empty string, whatever location is saved.
            If memoryStickForm.Cancelled Then
                Return ""
            End If
            ' An empty new location leaves the saved one in place. The change is made only in
            ' memory here and is not written with WriteLocOpts.
            If Not memoryStickForm.NewFileLocation = "" Then
                _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation = _
                    memoryStickForm.NewFileLocation
            End If
        End If
        exportPath$ = _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation
        Return exportPath$
    End Function
End Module
End Namespace
