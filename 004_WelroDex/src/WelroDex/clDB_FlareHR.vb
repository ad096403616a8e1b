' Produces a comma-separated timesheet text file for the FlareHR payroll export, implementing the
' exporter interface where most members return fixed answers or do nothing. Initialise must run
' first: it keeps the form used for message boxes and sets Path, the output folder, either from
' the previous path or from a folder picker. Finish_Current_Store then walks each submitted
' timesheet row, day and column, calls GetTimesheetRow for each department worked that day, and
' writes the joined lines under a header to a file named from the company file and the start date.
' Write_Timesheet only checks that a staff member has an external payroll code.
Imports ObsaTo.Core.APIDepartments

Namespace WelroDex
Public Class clDB_FlareHR : Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Form passed to Initialise, kept as the owner of the overwrite and write-error message boxes
    ''' in Finish_Current_Store; it is Nothing until Initialise runs.
    ''' </summary>
    Dim sform As Form
    ''' <summary>
    ''' Output folder set by Initialise; Finish_Current_Store joins it to the file name with a
    ''' backslash.
    ''' </summary>
    Public Path As String

#Region " DB Functions "
    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "FlareHR"
        End Get
    End Property

    ''' <summary>
    ''' No database session is used, so the transaction calls succeed without doing anything and
    ''' leave outError untouched.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Returns False; this class opens no connection and writes its output to a file instead.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        ' Without a centralised payroll bureau there is one payroll, so the name used in the error
        ' message comes from the first site rather than the one passed in.
        If Not GarviDex.CentralisedPayrollBureau Then
            FullSiteName = GarviDex.Sites(0).FullSiteName
        End If

        Dim CompanyFile As String = ""
        ' Centralised bureaus look up the company file mapped to this site, and -1 means it has
        ' none; otherwise the first mapping is always used.
        Dim CompanyFileIndex As Integer = If(GarviDex.CentralisedPayrollBureau, Mappings.IndexOfCompanyFile(SiteName), 0)
        ' OrElse matters here: CompanyFiles is only indexed once the index is known not to be -1.
        If CompanyFileIndex = -1 OrElse Mappings.CompanyFiles(CompanyFileIndex).CompanyFile.Trim = "" Then
            outError = "The company file for the " & FullSiteName & " has not been set up in MYOB Mapping - unable to upload timesheets. Click on MYOB Mapping for this site on the Utilities menu to set the mapping."
            Return False
        Else
            CompanyFile = Mappings.CompanyFiles(CompanyFileIndex).CompanyFile.Trim

            ' The timesheet start date selects the pay group set in force and is also the base
            ' date that each day index J is added to.
            Dim GivenPaySplit As Date = useSubmit.TimeSheetStartDate
            Dim PayGroupsUse As clGroups.clPayGroup = Groups.GetPayGroupAt(GivenPaySplit)

            '---- Now write the timesheet----
            Dim PayGroupBatch As String = Nothing

            ' A site name not in the list falls back to the first site, so its separate-payroll
            ' and batch settings are still read from a real entry.
            Dim SiteNumber As Integer = GarviDex.Sites.IndexOf(SiteName)
            If SiteNumber = -1 Then
                SiteNumber = 0
            End If
            Dim SeparatePayrollForMainSite As String = GarviDex.Sites(SiteNumber).SeparatePayrollForMainSite
            ' PayGroupBatch stays Nothing unless both batch flags are on; GetTimesheetRow uses it
            ' as the key into CustomisedAwardBatches and passes it to GetDBMapping.
            If GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then
                PayGroupBatch = GarviDex.Sites(SiteNumber).PayGroupBatch
            End If

            Dim StringToPrint As String = ""

            ' Header line written once at the top of the file, before any staff lines.
            StringToPrint = "The date,description,rate,hours,last name,first name" & vbNewLine

            Dim StrTxt As String = ""
            Dim I As Integer
            For I = 0 To useSubmit.Rows.Count - 1

                ' Rows whose staff code is not found, or whose staff member is hidden from
                ' timesheets, are skipped entirely.
                Dim StaffIndex As Integer = useSubmit.Staff.IndexOf(useSubmit.Rows(I).StaffCode, True)
                If StaffIndex = -1 OrElse useSubmit.Staff(StaffIndex).DoNotShowOnTimesheet Then
                    Continue For
                End If
                Dim PayGroup As clGroups.clGroup = GetPayGroup(useSubmit.Staff, useSubmit.Staff(StaffIndex).Code, PayGroupsUse)
                Dim ShowOnReports As Boolean = True
                ' Staff with no pay group produce no lines, since GetTimesheetRow needs the
                ' group's name for the payroll mapping.
                If PayGroup IsNot Nothing Then
                    ' A group marked not-to-payroll shows only when its ShowOnPayrollReports flag
                    ' is set; all other groups show by default.
                    If PayGroup.NotToPayroll Then
                        ShowOnReports = PayGroup.ShowOnPayrollReports
                    End If

                    ' Terminated staff are kept only if their termination date is on or after the
                    ' timesheet start, so someone leaving partway through the period still has
                    ' their days exported.
                    ShowOnReports = ShowOnReports And (Not useSubmit.Staff(StaffIndex).TermDateSet OrElse useSubmit.Staff(StaffIndex).TermDate >= useSubmit.TimeSheetStartDate)

                    ' Rows whose split minutes and adjustments net to zero produce no lines.
                    If ShowOnReports AndAlso useSubmit.Rows(I).GetSplitColumnMinutesAndAdjustments(useSubmit.Columns) <> 0 Then


                        For J As Integer = 0 To useSubmit.Rows(I).Days.Count - 1
                            If useSubmit.Rows(I).Days(J).PaidSplits.Count > 0 Then
                                ' Day J is J days after the start date, e.g. J = 2 with a Monday
                                ' start gives the Wednesday.
                                Dim WhatDate As Date = GivenPaySplit.AddDays(J)


                                ' Distinct departments of the day's paid splits, in first-seen
                                ' order; each one becomes its own line per column so hours are
                                ' reported per department.
                                Dim DayDepartments As New List(Of String)
                                For K = 0 To useSubmit.Rows(I).Days(J).PaidSplits.Count - 1
                                    Dim CurrentDepartment As String = useSubmit.Rows(I).Days(J).PaidSplits(K).Department
                                    If Not DayDepartments.Contains(CurrentDepartment) Then
                                        DayDepartments.Add(CurrentDepartment)
                                    End If
                                Next

                                For K As Integer = 0 To useSubmit.Columns.Count - 1
                                    If useSubmit.Columns(K).DoNotFeedToPayroll Then
                                        Continue For 'Don't use this column.
                                    End If

                                    Dim Text = ""
                                    ' These hours are read with an empty department and only
                                    ' decide whether a line break goes before this column's
                                    ' output; the exported hours come from GetTimesheetRow.
                                    Dim Hours As Single = useSubmit.Rows(I).Days(J).GetSplitColumnMinutes(K, "") / 60
                                    If Hours > 0 AndAlso StrTxt <> "" Then
                                        StrTxt += vbCrLf
                                    End If
                                    If DayDepartments.Count = 0 Then
                                        StrTxt += GetTimesheetRow(useSubmit, RunningParallel, Mappings, I, J, K, "", StaffIndex, PayGroup, SiteName, PayGroupBatch, SeparatePayrollForMainSite, Departments, WhatDate, PayGroupsUse)
                                    Else
                                        ' One line per department; Text joins them with line
                                        ' breaks, and departments whose row is empty (zero hours)
                                        ' add nothing.
                                        For L = 0 To DayDepartments.Count - 1
                                            Dim Row As String = GetTimesheetRow(useSubmit, RunningParallel, Mappings, I, J, K, DayDepartments(L), StaffIndex, PayGroup, SiteName, PayGroupBatch, SeparatePayrollForMainSite, Departments, WhatDate, PayGroupsUse)
                                            If Text <> "" AndAlso Row <> "" Then Text += vbCrLf
                                            Text += Row
                                        Next
                                        StrTxt += Text
                                    End If
                                Next
                            End If
                        Next
                    End If

                End If
            Next
            ' All staff lines follow the header in one string, written in a single call below.
            StringToPrint += StrTxt

            ' File name is the company file, an underscore and the start date as day, month and
            ' two-digit year, so rerunning the same period for the same company file targets the
            ' same file.
            Dim FileToWrite As String = Path & "\" & CompanyFile & "_" & Format(useSubmit.TimeSheetStartDate, "ddMMyy") & ".txt"
            If My.Computer.FileSystem.FileExists(FileToWrite) Then
                ' The default button is Cancel, so pressing Enter keeps the existing file;
                ' cancelling returns False without writing anything.
                If MessageDialogs.MessageBoxCompat.ShowMessage(sform, "File " & FileToWrite & " already exists - overwrite?", vbExclamation + vbOKCancel + vbDefaultButton2, Nothing) = DialogResult.Cancel Then
                    Return False
                End If
            End If
            Try
                ' False overwrites rather than appends; ASCII encoding replaces any non-ASCII
                ' character, such as an accented name, with a question mark.
                My.Computer.FileSystem.WriteAllText(FileToWrite, StringToPrint, False, System.Text.Encoding.ASCII)
            Catch ex As Exception
                ' The write error is shown to the user here rather than returned through outError,
                ' which this method leaves unset on this path.
                MessageDialogs.MessageBoxCompat.ShowMessage(sform, "Unable to write output file - error = " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                Return False
            End Try

            Return True

        End If

    End Function

    ''' <summary>
    ''' Builds one CSV line for the staff member at StaffIndex, row I, day J, column K and
    ''' department Dept, or an empty string when that combination has no minutes. Fields are the
    ''' external payroll code, full name, the work date twice as dd/MM/yyyy, the mapped payroll
    ''' code, hours, hourly rate, wage and the department's job code.
    ''' </summary>
    Private Function GetTimesheetRow(useSubmit As clSubmitted, RunningParallel As Boolean, Mappings As clGlobalSettings.MyobSettings, I As Integer, J As Integer, K As Integer, Dept As String, StaffIndex As Integer, PayGroup As clGroups.clGroup, SiteName As String, PayGroupBatch As String, SeparatePayrollForMainSite As String, Departments As clDepartments, WorkDate As Date, PayGroups As clGroups.clPayGroup) As String

        Dim Text = ""
        Dim Hours As Single = useSubmit.Rows(I).Days(J).GetSplitColumnMinutes(K, Dept) / 60
        ' Returning early here also keeps the rate calculation below from dividing the wage by
        ' zero hours.
        If Hours = 0 Then
            Return Text
        End If
        ' The award that prices the wage comes from the timesheet or the server, using the batch's
        ' customised award.
        Dim CustomisedAward As ObsaTo.Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(useSubmit, CustomisedAwardBatches.Items(PayGroupBatch).CustomisedAward)

        Dim Wage As Single = useSubmit.Rows(I).Days(J).GetDepartmentColumnWage(Dept, K, False, useSubmit.Columns, CustomisedAward)

        Dim MainSite As Boolean = False
        Dim PayrollCode As String = ""
        ' The column's name or alias is mapped to a payroll code for this staff member, pay group
        ' and site; the result is trimmed before it goes into the line.
        PayrollCode = GetDBMapping(PayGroups, RunningParallel, PayGroupBatch, SiteName, SeparatePayrollForMainSite, useSubmit.Staff(StaffIndex), Mappings, PayGroup.Name, useSubmit.Columns(K).NameOrAlias, MainSite).Trim()

        ' Departments are only looked up when they are in use; -1 leaves the job field blank.
        Dim DepartmentIndex As Integer = If(Depts.Use, Departments.IndexOf(Dept), -1)

        ' Rate is wage over hours rounded to four places: 450 minutes is 7.5 hours, and a wage of
        ' 180 gives 180 / 7.5 = 24. The last field is the parallel job code when RunningParallel
        ' is set, otherwise the normal one, and is blank if that code is empty or the department
        ' is unknown.
        Text = Text & useSubmit.Staff(StaffIndex).ExternalPayrollCode & "," & useSubmit.Staff(StaffIndex).FullName(False, False, False, False) & "," & WorkDate.Date.ToString("dd/MM/yyyy") & "," & WorkDate.Date.ToString("dd/MM/yyyy") & "," & PayrollCode & "," & Hours & "," & Math.Round(Wage / Hours, 4) & "," & Wage & "," & If(DepartmentIndex <> -1 AndAlso If(RunningParallel, Departments.Items(DepartmentIndex).ParallelMYOBJob, Departments.Items(DepartmentIndex).MYOBJob) <> "", If(RunningParallel, Departments.Items(DepartmentIndex).ParallelMYOBJob, Departments.Items(DepartmentIndex).MYOBJob), "")

        Return Text


    End Function

    ''' <summary>
    ''' Keeps the form for later dialogs and picks the output folder. An existing previous path is
    ''' reused without asking; otherwise a folder picker opens and both inoutPreviousPath and Path
    ''' get the chosen folder. Cancelling returns False and leaves Path unchanged.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        sform = Form

        If inoutPreviousPath = "" OrElse Not My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
            Dim MyFolderBrowserDialog = New FolderBrowserDialog
            MyFolderBrowserDialog.Description = "Select Location for Export Files"
            ' Any exception from presetting the picker's folder is swallowed so the dialog still
            ' opens.
            Try
                '---- Set the output folder ----
                MyFolderBrowserDialog.SelectedPath = inoutPreviousPath
            Catch
            End Try
            If MyFolderBrowserDialog.ShowDialog = DialogResult.OK Then
                inoutPreviousPath = MyFolderBrowserDialog.SelectedPath
                Path = MyFolderBrowserDialog.SelectedPath
                Return True
            Else
                Return False
            End If
        Else
            Path = inoutPreviousPath
            Return True
        End If

    End Function

    ''' <summary>
    ''' The reader methods return True with their out parameters untouched; no data is read from
    ''' FlareHR.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    End Sub

    ''' <summary>
    ''' Nothing is opened per store; all output is produced in Finish_Current_Store.
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        '---- Now start it ----
        Return True
    End Function

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' Writes nothing; it only rejects a staff member whose external payroll code is blank after
    ''' trimming, because that code is the first field of every exported line.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, timesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "No external payroll code provided for " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " - unable to upload timesheets"
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Department codes are labelled as external job numbers, and mapping departments to codes is
    ''' turned off.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return "External Job Number"
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Timesheet columns are labelled as hour types, may be mapped per staff member, and take
    ''' free-text codes.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "Hour Type"
    End Function

    ''' <summary>
    ''' The button text depends on whether the export covers only part of a period.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "BridaTo Export"
        Else
            Return "FlareHR Templates"
        End If
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Timesheets"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' Returns True without filling either out list, since column codes are free text here.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Accrual refresh is not supported and always reports failure.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' False: this exporter does not report its own progress, leaving that to the caller.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

#End Region

End Class
End Namespace
