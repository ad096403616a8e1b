' Exports one site's submitted timesheets to the configured payroll system and returns an empty
' string on success or a message on failure. It checks the connection settings, picks output file
' paths, resolves departments and roles (central lists or local ones), then opens the store with
' DB.Start_Next_Store. It reads payroll data, screens staff and aborts with a list of problems,
' updates base hourly rates, and writes timesheet lines day by day or per period. It then adds the
' dummy -1 lines, writes the text files, commits, and calls Finish_Current_Store. Last, it fills
' the corrections and comparison report rows held in the class fields _correctionsSection,
' _detailSection and _timeSheetInfo.
Option Explicit On
Imports System.IO
Imports System.Text
Imports WelroDex._comodFiles
Imports WelroDex._comodMain
Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace WelroDex
Partial Public Class PayrollExporter

    ''' <summary>
    ''' This function exports the submitted timesheets of the current site to the payroll system.
    ''' </summary>
    ''' <param name="RunningParallel">True if we are sending data to the parallel AP/AR system; False for live AP/AR system.</param>
    ''' <param name="GarvidexSettings">Current settings.</param>
    ''' <param name="Mappings">Current payroll export settings.</param>
    ''' <param name="stfAPI">StaffAPI object.</param>
    ''' <param name="payDetUse">Holds pay details for staff.</param>
    ''' <param name="FullSiteName">Currently processing site.</param>
    ''' <param name="SiteName">Currently processing site.</param>
    ''' <param name="SepPayrollForMainSite">True if using separate external payroll code list for main site than that of external sites; False otherwise.</param>
    ''' <param name="PayGroupBatch">Current customised award batch name.</param>
    ''' <param name="StartDate">Starting date of current pay period.</param>
    ''' <param name="useSubmit">clsSubmitted object we read the employees' timesheets into.</param>
    ''' <param name="UserID">MYOB user ID.</param>
    ''' <param name="Password">MYOB password.</param>
    ''' <param name="CompanyFile">MYOB file we are exporting to.</param>
    ''' <param name="JobSplitType">Enumeration identifying how departmental / employee role splitting is done.</param>
    ''' <param name="outSomeShiftsNeedReallocation">True if one or more shifts in any employee's timesheet need to be re-allocated.</param>
    ''' <param name="DoNotUpdateHourlyRates">True to not change employees' hourly rates.</param>
    ''' <param name="ComparisonOnly">True if only doing a comparison.</param>
    ''' <param name="CheckForDifferencesInsteadOfUpdatingRates">True if only logging difference in payroll codes rates instead of updating them in the payroll system.</param>
    ''' <param name="AllocTSToDay">True if timesheet allocated by day of the week; False if allocated to start of the pay period.</param>
    ''' <param name="MYOBJobNumber">The MYOB job to allocate if not splitting by department or role.</param>
    ''' <param name="NoNegOneTS">True to not add the dummy -1 timesheet line for each employee.</param>
    ''' <param name="CreateUnreallocatedTimesheets">True to create timesheets even for those employees with unallocated hours.</param>
    ''' <param name="IsWeekly">True if this is for a weekly pay period; False for fortnightly.</param>
    Private Function ExportPayroll(parentForm As Form, DB As IAppInfo, RunningParallel As Boolean, GarvidexSettings As clGarviDexSettings, Mappings As clGlobalSettings.MyobSettings,
                        stfAPI As ObsaTo.Core.StaffList, payDetUse As ObsaTo.Core.PayDetails, FullSiteName As String, SiteName As String,
                        SepPayrollForMainSite As String, PayGroupBatch As String, StartDate As Date, useSubmit As clSubmitted, UserID As String, Password As String, CompanyFile As String,
                        JobSplitType As enumJobSplitType, ByRef outSomeShiftsNeedReallocation As Boolean, DoNotUpdateHourlyRates As Boolean, ComparisonOnly As Boolean,
                        CheckForDifferencesInsteadOfUpdatingRates As Boolean, AllocTSToDay As Boolean, MYOBJobNumber As String, NoNegOneTS As Boolean,
                        CreateUnreallocatedTimesheets As Boolean, IsWeekly As Boolean, DeptsControlledCentrally As Boolean, CentralDepts As List(Of clGarviDexSettings.clDepartment),
                        RolesControlledCentrally As Boolean, CentralRoles As clSiteSettings.clAllowances, inoutParentFilePath As String) As String

        Pay_Level = -1
        ' Shows an initial progress value of 2 for this site before any payroll work starts;
        ' per-row progress is reported later in the timesheet loop.
        ReportProgress(FullSiteName, 2)

        Dim ChangeProgress As New delChangeProgress(AddressOf ReportProgress)
        ' Hands the progress delegate to DB so the connection can report its own progress. The
        ' same call is repeated after each timesheet row, and its Boolean result decides whether
        ' this method reports the percentage itself.
        DB.UpdateProgressInternally(ChangeProgress, FullSiteName)

        ' The pay group is chosen by the pay period's start date. Its Columns collection sizes the
        ' adjustment flags and hour arrays used for every employee below, so every row of
        ' useSubmit is read against these same columns.
        Dim PayGroups As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(StartDate)
        ' Looks up the customised award by the batch name in PayGroupBatch. It is used only when
        ' NeedsWages checks each employee's pay details.
        Dim customisedAwardUse As ObsaTo.Core.CustomisedAward = _comodFiles.CustomisedAwardBatches.Items(PayGroupBatch).CustomisedAward

        'MYOB (except MYOB Premier) allows us to have one company file per site (MYOB Premier currently only allowing us to have one company file only).
        If DB.DirectConnect AndAlso GarvidexSettings.PayrollFormat <> modEnums.enmPayrollFormat.HR3 Then
            ' For direct connections other than HR3, an empty CompanyFile stops the export before
            ' anything is opened. No store has been started yet, so this early return needs no
            ' Finish_Current_Store call.
            If CompanyFile = "" Then
                Return StringTable.StringTable.GetMessageText(127826) & FullSiteName & StringTable.StringTable.GetMessageText(17374)

            Else
                Select Case GarvidexSettings.PayrollFormat
                    Case modEnums.enmPayrollFormat.MYOB_CLOUD
                        ' Under MYOB_CLOUD the company file must exist on disk, because its folder
                        ' is reused as the output folder just below.
                        If My.Computer.FileSystem.FileExists(CompanyFile) = False Then
                            Return StringTable.StringTable.GetMessageText(127914) & CompanyFile & StringTable.StringTable.GetMessageText(34868)
                        End If
                End Select
            End If
        End If

        Dim outputPath As String = ""

        If DB.DirectConnect Then
            Select Case GarvidexSettings.PayrollFormat
                Case modEnums.enmPayrollFormat.MYOB_CLOUD
                    ' The output folder is CompanyFile cut just before the last occurrence of a
                    ' string-table separator. If that separator is absent, LastIndexOf gives -1
                    ' and Substring throws.
                    outputPath = CompanyFile.Substring(0, CompanyFile.LastIndexOf(StringTable.StringTable.GetMessageText(17466)))
            End Select
        End If

        ' Parallel runs overwrite ExternalPayrollCode with ParallelPayrollCode on both the staff
        ' list and the submitted staff. Every later lookup in this call, including
        ' ExportStaffRows, therefore sees the parallel codes. The objects are changed in place.
        If RunningParallel = True Then
            For I As Integer = 0 To stfAPI.Items.Count - 1
                stfAPI.Items(I).ExternalPayrollCode = stfAPI.Items(I).ParallelPayrollCode
            Next
            For I As Integer = 0 To useSubmit.Staff.Count - 1
                useSubmit.Staff(I).ExternalPayrollCode = useSubmit.Staff(I).ParallelPayrollCode
            Next
        End If

        ' Only MYOB_TEXT_FILE needs a folder chosen here. A non-empty inoutParentFilePath takes
        ' precedence; otherwise the site's company-file entry in Mappings is used as a folder, and
        ' the user is asked only if that folder is missing.
        If GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.MYOB_TEXT_FILE Then
            If inoutParentFilePath = "" Then
                For I As Integer = 0 To Mappings.CompanyFiles.Count - 1
                    If SiteName = Mappings.CompanyFiles(I).SiteName Then
                        ' _printTitle is a class field, so the folder found or chosen here is
                        ' remembered and offered again as the dialog's starting path on later
                        ' calls.
                        _printTitle = Mappings.CompanyFiles(I).CompanyFile
                        Exit For
                    End If
                Next
                If _printTitle <> "" AndAlso My.Computer.FileSystem.DirectoryExists(_printTitle) Then
                    outputPath = _printTitle
                Else
                    Dim fld As New FolderBrowserDialog
                    fld.Description = StringTable.StringTable.GetMessageText(127970)
                    ' Setting SelectedPath can throw for an unusable path. Any exception is
                    ' ignored so the dialog still opens with its default folder.
                    Try
                        fld.SelectedPath = _printTitle
                    Catch ex As Exception

                    End Try
                    If fld.ShowDialog = DialogResult.OK Then
                        _printTitle = fld.SelectedPath
                        outputPath = fld.SelectedPath
                    Else
                        ' Cancelling the folder dialog ends the export with a message, before any
                        ' store is started.
                        Return StringTable.StringTable.GetMessageText(128078)
                    End If
                End If
            Else
                outputPath = inoutParentFilePath
            End If
        End If

        ' Both file names are the output folder joined with string-table file names. When
        ' outputPath is still empty, the names carry no folder part.
        Dim FileUseMain As String = outputPath & StringTable.StringTable.GetMessageText(128136)
        Dim FileUseMainMYOBTXT As String = outputPath & StringTable.StringTable.GetMessageText(128178)

        'If we are running a single site only then modify the output file names.
        If SiteName <> "" Then
            ' A non-empty SiteName gives per-site file names, so separate sites do not overwrite
            ' each other's files.
            FileUseMain = outputPath & StringTable.StringTable.GetMessageText(128228) & SiteName & StringTable.StringTable.GetMessageText(128252)
            FileUseMainMYOBTXT = outputPath & StringTable.StringTable.GetMessageText(128228) & SiteName & StringTable.StringTable.GetMessageText(128276)
        End If

        ' RowTotal is the denominator of the progress percentage. Processed goes up once for each
        ' cloned timesheet row, whether or not that row is exported.
        Dim RowTotal As Integer = useSubmit.Rows.Count, Processed As Integer = 0   'Used to show a progress bar during processing.

        'If we are allocating departments and/or roles centrally we will use these ones instead of what the user could be trying to set for depts and/or roles.
        Dim Depts As New clDepartments
        ' With central control, a new clDepartments is filled from CentralDepts, carrying job,
        ' parallel job, GPS, ratio and max hours for each one. Otherwise Depts refers to the
        ' shared _comodFiles.Depts. Depts is used only when it is passed to Finish_Current_Store.
        If DeptsControlledCentrally = True Then
            For K As Integer = 0 To CentralDepts.Count - 1
                Depts.Add(CentralDepts(K).Name, CentralDepts(K).MYOBJob, CentralDepts(K).ParallelMYOBJob, _
                          CentralDepts(K).GPSx, CentralDepts(K).GPSy, CentralDepts(K).Ratio, CentralDepts(K).MaxHours)
            Next
        Else
            Depts = _comodFiles.Depts
        End If


        Dim Allows As New ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance)
        ' Only active central roles are copied into Allows, keyed by role name through its
        ' indexer. Inactive roles are left out entirely, so each copied entry gets Inactive =
        ' False. Without central control the user settings' allowance list is used as is.
        If RolesControlledCentrally = True Then
            For K As Integer = 0 To CentralRoles.Count - 1
                If CentralRoles(K).Inactive = False Then
                    With Allows(CentralRoles(K).Name)
                        .Inactive = CentralRoles(K).Inactive
                        .JobCode = CentralRoles(K).JobCode
                        .ParallelJobCode = CentralRoles(K).ParallelJobCode
                        .NoFlowToEndOfDay = CentralRoles(K).DoesNotFlowToEndOfDay
                        .GPSx = CentralRoles(K).GPSx
                        .GPSy = CentralRoles(K).GPSy
                    End With
                End If
            Next
        Else
            Allows = UserSettings.Allowances
        End If

        'Get the timesheet display format for the current payroll format.
        Select Case GarvidexSettings.PayrollFormat
            Case modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE, modEnums.enmPayrollFormat.TALDETEC, modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING
                AllocTSToDay = False

            Case modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV, modEnums.enmPayrollFormat.MYOB_ACE, modEnums.enmPayrollFormat.SMARTLY
                AllocTSToDay = True
        End Select

        '19/3/2013
        'Get the correct MYOB connection details.
        With Mappings
            Select Case GarvidexSettings.PayrollFormat
                ' For ATTACHE_SINGLE_FILE, the site's company-file entry replaces MYOBJobNumber.
                ' That value then flows into the dummy lines, the default department fallback and
                ' ExportStaffRows.
                Case modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE
                    Dim I As Integer = .IndexOfCompanyFile(SiteName)
                    If I <> -1 Then
                        MYOBJobNumber = .CompanyFiles(I).CompanyFile
                    End If

                Case modEnums.enmPayrollFormat.RECKON_ONE
                    Dim I As Integer = .IndexOfCompanyFile(SiteName)
                    If I <> -1 Then
                        ' For RECKON_ONE, the company credentials and the site's company file are
                        ' set before Start_Next_Store opens the connection. A site without a
                        ' company-file entry is left unset here.
                        Reckon_One.modReckon_One.SetCompanyInfo(parentForm, _comodMain.GetMyMYOBEmailForPayrollSystem(Mappings), _comodMain.GetMyMYOBPasswordForPayrollSystem(Mappings), .CompanyFiles(I).CompanyFile, .UseManualXeroAuth)
                    End If
            End Select
        End With

        Dim Result As String = ""
        ' Once Start_Next_Store succeeds, each failure return closes the store. Before the
        ' transaction starts this is done with Finish_Current_Store(False), and afterwards with
        ' Rollback_Transaction_And_Finish_Current_Store. Finish_Current_Store is called here too,
        ' even though Start_Next_Store itself failed.
        If DB.Start_Next_Store(SiteName, GarvidexSettings.PayrollFormat, Mappings, PayGroups, CompanyFile, UserID, Password, IsWeekly, Result) = False Then
            DB.Finish_Current_Store(SiteName, FullSiteName, RunningParallel, GarvidexSettings.PayrollFormat, Mappings, useSubmit, False, ComparisonOnly, Depts, Allows, "")
            Return Result
        End If

        Dim EmployeeInfo As New clDBEmpInfo
        Dim arJOBS As New List(Of String)  'JOB numbers.
        Dim arPayrollCategories As New List(Of String)

        Dim TermStr As String = ""
        Dim HasBaseHourlyName As String = ""
        ' The DB read methods return False on failure and leave the message in HasBaseHourlyName,
        ' which is why that variable is what gets returned. ExportStaffRows uses the same
        ' variable; non-empty after its call means failure.
        If DB.Read_Base_Hourly_Name(TermStr, HasBaseHourlyName) = False Then
            DB.Finish_Current_Store(SiteName, FullSiteName, RunningParallel, GarvidexSettings.PayrollFormat, Mappings, useSubmit, False, ComparisonOnly, Depts, Allows, "")
            Return HasBaseHourlyName
        End If

        ' With no term string from the payroll system, the dummy -1 timesheet lines are turned
        ' off, since each of them would carry TermStr as its payroll category.
        If TermStr = "" Then
            NoNegOneTS = True
        End If

        ' Read_Staff_Details fills EmployeeInfo. Employees are later matched to staff by surname
        ' and first name, not by code.
        If DB.Read_Staff_Details(TermStr, GarvidexSettings.PayrollFormat, Mappings, EmployeeInfo, HasBaseHourlyName) = False Then
            DB.Finish_Current_Store(SiteName, FullSiteName, RunningParallel, GarvidexSettings.PayrollFormat, Mappings, useSubmit, False, ComparisonOnly, Depts, Allows, "")
            Return HasBaseHourlyName
        End If

        'Get the Salary / Wages items and their categories from the Custom Report.
        If DB.Read_Salary_Wage_Items(arPayrollCategories, GarvidexSettings.PayrollFormat, HasBaseHourlyName) = False Then
            DB.Finish_Current_Store(SiteName, FullSiteName, RunningParallel, GarvidexSettings.PayrollFormat, Mappings, useSubmit, False, ComparisonOnly, Depts, Allows, "")
            Return HasBaseHourlyName
        End If

        'These are to hold the actual timesheets as read in from the payroll system.
        'Only read this if we are running a comparison.
        If ComparisonOnly = True Then
            ' Only a comparison run reads the payroll system's current timesheets, into the
            ' _timeSheetInfo field. The report at the end removes expected entries from it and
            ' lists whatever is left.
            If DB.Read_Current_Timesheets(EmployeeInfo, GarvidexSettings.PayrollFormat, StartDate, _timeSheetInfo, HasBaseHourlyName) = False Then
                DB.Finish_Current_Store(SiteName, FullSiteName, RunningParallel, GarvidexSettings.PayrollFormat, Mappings, useSubmit, False, ComparisonOnly, Depts, Allows, "")
                Return HasBaseHourlyName
            End If
        End If

        If GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.MYOB OrElse UsingMYOBCloud(RunningParallel) Then
            ' Job numbers are read only when a split type is set or a fixed job number is given.
            ' Otherwise arJOBS stays empty, and the job checks in the export branch are skipped
            ' under the same conditions.
            If JobSplitType <> enumJobSplitType.NONE OrElse MYOBJobNumber <> "" Then
                If DB.Read_Jobs(arJOBS, RunningParallel, HasBaseHourlyName) = False Then
                    DB.Finish_Current_Store(SiteName, FullSiteName, RunningParallel, GarvidexSettings.PayrollFormat, Mappings, useSubmit, False, ComparisonOnly, Depts, Allows, "")
                    Return HasBaseHourlyName
                End If
            End If
        End If

        Dim missingMYOBEmpCard As String = ""
        Dim missingWages As String = ""
        Dim missingExitDates As String = ""
        Dim missingReckonEmpCode As String = ""
        Dim arStaffIDs As New List(Of Integer)

        ' This screening loop fills arStaffIDs with indexes into stfAPI.Items, and every later
        ' rate, dummy-line and report loop reads that list. For HR3, RECKON_ONE or a non-direct
        ' connection it stays empty, so those loops do nothing.
        If DB.DirectConnect = True AndAlso GarvidexSettings.PayrollFormat <> modEnums.enmPayrollFormat.HR3 AndAlso GarvidexSettings.PayrollFormat <> modEnums.enmPayrollFormat.RECKON_ONE Then
            For I As Integer = 0 To stfAPI.Items.Count - 1
                Dim stfItem As ObsaTo.Core.StaffListItem = stfAPI.Items(I)
                ' A staff member is taken when no site is given, when their first site is this
                ' site or a particular site name from the string table, or when unreallocated
                ' timesheets are being created. Only Sites(0) is checked.
                If SiteName = "" OrElse (stfItem.Sites.Count > 0 AndAlso (stfItem.Sites(0) = SiteName OrElse stfItem.Sites(0) = StringTable.StringTable.GetMessageText(25274))) OrElse CreateUnreallocatedTimesheets Then
                    ' By operator precedence this reads (not RECKON_HOSTED and not
                    ' RECKON_HOSTED_AUTH_ONCE) OrElse not a supplier. Suppliers are skipped only
                    ' under those two formats.
                    If GarvidexSettings.PayrollFormat <> modEnums.enmPayrollFormat.RECKON_HOSTED AndAlso GarvidexSettings.PayrollFormat <> modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE OrElse stfAPI.Items(I).IsSupplier = False Then
                        If WasTerminatedBefore(stfAPI.Items(I), StartDate) = False Then
                            ' The period end is StartDate plus 6 days (weekly) or 13 days
                            ' (fortnightly). For a Monday start on the 1st, a weekly period ends
                            ' Sunday the 7th, so staff starting on the 8th are excluded.
                            ' Non-payroll staff and contractors are excluded here.
                            If WillStartAfter(stfAPI.Items(I), StartDate.AddDays(If(IsWeekly = True, 6, 13))) = False AndAlso stfItem.IsNonPayroll = False AndAlso stfItem.IsContractor = False Then
                                Dim Index As Integer = -1
                                Dim HasNonZeroTimes As Boolean = False
                                Index = useSubmit.Rows.IndexOf(stfItem.Code)
                                If Index <> -1 Then
                                    ' An employee counts as having time when the split-column
                                    ' minutes plus adjustments are non-zero or any adjustment
                                    ' exists. Those with time must match a payroll employee
                                    ' record; those without only need an active match.
                                    If useSubmit.Rows(Index).GetSplitColumnMinutesAndAdjustments(useSubmit.Columns) <> 0 OrElse useSubmit.Rows(Index).HasAdjustments = True Then
                                        HasNonZeroTimes = True
                                    End If
                                End If

                                If stfItem.HideOnTimesheet = False Then
                                    Dim EmpIndex As Integer = EmployeeInfo.IndexOf(stfItem.Surname, stfItem.FirstName)

                                    If HasNonZeroTimes = True Then
                                        'If something wrong with finding the MYOB Employee Card record in MYOB then record the name to show to the user.
                                        If EmpIndex = -1 Then
                                            If missingMYOBEmpCard <> "" Then missingMYOBEmpCard = missingMYOBEmpCard & StringTable.StringTable.GetMessageText(4824)

                                            If stfItem.Surname.Trim = "" AndAlso stfItem.FirstName.Trim = "" Then
                                                missingMYOBEmpCard = missingMYOBEmpCard & StringTable.StringTable.GetMessageText(16318) & stfItem.Code
                                            Else
                                                missingMYOBEmpCard = missingMYOBEmpCard & stfItem.FirstName & StringTable.StringTable.GetMessageText(4832) & stfItem.Surname
                                            End If
                                        Else
                                            arStaffIDs.Add(I)  'This is the List index in the StaffAPI object.

                                            Dim NeedsWagesStr As String = ""  'We use these two variables to store the reason why we don't have an hourly rate if it is the reason.
                                            Dim NeedsExitDateStr As String = ""
                                            ' NeedsWages returns a reason when no hourly rate can
                                            ' be worked out and puts any exit-date problem in
                                            ' NeedsExitDateStr. SiteName is passed blank when
                                            ' creating unreallocated timesheets, so the check is
                                            ' not tied to one site.
                                            NeedsWagesStr = EmployeeInfo(EmpIndex).NeedsWages(NeedsExitDateStr, GarvidexSettings, PayGroups, customisedAwardUse, payDetUse, StartDate, PayGroupBatch, stfAPI.Items(I), useSubmit.Columns,
                                                GetPayGroup(stfAPI.Items(I), PayGroups), useSubmit, Mappings.Mappings, If(CreateUnreallocatedTimesheets = True, "", SiteName), RunningParallel, SepPayrollForMainSite)
                                            If NeedsWagesStr <> "" Then
                                                If missingWages <> "" Then missingWages = missingWages & StringTable.StringTable.GetMessageText(4824)
                                                missingWages = missingWages & stfItem.FirstName & StringTable.StringTable.GetMessageText(4832) & stfItem.Surname & StringTable.StringTable.GetMessageText(25846) & NeedsWagesStr
                                            End If

                                            If NeedsExitDateStr <> "" Then
                                                If missingExitDates <> "" Then missingExitDates = missingExitDates & StringTable.StringTable.GetMessageText(4824)
                                                missingExitDates = missingExitDates & stfItem.FirstName & StringTable.StringTable.GetMessageText(4832) & stfItem.Surname & StringTable.StringTable.GetMessageText(25846) & NeedsExitDateStr
                                            End If

                                            ' A matched payroll record without an hourly rate is
                                            ' collected for the error list, whether or not the
                                            ' employee has time this period.
                                            If EmployeeInfo(EmpIndex).HasHourlyRate = False Then
                                                If missingReckonEmpCode <> "" Then missingReckonEmpCode = missingReckonEmpCode & StringTable.StringTable.GetMessageText(4824)
                                                missingReckonEmpCode = missingReckonEmpCode & stfItem.FirstName & StringTable.StringTable.GetMessageText(4832) & stfItem.Surname
                                            End If
                                        End If

                                    ElseIf EmpIndex <> -1 AndAlso EmployeeInfo(EmpIndex).IsInactive = False Then
                                        'If the employee has no shift time-slot entered, then ensure they are active before continuing as they will be updated with their hourly rate.
                                        If EmployeeInfo(EmpIndex).HasHourlyRate = False Then
                                            If missingReckonEmpCode <> "" Then missingReckonEmpCode = missingReckonEmpCode & StringTable.StringTable.GetMessageText(4824)
                                            missingReckonEmpCode = missingReckonEmpCode & stfItem.FirstName & StringTable.StringTable.GetMessageText(4832) & stfItem.Surname
                                        End If

                                        '26/5/2016
                                        'If we are using the MYOB cloud then we only want to update the list with staff for shift updating.
                                        If UsingMYOBCloud(RunningParallel) = False Then arStaffIDs.Add(I)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        'We only output something if we are exporting the data.
        If ComparisonOnly = False Then
            ' Problems are gathered into one message, with string-table separators only between
            ' sections. If any section is present, the export stops below before any write, so a
            ' partly valid site exports nothing.
            Dim eMess As String = ""
            If missingMYOBEmpCard <> "" Then
                eMess = eMess & StringTable.StringTable.GetMessageText(128308) & DB.App_Title & StringTable.StringTable.GetMessageText(128396) & DB.App_Title & StringTable.StringTable.GetMessageText(128540) & missingMYOBEmpCard
            End If
            If missingReckonEmpCode <> "" Then
                If eMess <> "" Then eMess = eMess & StringTable.StringTable.GetMessageText(72780)
                eMess = eMess & StringTable.StringTable.GetMessageText(128552) & DB.App_Title & StringTable.StringTable.GetMessageText(128396) & DB.App_Title & StringTable.StringTable.GetMessageText(128540) & missingReckonEmpCode
            End If
            If missingWages <> "" Then
                If eMess <> "" Then eMess = eMess & StringTable.StringTable.GetMessageText(72780)
                eMess = eMess & StringTable.StringTable.GetMessageText(128740) & DB.App_Title & StringTable.StringTable.GetMessageText(128396) & DB.App_Title & StringTable.StringTable.GetMessageText(128540) & missingWages
            End If
            If missingExitDates <> "" Then
                If eMess <> "" Then eMess = eMess & StringTable.StringTable.GetMessageText(72780)
                eMess = eMess & StringTable.StringTable.GetMessageText(128890) & DB.App_Title & StringTable.StringTable.GetMessageText(129194) & missingExitDates
            End If

            'These arrays are used to store the real Cost Centre departments and the roles.
            Dim rCCs As New List(Of String)
            Dim rRoles As List(Of String)

            ' rCCs lists the departments already known to the payroll system. A department with a
            ' blank job number (or blank parallel job on parallel runs) is looked up in arJOBS by
            ' its name; otherwise by that job number. For example, "Kitchen" with no job is found
            ' only if arJOBS contains "Kitchen".
            If DeptsControlledCentrally = True Then
                For J As Integer = 0 To CentralDepts.Count - 1
                    If (If(RunningParallel = False, CentralDepts(J).MYOBJob, CentralDepts(J).ParallelMYOBJob) = "") Then
                        If arJOBS.Contains(CentralDepts(J).Name) Then rCCs.Add(CentralDepts(J).Name)
                    Else  'The department's MYOB job number is NOT  blank.
                        If arJOBS.Contains(If(RunningParallel = False, CentralDepts(J).MYOBJob, CentralDepts(J).ParallelMYOBJob)) Then rCCs.Add(CentralDepts(J).Name)
                    End If
                Next
            Else
                For J As Integer = 0 To _comodFiles.GarviDex.Departments.Count - 1
                    If (If(RunningParallel = False, _comodFiles.GarviDex.Departments(J).MYOBJob, _comodFiles.GarviDex.Departments(J).ParallelMYOBJob) = "") Then
                        If arJOBS.Contains(_comodFiles.GarviDex.Departments(J).Name) Then rCCs.Add(_comodFiles.GarviDex.Departments(J).Name)
                    Else  'The department's MYOB job number is NOT  blank.
                        If arJOBS.Contains(If(RunningParallel = False, _comodFiles.GarviDex.Departments(J).MYOBJob, _comodFiles.GarviDex.Departments(J).ParallelMYOBJob)) Then rCCs.Add(_comodFiles.GarviDex.Departments(J).Name)
                    End If
                Next
            End If

            ' Roles are matched the same way, using JobCode or ParallelJobCode, or the role name
            ' when that code is blank.
            rRoles = New List(Of String)
            If RolesControlledCentrally = True Then
                For x As Integer = 0 To CentralRoles.Count - 1
                    If If(RunningParallel = False, CentralRoles(x).JobCode, CentralRoles(x).ParallelJobCode) = "" Then
                        If arJOBS.Contains(CentralRoles(x).Name) Then rRoles.Add(CentralRoles(x).Name)
                    Else
                        If arJOBS.Contains(If(RunningParallel = False, CentralRoles(x).JobCode, CentralRoles(x).ParallelJobCode)) Then rRoles.Add(CentralRoles(x).Name)
                    End If
                Next
            Else
                For x As Integer = 0 To SiteSettings.Allowances.Count - 1
                    If If(RunningParallel = False, SiteSettings.Allowances(x).JobCode, SiteSettings.Allowances(x).ParallelJobCode) = "" Then
                        If arJOBS.Contains(SiteSettings.Allowances(x).Name) Then rRoles.Add(SiteSettings.Allowances(x).Name)
                    Else
                        If arJOBS.Contains(If(RunningParallel = False, SiteSettings.Allowances(x).JobCode, SiteSettings.Allowances(x).ParallelJobCode)) Then rRoles.Add(SiteSettings.Allowances(x).Name)
                    End If
                Next
            End If

            'Only bother with this if we are sending the department back to MYOB.
            If GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.MYOB OrElse UsingMYOBCloud(RunningParallel) = True Then
                ' CompleteList holds the job entries to report as problems. For the combined
                ' split, role entries are appended only when not already present, so a name shared
                ' by a department and a role appears once.
                If JobSplitType <> enumJobSplitType.NONE OrElse MYOBJobNumber <> "" Then
                    Dim CompleteList As New List(Of String)
                    If JobSplitType = enumJobSplitType.DEPARTMENT Then
                        CompleteList = GetDepartmentNames(useSubmit, GarvidexSettings, rCCs)
                    ElseIf JobSplitType = enumJobSplitType.ROLE Then
                        CompleteList = GetAllowanceJobCodes(useSubmit, GarvidexSettings, rRoles, CentralRoles)
                    ElseIf JobSplitType = enumJobSplitType.DEPARTMENTANDROLE Then
                        'add together both
                        CompleteList = GetDepartmentNames(useSubmit, GarvidexSettings, rCCs)
                        Dim RolesList As List(Of String) = GetAllowanceJobCodes(useSubmit, GarvidexSettings, rRoles, CentralRoles)
                        For N As Integer = 0 To RolesList.Count - 1
                            If CompleteList.Contains(RolesList(N)) = False Then CompleteList.Add(RolesList(N))
                        Next
                    End If

                    ' A fixed job number absent from the payroll system's jobs is also reported,
                    ' unless the list already holds it.
                    If MYOBJobNumber <> "" AndAlso arJOBS.Contains(MYOBJobNumber) = False AndAlso CompleteList.Contains(MYOBJobNumber) = False Then CompleteList.Add(MYOBJobNumber)

                    If CompleteList.Count > 0 Then
                        Dim TheJobList As String = ""
                        ' Before the list is shown, department names are swapped for their job
                        ' number through UserSettings.Departments and role names for their JobCode
                        ' through CentralRoles. For the combined split, a department match wins
                        ' and the role is tried only when no department job was found.
                        For K As Integer = 0 To CompleteList.Count - 1

                            'Check if we are dept or role as this will mean we will see if we need to translate the dept code into the MYOB Job number.
                            If JobSplitType = enumJobSplitType.DEPARTMENT Then
                                If _comodFiles.UserSettings.Departments.Items.ContainsKey(CompleteList(K)) AndAlso _comodFiles.UserSettings.Departments.Items(CompleteList(K)).MYOBJob <> "" Then
                                    CompleteList(K) = _comodFiles.UserSettings.Departments.Items(CompleteList(K)).MYOBJob
                                End If
                            ElseIf JobSplitType = enumJobSplitType.ROLE Then
                                Dim RoleIndex As Integer = CentralRoles.IndexOf(CompleteList(K))
                                If RoleIndex <> -1 AndAlso CentralRoles(RoleIndex).JobCode <> "" Then
                                    CompleteList(K) = CentralRoles(RoleIndex).JobCode
                                End If
                            ElseIf JobSplitType = enumJobSplitType.DEPARTMENTANDROLE Then
                                Dim foundit As Boolean = False
                                'dept first
                                If _comodFiles.UserSettings.Departments.Items.ContainsKey(CompleteList(K)) AndAlso _comodFiles.UserSettings.Departments.Items(CompleteList(K)).MYOBJob <> "" Then
                                    CompleteList(K) = _comodFiles.UserSettings.Departments.Items(CompleteList(K)).MYOBJob
                                    foundit = True
                                End If
                                'not dept, check role
                                If foundit = False Then
                                    Dim RoleIndex As Integer = CentralRoles.IndexOf(CompleteList(K))
                                    If RoleIndex <> -1 AndAlso CentralRoles(RoleIndex).JobCode <> "" Then
                                        CompleteList(K) = CentralRoles(RoleIndex).JobCode
                                    End If
                                End If
                            End If

                            ' Entries are joined with a string-table separator that is placed only
                            ' between items, so K = 0 adds none.
                            TheJobList = TheJobList & If(K = 0, "", StringTable.StringTable.GetMessageText(16830)) & CompleteList(K)
                        Next
                        If eMess <> "" Then eMess = eMess & StringTable.StringTable.GetMessageText(72780)
                        eMess = eMess & StringTable.StringTable.GetMessageText(129252) & DB.App_Title & StringTable.StringTable.GetMessageText(129348) & TheJobList
                    End If
                End If
            End If

            ' Any collected problem closes the store without saving and returns the problems after
            ' a heading text. This happens before Begin_Transaction, so nothing has been written
            ' for this site.
            If eMess <> "" Then
                DB.Finish_Current_Store(SiteName, FullSiteName, RunningParallel, GarvidexSettings.PayrollFormat, Mappings, useSubmit, False, ComparisonOnly, Depts, Allows, "")
                Return StringTable.StringTable.GetMessageText(129358) & eMess
            End If
            If DB.App_Title = StringTable.StringTable.GetMessageText(129706) Then eMess = eMess & StringTable.StringTable.GetMessageText(129722) & DB.App_Title & StringTable.StringTable.GetMessageText(129836)
        End If  'If ComparisonOnly = False Then

        'MYOB: Update the employees' hourly rates if the hourly rate differs from the expected one.
        If DB.DirectConnect AndAlso DoNotUpdateHourlyRates = False AndAlso ComparisonOnly = False AndAlso CheckForDifferencesInsteadOfUpdatingRates = False Then
            ' Rates are normally taken as at StartDate. If the first pay level's rate change is
            ' START_OF_THIS_PAY_PERIOD, the last day of the period is used instead: StartDate plus
            ' 13 days when GarviDex.FortnightlyTimesheet is set, else plus 6.
            Dim LastOKWeekHourlyDate As Date = StartDate
            If PayLevels.Count > 0 Then
                If PayLevels(0).ActualRateChange = modEnums.enmActualRateChange.START_OF_THIS_PAY_PERIOD Then
                    LastOKWeekHourlyDate = StartDate.AddDays(If(GarviDex.FortnightlyTimesheet = True, 13, 6))
                End If
            End If

            'This variable is to keep track of any changes we must make to the employee basic wage records; their hourly rate must be changed.
            Dim MyOBUpdate As String = ""

            For I As Integer = 0 To arStaffIDs.Count - 1
                ' A rate of zero or less skips the employee entirely; no update line is built and
                ' no staff record is written.
                Dim BaseRateValue As Single = GetBaseHourlyRate(stfAPI.Items(arStaffIDs(I)), LastOKWeekHourlyDate, payDetUse, _comodFiles.GarviDex, False, "")

                If BaseRateValue > 0 Then
                    Dim strBaseRateValue As String = Format(BaseRateValue, StringTable.StringTable.GetMessageText(4932))
                    Dim stfItem As ObsaTo.Core.StaffListItem = stfAPI.Items(arStaffIDs(I))

                    ' Each update line is tab-separated, with 112 tab characters placed before the
                    ' rate. An extra separator field is added when either UsePremier or
                    ' UseEnterprise is set, and lines are joined with the string-table line
                    ' separator.
                    MyOBUpdate &= IIf(MyOBUpdate = "", "", StringTable.StringTable.GetMessageText(4824)) & stfItem.Surname & StringTable.StringTable.GetMessageText(12144) & stfItem.FirstName & New String(ControlChars.Tab, 112) & IIf(_comodFiles.GlobalSettings.MYOB.UsePremier = True OrElse _comodFiles.GlobalSettings.MYOB.UseEnterprise = True, StringTable.StringTable.GetMessageText(12144), "") & strBaseRateValue & StringTable.StringTable.GetMessageText(12144) & StringTable.StringTable.GetMessageText(12144) & StringTable.StringTable.GetMessageText(50742)

                    'If this employee needs to change their base hourly rate then do it if we have it.
                    Dim EmpRecord As clDBEmpInfo.Entry = EmployeeInfo.GetRecord(stfItem.Surname, stfItem.FirstName)
                    If EmpRecord IsNot Nothing Then
                        ' The staff record is rewritten when the payroll base pay differs from the
                        ' calculated rate. Under QUICKBOOKS, RECKON_HOSTED and
                        ' RECKON_HOSTED_AUTH_ONCE it is rewritten even when the two are equal.
                        If EmpRecord.BasePay <> BaseRateValue OrElse GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.QUICKBOOKS OrElse GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED OrElse GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
                            If DB.Write_Staff_Record(EmpRecord, GarvidexSettings.PayrollFormat, Mappings, 1, BaseRateValue, arPayrollCategories, HasBaseHourlyName) = False Then
                                DB.Rollback_Transaction_And_Finish_Current_Store(SiteName, FullSiteName)
                                Return HasBaseHourlyName
                            End If
                        End If
                    End If
                End If
            Next

            'MYOB: Create the MYOB update text file.
            If GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.MYOB Then My.Computer.FileSystem.WriteAllText(FileUseMain, MyOBUpdate, False, System.Text.Encoding.ASCII)
        End If  'If DB.DirectConnect Then

        'We only output something if we are exporting the data.
        If ComparisonOnly = False AndAlso DB.Begin_Transaction(HasBaseHourlyName) = False Then
            DB.Rollback_Transaction_And_Finish_Current_Store(SiteName, FullSiteName)
            Return HasBaseHourlyName
        End If

        Dim mPrint As String = StringTable.StringTable.GetMessageText(129978)  'Used to produce the MYOB text file.

        ' The timesheet export runs only when IsFormatSupported returns False. The same test
        ' guards the dummy lines, the text file and the commit further down.
        If IsFormatSupported(GarvidexSettings.PayrollFormat) = False Then
            ' Adjustments are used up on ClonedsubmitTS while lines are written, so the changes
            ' made below do not go through useSubmit itself.
            Dim ClonedsubmitTS As clSubmitted = _comodMain.Clone(useSubmit)

            Select Case GarvidexSettings.PayrollFormat
                Case modEnums.enmPayrollFormat.QUICKBOOKS, modEnums.enmPayrollFormat.RECKON_IIF_FILE, modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    ' Time splits are allocated on the clone only for the QuickBooks and Reckon
                    ' IIF or hosted formats, before the rows are read.
                    AllocateTimeSplits(ClonedsubmitTS)
            End Select

            For J As Integer = 0 To ClonedsubmitTS.Rows.Count - 1
                ' Rows are matched to staff by code, and to the payroll record ID by surname and
                ' first name. A row with no matching staff member gets no lines written but still
                ' advances the progress count.
                Dim StfID As Integer = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stfAPI, ClonedsubmitTS.Rows(J).StaffCode, True)
                Dim MyOBRecordID As String = ""
                If StfID <> -1 Then MyOBRecordID = EmployeeInfo.GetRecordID(stfAPI.Items(StfID).Surname, stfAPI.Items(StfID).FirstName)

                'get the pay group for the employee's current site.
                GetPayGroup(stfAPI, ClonedsubmitTS.Rows(J).StaffCode, PayGroups)

                If StfID <> -1 AndAlso WasTerminatedBefore(stfAPI.Items(StfID), StartDate) = False Then
                    If WillStartAfter(stfAPI.Items(StfID), StartDate.AddDays(If(IsWeekly = True, 6, 13))) = False Then
                        If ClonedsubmitTS.Rows(J).GetSplitColumnMinutesAndAdjustments(ClonedsubmitTS.Columns) <> 0 OrElse ClonedsubmitTS.Rows(J).HasAdjustments = True Then
                            ' LocalAdjustment marks, for each pay-group column, that the
                            ' employee's adjustment has already been added once. Positive
                            ' adjustments are then never counted twice across days or department
                            ' splits.
                            Dim LocalAdjustment(PayGroups.Columns.Count - 1) As Boolean  'Use this to determine if an adjustment exists for an allowance column if allocating timesheets to their respective days.
                            Dim tsHours As Single() = New Single(13) {}  'Use this to store the hours for each day.

                            ' GetMinutesForTimesheet returns the employee's minutes split by
                            ' department and allowance and fills tsHours with one total per day
                            ' for up to 14 days. The flag passed in is true only for
                            ' TALDETEC_CROSS_CHARGING.
                            Dim dTS As List(Of clSubmitted.clsTsMinutes) = ClonedsubmitTS.Rows(J).GetMinutesForTimesheet(ClonedsubmitTS.Columns, JobSplitType, GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING, tsHours)

                            ' An employee with adjustments but no minutes gets one blank entry
                            ' added, so the adjustments still produce lines. It is added only when
                            ' some positive adjustment exists and the split type is department or
                            ' department-and-role, or none with a fixed job number.
                            If dTS.Count = 0 Then
                                'Employee has only adjustments.
                                Dim hasNonZeroSalAdj As Boolean = False
                                For K As Integer = 0 To PayGroups.Columns.Count - 1
                                    If ClonedsubmitTS.Rows(J).Adjustments(K) > 0 Then
                                        hasNonZeroSalAdj = True
                                        Exit For
                                    End If
                                Next

                                If hasNonZeroSalAdj = True Then
                                    Dim dTST As New clSubmitted.clsTsMinutes
                                    'We set the timesheet row department code to blank to allocate the -1 minute slot down to the staff member's default 
                                    'department or the the default department set above, if the default department is blank.
                                    dTST.Department = ""

                                    If JobSplitType = enumJobSplitType.DEPARTMENT OrElse JobSplitType = enumJobSplitType.DEPARTMENTANDROLE OrElse (JobSplitType = enumJobSplitType.NONE AndAlso MYOBJobNumber <> "") Then
                                        If GarvidexSettings.Custom.DisableDefaultJobCosting = False Then 'If we are not disabling default MYOB JOB/DEPT input line costing as some payroll codes don't need departmental costing.
                                            ' The staff member's default department for this site
                                            ' is used, falling back to MYOBJobNumber. When
                                            ' DisableDefaultJobCosting is set, the entry stays
                                            ' with a blank department.
                                            Dim sDefaultDepartment As String = GetDefaultDepartment(stfAPI.Items(StfID), SiteName, _comodFiles.GarviDex)
                                            If sDefaultDepartment = "" Then sDefaultDepartment = MYOBJobNumber
                                            dTST.Department = sDefaultDepartment
                                        End If

                                        'Add the -ve1 row to the end of the dTS array.
                                        dTS.Add(dTST)
                                    End If
                                End If
                            End If

                            ' Each day of the period is exported as its own set of lines, with K
                            ' passed through to ExportStaffRows as the day index.
                            If AllocTSToDay = True Then
                                ' The day count follows GarviDex.FortnightlyTimesheet, not
                                ' IsWeekly.
                                For K As Integer = 0 To If(GarviDex.FortnightlyTimesheet = True, 13, 6)
                                    ' ArrayPcs is the order in which pay columns are written for
                                    ' day K. A column is taken when any split has minutes in it
                                    ' that day or, by operator precedence, when its adjustment is
                                    ' positive and not yet used.
                                    Dim ArrayPcs As New List(Of Integer)

                                    For M As Integer = 0 To dTS.Count - 1
                                        For J1 As Integer = 0 To PayGroups.Columns.Count - 1
                                            If dTS(M).Days(K)(J1) <> 0 OrElse LocalAdjustment(J1) = False AndAlso ClonedsubmitTS.Rows(J).Adjustments(J1) > 0 Then
                                                If ArrayPcs.Contains(J1) = False Then
                                                    If (PayGroups.Columns(J1).IsOpt = True OrElse PayGroups.Columns(J1).MinHrs <> 0 OrElse PayGroups.Columns(J1).MaxHrs <> 0) Then
                                                        ' A break-like column (optional, or with minimum or
                                                        ' maximum hours) is inserted before the current last
                                                        ' entry rather than appended. With ArrayPcs = [0, 2]
                                                        ' and column 3 break-like, the result is [0, 3, 2].
                                                        ' Other columns are just appended.
                                                        If ArrayPcs.Count > 0 Then
                                                            'Insert the possible following column after any break column.
                                                            ArrayPcs.Insert(ArrayPcs.Count - 1, J1)
                                                        Else
                                                            'Just add it.
                                                            ArrayPcs.Add(J1)
                                                        End If
                                                    Else  'If its not a break, then just add it.
                                                        ArrayPcs.Add(J1)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    Next

                                    ' Hours are worked in whole units of 1/100 hour, or 1/10000
                                    ' hour when UsingXero(False) is true, so rounding is done on
                                    ' integers before dividing back.
                                    Dim HydraletPeriod As Integer = If(_comodMain.UsingXero(False), 10000, 100)

                                    ' BreakHours starts as the day's total in those units. Each
                                    ' column's rounded share is subtracted, and any remainder
                                    ' under 5 units is added to the entry being written in the
                                    ' last column. For example, a total of 475 gives 792 units;
                                    ' splits of 237 and 238 give 395 and 397, leaving 0.
                                    Dim BreakHours As Single = CSng(Math.Round(tsHours(K) * HydraletPeriod / 60, 0))
                                    For G As Integer = 0 To ArrayPcs.Count - 1
                                        Dim M As Integer = ArrayPcs(G)
                                        For L As Integer = 0 To dTS.Count - 1
                                            Dim arSingles(PayGroups.Columns.Count - 1) As Single
                                            ' arSingles is rebuilt for every split, and only index
                                            ' M is set. Each ExportStaffRows call therefore
                                            ' carries one column's value for one department or
                                            ' allowance on one day.
                                            Dim TotalHoursDayPC As Single = CSng(Math.Round(dTS(L).Days(K)(M) * HydraletPeriod / 60, 0))
                                            BreakHours = BreakHours - TotalHoursDayPC
                                            If BreakHours < 5 AndAlso G = ArrayPcs.Count - 1 Then
                                                TotalHoursDayPC = TotalHoursDayPC + BreakHours
                                                BreakHours = 0
                                            End If
                                            Dim HoursDayPC As Single = TotalHoursDayPC / HydraletPeriod

                                            Dim Adj As Single = ClonedsubmitTS.Rows(J).Adjustments(M)
                                            ' A positive or zero adjustment is added once per
                                            ' column, on the first entry written for it. A
                                            ' negative adjustment is taken from the hours: if it
                                            ' exceeds them, nothing is written and the hours are
                                            ' added back onto the stored adjustment. For example,
                                            ' -3 against 2 hours writes 0 and leaves -1; the next
                                            ' 4 hours then write 3 and clear the adjustment.
                                            If Adj >= 0 Then
                                                'If we add an adjustment then also set the local variable for the array LocalAdjustment
                                                'element so we know next time we are running through the array for the current employee's each pay day column to not get the adjustment.
                                                arSingles(M) += HoursDayPC + If(LocalAdjustment(M) = True, 0, Adj)
                                                LocalAdjustment(M) = True
                                            Else
                                                'We currently have an adjustment -ve value.
                                                If HoursDayPC + Adj < 0 Then
                                                    arSingles(M) += 0
                                                    ClonedsubmitTS.Rows(J).Adjustments(M) += HoursDayPC
                                                Else  'The adjustment is just simply added as normal.
                                                    arSingles(M) += HoursDayPC + Adj
                                                    ClonedsubmitTS.Rows(J).Adjustments(M) = 0
                                                End If
                                            End If

                                            Dim dept As String = dTS(L).Department
                                            Dim allowance As String = dTS(L).Allowance
                                            ' A blank department is filled with the default
                                            ' department, or else MYOBJobNumber, only for manual
                                            ' columns with default job costing on. Under
                                            ' DisableDefaultJobCosting, manual columns lose any
                                            ' department or allowance, so those lines carry no job
                                            ' costing.
                                            If dept = "" Then
                                                If PayGroups.Columns(M).IsManual Then
                                                    If GarvidexSettings.Custom.DisableDefaultJobCosting = False Then 'If we are not disabling default MYOB JOB/DEPT input line costing as some payroll codes don't need departmental costing.
                                                        dept = GetDefaultDepartment(stfAPI.Items(StfID), SiteName, _comodFiles.GarviDex)
                                                        If dept = "" Then dept = MYOBJobNumber
                                                    End If
                                                End If
                                            Else
                                                'We found a department; it is only kept for a manual column if the user is not disabling MYOB job/dept input line default costing.
                                                If PayGroups.Columns(M).IsManual AndAlso GarvidexSettings.Custom.DisableDefaultJobCosting = True Then
                                                    dept = "" 'MYOB user isn't asking for timesheet hours to be allocated to MYOB job/depts.
                                                End If
                                            End If
                                            If allowance <> "" Then
                                                If PayGroups.Columns(M).IsManual AndAlso GarvidexSettings.Custom.DisableDefaultJobCosting = True Then
                                                    allowance = ""  'MYOB user isn't asking for timesheet hours/quantity to be allocated to MYOB job/depts.
                                                End If
                                            End If

                                            ' ExportStaffRows writes the line and adds it to
                                            ' mPrint. A False result only flags that some shift
                                            ' needs reallocating, while a non-empty
                                            ' HasBaseHourlyName afterwards is a failure that rolls
                                            ' back the site.
                                            If Not ExportStaffRows(RunningParallel, GarvidexSettings, Mappings, JobSplitType, ClonedsubmitTS, PayGroups, _comodFiles.GarviDex,
                                                    payDetUse, DB, stfAPI.Items(StfID), ClonedsubmitTS.Columns, StartDate, MyOBRecordID, arSingles, dept, allowance, SiteName, SepPayrollForMainSite, PayGroupBatch,
                                                    HasBaseHourlyName, mPrint, ComparisonOnly, K, MYOBJobNumber, CreateUnreallocatedTimesheets, IsWeekly, dTS(L).ReallocatedFrom,
                                                    DeptsControlledCentrally, CentralDepts, RolesControlledCentrally, CentralRoles) Then outSomeShiftsNeedReallocation = True

                                            If HasBaseHourlyName <> "" Then
                                                DB.Rollback_Transaction_And_Finish_Current_Store(SiteName, FullSiteName)
                                                Return HasBaseHourlyName
                                            End If

                                        Next
                                    Next
                                Next

                            Else  'IF AllocTSToDay = TRUE THEN

                                ' Per-period mode writes one set of lines per split, with hours
                                ' rounded to 2 decimals (4 for E_PAYROLL_CSV) plus the unused
                                ' adjustment. For example, 95 minutes gives 1.58. Day index 0 is
                                ' passed.
                                For L As Integer = 0 To dTS.Count - 1
                                    Dim arSingles(PayGroups.Columns.Count - 1) As Single
                                    For M As Integer = 0 To PayGroups.Columns.Count - 1
                                        arSingles(M) = Math.Round(dTS(L).TotalMinutes(M) / 60, If(GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.E_PAYROLL_CSV, 4, 2)) + IIf(LocalAdjustment(M) = True, 0, ClonedsubmitTS.Rows(J).Adjustments(M))
                                        LocalAdjustment(M) = True
                                    Next

                                    Dim dept As String = dTS(L).Department
                                    Dim allowance As String = dTS(L).Allowance

                                    If Not ExportStaffRows(RunningParallel, GarvidexSettings, Mappings, JobSplitType, ClonedsubmitTS, PayGroups, _comodFiles.GarviDex,
                                            payDetUse, DB, stfAPI.Items(StfID), ClonedsubmitTS.Columns, StartDate, MyOBRecordID, arSingles, dept, allowance, SiteName, SepPayrollForMainSite, PayGroupBatch,
                                            HasBaseHourlyName, mPrint, ComparisonOnly, 0, MYOBJobNumber, CreateUnreallocatedTimesheets, IsWeekly, dTS(L).ReallocatedFrom,
                                            DeptsControlledCentrally, CentralDepts, RolesControlledCentrally, CentralRoles) Then outSomeShiftsNeedReallocation = True

                                    If HasBaseHourlyName <> "" Then
                                        DB.Rollback_Transaction_And_Finish_Current_Store(SiteName, FullSiteName)
                                        Return HasBaseHourlyName
                                    End If

                                Next

                            End If
                        End If
                    End If
                End If

                Processed += 1
                ChangeProgress = New delChangeProgress(AddressOf ReportProgress)
                ' If DB does not handle progress itself, the percentage of rows processed is
                ' shown. For example, 3 of 12 rows gives 25.
                If DB.UpdateProgressInternally(ChangeProgress, FullSiteName) = False Then ReportProgress(FullSiteName, CInt(Processed / RowTotal * 100))

            Next

        End If


        If IsFormatSupported(GarvidexSettings.PayrollFormat) = False Then
            ' Dummy -1 lines go to each screened employee, carrying TermStr, the job number and a
            ' header built from the time, the assembly name and the registration lines. They are
            ' skipped in comparison runs and when NoNegOneTS is set.
            If ComparisonOnly = False AndAlso NoNegOneTS = False Then

                For J As Integer = 0 To arStaffIDs.Count - 1

                    'Only insert the dummy "-1" timesheet line if the employee is normal payroll and is not terminated before the start of the current date processing week.
                    Dim stfItem As ObsaTo.Core.StaffListItem = stfAPI.Items(arStaffIDs(J))
                    If WasTerminatedBefore(stfAPI.Items(arStaffIDs(J)), StartDate) = False Then
                        If WillStartAfter(stfAPI.Items(arStaffIDs(J)), StartDate.AddDays(If(IsWeekly = True, 6, 13))) = False AndAlso stfItem.IsNonPayroll = False AndAlso stfItem.IsContractor = False Then
                            Dim MyOBRecordID As String = EmployeeInfo.GetRecordID(stfItem.Surname, stfItem.FirstName)
                            Dim SiteNumber As Integer = GarviDex.Sites.IndexOf(SiteName)

                            ' With fortnightly timesheets, a site not processed weekly (or not
                            ' found) and an employee paid weekly, a second dummy line dated
                            ' StartDate plus 7 days is written first, so each week of the
                            ' fortnight has one. That line leaves the job field empty.
                            If GarviDex.FortnightlyTimesheet = True Then
                                If SiteNumber = -1 OrElse GarviDex.Sites(SiteNumber).ProcessWeekly = False Then
                                    Dim pos As Integer = EmployeeInfo.IndexOf(stfItem.Surname, stfItem.FirstName)
                                    If pos <> -1 AndAlso EmployeeInfo(pos).PaidWeekly = True Then
                                        mPrint = mPrint & IIf(mPrint = "", "", StringTable.StringTable.GetMessageText(4824)) & stfItem.Surname & StringTable.StringTable.GetMessageText(12144) & stfItem.FirstName & StringTable.StringTable.GetMessageText(12144) & TermStr & StringTable.StringTable.GetMessageText(12144) & "" & StringTable.StringTable.GetMessageText(12144)
                                        mPrint = mPrint & StringTable.StringTable.GetMessageText(127730) & Format(Now, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(127756) & My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(127768) & ReplaceSeparators(_registrationLine1) & If(_registrationLine2 = "", "", StringTable.StringTable.GetMessageText(16830) & ReplaceSeparators(_registrationLine2)) & StringTable.StringTable.GetMessageText(16844)
                                        mPrint = mPrint & StringTable.StringTable.GetMessageText(12144) & Format(StartDate.AddDays(7), StringTable.StringTable.GetMessageText(127804)) & StringTable.StringTable.GetMessageText(130142)

                                        'Pass the value for a "-1" in the call to Write_Timesheet; this shows this is the first info line of the timesheet.
                                        If DB.Write_Timesheet(_registrationLine1, _registrationLine2, GarvidexSettings.PayrollFormat, Mappings, stfAPI.Items(arStaffIDs(J)), payDetUse, 0, 1, -1, MyOBRecordID, TermStr, StartDate.AddDays(7), -1,
                                        "", "", "", "", "", MYOBJobNumber, "", "", HasBaseHourlyName) = False Then
                                            DB.Rollback_Transaction_And_Finish_Current_Store(SiteName, FullSiteName)
                                            Return HasBaseHourlyName
                                        End If
                                    End If
                                End If
                            End If  'If GarviDex.FortnightlyTimesheet = True Then

                            mPrint = mPrint & IIf(mPrint = "", "", StringTable.StringTable.GetMessageText(4824)) & stfItem.Surname & StringTable.StringTable.GetMessageText(12144) & stfItem.FirstName & StringTable.StringTable.GetMessageText(12144) & TermStr & StringTable.StringTable.GetMessageText(12144) & MYOBJobNumber & StringTable.StringTable.GetMessageText(12144)
                            mPrint = mPrint & StringTable.StringTable.GetMessageText(127730) & Format(Now, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(127756) & My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(127768) & ReplaceSeparators(_registrationLine1) & If(_registrationLine2 = "", "", StringTable.StringTable.GetMessageText(16830) & ReplaceSeparators(_registrationLine2)) & StringTable.StringTable.GetMessageText(16844)
                            mPrint = mPrint & StringTable.StringTable.GetMessageText(12144) & Format(StartDate, StringTable.StringTable.GetMessageText(127804)) & StringTable.StringTable.GetMessageText(130142)

                            'Pass the value for a "-1" in the call to Write_Timesheet; this shows this is the first info line of the timesheet.
                            If DB.Write_Timesheet(_registrationLine1, _registrationLine2, GarvidexSettings.PayrollFormat, Mappings, stfAPI.Items(arStaffIDs(J)), payDetUse, 0, 1, -1, MyOBRecordID, TermStr, StartDate, -1,
                                            "", "", "", "", "", MYOBJobNumber, "", "", HasBaseHourlyName) = False Then
                                DB.Rollback_Transaction_And_Finish_Current_Store(SiteName, FullSiteName)
                                Return HasBaseHourlyName
                            End If
                        End If
                    End If
                Next

            End If

            'MYOB: Create the MYOB .txt file.
            If GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.MYOB OrElse GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.MYOB_TEXT_FILE Then My.Computer.FileSystem.WriteAllText(FileUseMainMYOBTXT, mPrint, False, Encoding.ASCII)

            ' Commit happens only in the export branch. A comparison run never began a
            ' transaction, and here it reaches commit without any write.
            If DB.Commit_Transaction(HasBaseHourlyName) = False Then
                DB.Rollback_Transaction_And_Finish_Current_Store(SiteName, FullSiteName)
                Return HasBaseHourlyName
            End If
        End If

        ' The store is closed with a success flag, and its failure message is returned. After this
        ' point no more payroll writes happen; the rest only adds rows to the report sections.
        If DB.Finish_Current_Store(SiteName, FullSiteName, RunningParallel, GarvidexSettings.PayrollFormat, Mappings, useSubmit, True, ComparisonOnly, Depts, Allows, HasBaseHourlyName) = False Then
            Return HasBaseHourlyName
        End If

        For J As Integer = 0 To arStaffIDs.Count - 1
            Dim stfItem As ObsaTo.Core.StaffListItem = stfAPI.Items(arStaffIDs(J))

            If WasTerminatedBefore(stfAPI.Items(arStaffIDs(J)), StartDate) = False Then
                If WillStartAfter(stfAPI.Items(arStaffIDs(J)), StartDate.AddDays(If(IsWeekly = True, 6, 13))) = False AndAlso stfItem.IsNonPayroll = False AndAlso stfItem.IsContractor = False Then
                    Dim pos As Integer = EmployeeInfo.IndexOf(stfItem.Surname, stfItem.FirstName)
                    If pos <> -1 Then
                        ' A correction row is added when dummy lines are on and the employee's
                        ' standard pay hours, formatted by a string-table pattern, differ from a
                        ' string-table value.
                        If NoNegOneTS = False AndAlso Format(EmployeeInfo(pos).StandardPayHours, StringTable.StringTable.GetMessageText(17134)) <> StringTable.StringTable.GetMessageText(130152) Then
                            Dim rDet As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                            rDet.Cells.AddText(stfItem.Surname)
                            rDet.Cells.AddText(stfItem.FirstName)
                            rDet.Cells.AddText(StringTable.StringTable.GetMessageText(130164))
                            _correctionsSection.Rows.Add(rDet)
                        End If

                        ' When rates were not updated, differences between payroll base pay and
                        ' the calculated rate (as at StartDate) are listed instead. Cloud runs
                        ' compare at 4 decimals, others at 3: 25.1201 and 25.1204 differ at 4
                        ' decimals but match at 3.
                        If CheckForDifferencesInsteadOfUpdatingRates = True OrElse DoNotUpdateHourlyRates = True Then
                            Dim BaseRateValue As Single = GetBaseHourlyRate(stfAPI.Items(arStaffIDs(J)), StartDate, payDetUse, _comodFiles.GarviDex, False, "")
                            If UsingMYOBCloud(RunningParallel) = True Then
                                If Math.Round(EmployeeInfo(pos).BasePay, 4) <> Math.Round(BaseRateValue, 4) Then
                                    Dim rDet As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                                    rDet.Cells.AddText(stfItem.Surname)
                                    rDet.Cells.AddText(stfItem.FirstName)
                                    rDet.Cells.AddText(StringTable.StringTable.GetMessageText(130240) & DB.App_Title & StringTable.StringTable.GetMessageText(130274) & CStr(EmployeeInfo(pos).BasePay) & StringTable.StringTable.GetMessageText(130288) & Format(BaseRateValue, StringTable.StringTable.GetMessageText(4932)))
                                    _correctionsSection.Rows.Add(rDet)
                                End If
                            Else
                                If Math.Round(EmployeeInfo(pos).BasePay, 3) <> Math.Round(BaseRateValue, 3) Then
                                    Dim rDet As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                                    rDet.Cells.AddText(stfItem.Surname)
                                    rDet.Cells.AddText(stfItem.FirstName)
                                    rDet.Cells.AddText(StringTable.StringTable.GetMessageText(130240) & DB.App_Title & StringTable.StringTable.GetMessageText(130274) & CStr(EmployeeInfo(pos).BasePay) & StringTable.StringTable.GetMessageText(130288) & Format(BaseRateValue, StringTable.StringTable.GetMessageText(4932)))
                                    _correctionsSection.Rows.Add(rDet)
                                End If
                            End If
                        End If
                    End If  'If pos <> -1 Then
                End If
            End If
        Next

        ' For comparison runs, each screened employee's expected dummy -1 entry is removed from
        ' _timeSheetInfo, and a detail row is added when it is not found. Fortnightly paid-weekly
        ' employees have a second removal tried, since two dummy lines would have been written.
        If ComparisonOnly = True Then
            If DoNotUpdateHourlyRates = False AndAlso NoNegOneTS = False Then
                For J As Integer = 0 To arStaffIDs.Count - 1
                    Dim stfItem As ObsaTo.Core.StaffListItem = stfAPI.Items(arStaffIDs(J))
                    If stfItem.IsContractor = False AndAlso stfItem.IsNonPayroll = False Then
                        If GarviDex.FortnightlyTimesheet = True Then
                            Dim pos As Integer = EmployeeInfo.IndexOf(stfItem.Surname, stfItem.FirstName)
                            If pos <> -1 AndAlso EmployeeInfo(pos).PaidWeekly = True AndAlso _timeSheetInfo.RemoveEntry(stfItem.Surname, stfItem.FirstName, TermStr, -1) = False Then
                                Dim rDet As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                                rDet.Cells.AddText(stfItem.Surname)
                                rDet.Cells.AddText(stfItem.FirstName)
                                rDet.Cells.AddText(TermStr)
                                rDet.Cells.AddText("")
                                rDet.Cells.AddText(CStr(-1))
                                _detailSection.Rows.Add(rDet)
                            End If
                        End If
                        If _timeSheetInfo.RemoveEntry(stfItem.Surname, stfItem.FirstName, TermStr, -1) = False Then
                            Dim rDet As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                            rDet.Cells.AddText(stfItem.Surname)
                            rDet.Cells.AddText(stfItem.FirstName)
                            rDet.Cells.AddText(TermStr)
                            rDet.Cells.AddText("")
                            rDet.Cells.AddText(CStr(-1))
                            _detailSection.Rows.Add(rDet)
                        End If
                    End If
                Next
            End If

            ' Whatever is still in _timeSheetInfo after the removals is listed with its category
            ' and units, leaving the fifth cell blank.
            For K As Integer = 0 To _timeSheetInfo.Count - 1
                Dim rDet As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                Dim TS As clDBTSInfo.Entry = _timeSheetInfo(K)
                rDet.Cells.AddText(TS.LastName)
                rDet.Cells.AddText(TS.FirstName)
                rDet.Cells.AddText(TS.PayrollCategory)
                rDet.Cells.AddText(CStr(TS.Units))
                rDet.Cells.AddText("")
                _detailSection.Rows.Add(rDet)
            Next
        End If

        Return ""
    End Function
End Class
End Namespace
