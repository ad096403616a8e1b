' Builds a tilde-delimited Preceda payroll text file from timesheet entries that the payroll
' exporter passes in through the IAppInfo members. Initialise fixes the output path and period end
' date. Write_Timesheet then files each entry under an employee in the current PayrollBatch.
' Finish_Current_Store turns that batch into a header line plus one line per pay item, appends it
' to StrOzzieCSV and starts a fresh batch for the next store. Finalise writes all accumulated text
' to Path in one go. Most other interface members return fixed answers or succeed without doing
' any work.
Imports ObsaTo.Core
Imports C1.C1Report
Imports System.IO
Imports WelroDex.clGlobalSettings
Imports WelroDex.clGroups

Namespace WelroDex
Public Class clDB_Preceda
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Form saved by Initialise so that Finalise can show a write failure message over it.
    ''' </summary>
    Private Parent As System.Windows.Forms.Form
    ''' <summary>
    ''' Batch for the store being processed; Finish_Current_Store replaces it with a new empty one
    ''' once its text has been appended.
    ''' </summary>
    Private Preceda As PayrollBatch
    ''' <summary>
    ''' Output for every finished store, with each store's block separated from the next by a line
    ''' break; Finalise writes it to disk.
    ''' </summary>
    Private StrOzzieCSV As String
    ''' <summary>
    ''' Full file path written by Finalise, set in Initialise as the previous path with "\Preceda"
    ''' appended.
    ''' </summary>
    Public Path As String

#Region "Initialisation "

    Public Sub New() 'Sets Variables
        Preceda = New PayrollBatch
    End Sub

    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, _
                               ByVal Mappings As MyobSettings, _
                               ByRef inoutPreviousPath As String, _
                               ByVal PeriodEndDate As Date) As Boolean _
                               Implements PayrollExporter.IAppInfo.Initialise

        'PreviousPath is set to nothing in method RS_expbut_Click before every call for API Connect/DirectConnect.
        'So for all other payrolls inoutPreviousPath remains unchanged

        Parent = Form
        ' The period end date supplies the header dates that BuildOutput writes.
        Preceda.PeriodEndDate = PeriodEndDate
        ' For example, a previous path of "C:\Out" gives "C:\Out\Preceda", which is used as the
        ' file name itself.
        Path = inoutPreviousPath + "\Preceda"

        Return True

    End Function

    ''' <summary>
    ''' Returning False tells the exporter that this payroll is written to a file rather than
    ''' through a live connection.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Succeeds without reading anything, so outResult keeps whatever value the caller passed in.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), _
                              ByVal RunningParallel As Boolean, _
                              ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        ' Returns True without filling outResult, which leaves the caller's list as it was.
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), _
                   ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                   ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, 
                                       ByVal PayrollFormat As modEnums.enmPayrollFormat, 
                                       ByVal Mappings As MyobSettings, 
                                       ByRef outResult As clDBEmpInfo, 
                                       ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        ' Staff details are not read from this payroll, so the method reports success and leaves
        ' outResult unchanged.
        Return True
    End Function

    ''' <summary>
    ''' No transaction is needed because output only builds up in memory until Finalise writes it.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, 
                                       ByVal PayrollFormat As modEnums.enmPayrollFormat, 
                                       ByVal Mappings As MyobSettings, 
                                       ByVal HoursInPayPeriod As Single, 
                                       ByVal Rate As Single, 
                                       ByVal SalaryItems As List(Of String), 
                                       ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record



        ' Staff records are not exported to Preceda, so nothing is written and the call counts as
        ' a success.
        Return True

    End Function

    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, 
                                    ByVal RegisteredStore As String, 
                                    ByVal PayrollFormat As modEnums.enmPayrollFormat, 
                                    ByVal Mappings As MyobSettings, 
                                    ByVal StaffEnt As ObsaTo.Core.StaffListItem, 
                                    ByVal payDetUse As ObsaTo.Core.PayDetails, 
                                    ByVal Rate As Single, 
                                    ByVal Multiplier As Single, 
                                    ByVal FixedRate As Single, 
                                    ByVal EmpRecID As String, 
                                    ByVal PayrollCategory As String, 
                                    ByVal timesheetDate As Date, 
                                    ByVal Hours As Single, 
                                    ByVal ColumnNameOrAlias As String, 
                                    ByVal ColumnName As String, 
                                    ByVal PayrollCodeFromBackEnd As String, 
                                    ByVal Department As String, 
                                    ByVal Allowance As String, 
                                    ByVal Job1 As String, 
                                    ByVal Job2 As String, 
                                    ByVal ReallocatedFrom As String, 
                                    ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        '### WRITE TIMESHEETS TO MEMORY STORE ###

        'ACTUAL CODE BEING USED FOR PAYCODE MAPPING
        'WHICH IS ACTUALLY THE COLUMN HEADING FOR TS GRID

        Dim PayCodeUse As String = PayrollCategory
        ' Set below but never read afterwards, so output depends only on the pay code prefix.
        Dim IsNumericCode As Boolean

        Dim CurrentEmp As Integer
        ' An employee is identified by the staff code together with the external payroll code. The
        ' external code is stored as Department and later printed as the six-digit Code field, so
        ' one staff code with two external codes becomes two employee records.
        CurrentEmp = Preceda.FindOrAddEmployee(StaffEnt.Code, StaffEnt.ExternalPayrollCode)

        If StaffEnt.ExternalPayrollCode.Trim = "" Then
        End If

        IsNumericCode = True
        Try
            ' Format is used only to make CInt throw when the code is not an integer, and the
            ' result is discarded.
            Format(CInt(StaffEnt.ExternalPayrollCode), "0")
        Catch ex As Exception
            IsNumericCode = False
        End Try

        ' The prefix picks the output layout, and the remaining text becomes the pay category. For
        ' example, "B-07" is added as category "07" with source "B-".
        If PayCodeUse.StartsWith("B-") Then
            ' Lines with a "B-" or "T-" source are later merged with earlier lines that have the
            ' same category and source, adding their hours together.
            Preceda.Employees(CurrentEmp).AddHours(PayCodeUse.Substring(2), ColumnName, Hours, timesheetDate, "B-", Job1)
        Else If PayCodeUse.StartsWith("T-") Then
            Preceda.Employees(CurrentEmp).AddHours(PayCodeUse.Substring(2), ColumnName, Hours, timesheetDate, "T-", Job1)
        Else If PayCodeUse.StartsWith("$") Then
            ' The "$" prefix is one character long, so only one character is removed, and "$"
            ' lines are never merged with each other.
            Preceda.Employees(CurrentEmp).AddHours(PayCodeUse.Substring(1), ColumnName, Hours, timesheetDate, "$", Job1)
            Return True
        Else If PayCodeUse.StartsWith("X-") Then
            ' "X-" lines are also kept separate and are written with their date fields in
            ' BuildSummary.
            Preceda.Employees(CurrentEmp).AddHours(PayCodeUse.Substring(2), ColumnName, Hours, timesheetDate, "X-", Job1)
        Else
            ' With no known prefix the whole category is kept and the source is an empty string,
            ' so these entries still merge by category.
            Preceda.Employees(CurrentEmp).AddHours(PayCodeUse, ColumnName, Hours, timesheetDate, "", Job1)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs once after every store is finished and overwrites any existing file at Path with
    ''' everything gathered in StrOzzieCSV.
    ''' </summary>
    Public Sub Finalise(ByVal Mappings As MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

        ' ASCII encoding turns any character outside that range into "?" in the file.
        Try

            'WRITE TO FILE
            My.Computer.FileSystem.WriteAllText(Path, StrOzzieCSV, False, System.Text.Encoding.ASCII)

        Catch ex As Exception
            ' A failed write is only reported to the user; the method returns normally, so the
            ' caller gets no error signal.
            MessageDialogs.MessageBoxCompat.ShowMessage(Parent, "Problem with file write for " + ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub

        End Try

    End Sub

#End Region

#Region "Base Rate Extraction Methods "

    ''' <summary>
    ''' Does nothing, so the current batch and the text gathered so far stay as they are.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

#End Region

#Region "Store Specific Methods "

    ''' <summary>
    ''' Stores need no setup here; entries build up in the batch created by the constructor or by
    ''' the previous Finish_Current_Store.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String,
                                     ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                     ByVal Mappings As MyobSettings, 
                                     ByVal payUse As clPayGroup,
                                     ByVal FileName As String, 
                                     ByVal UserID As String, 
                                     ByVal Password As String, 
                                     ByVal IsWeekly As Boolean, 
                                     ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

        'Not displayed, but BridaTo tracks information in separate stores if CentralisedPayrollBureau = false  


        'TSs transferred
        Return True

    End Function

    Public Function Finish_Current_Store(ByVal SiteName As String,
                                         ByVal FullSiteName As String,
                                         ByVal RunningParallel As Boolean,
                                         ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                         ByVal Mappings As MyobSettings, 
                                         ByVal useSubmit As clSubmitted, 
                                         ByVal Success As Boolean, 
                                         ByVal ComparisonOnly As Boolean, 
                                         ByVal Departments As clDepartments, 
                                         ByVal Allowances As APIDictionaryList(Of String, Allowance), 
                                         ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store


        'Even if the Store has been successfully completed this procedure is run to record information and clean the code. TSs transferred.
        'Note that if Success = True then the ComparisonOnly flag is implicitly false
        'bool bType in clGlobal.WriteRSSubmitInfo just records flag as submitted
        If NOT _comodFiles.GarviDex.CentralisedPayrollBureau Then
            ' Without a centralised bureau, every error message names the first configured site
            ' rather than the store that was passed in.
            FullSiteName = _comodFiles.GarviDex.Sites(0).FullSiteName
        End If

        'Preceda does not track which employees work which days of the week

        Dim CompanyFileIndex As Integer = 0 'Index is 0 if not CentralisedPayrollBureau
        ' Only a centralised bureau looks up a company file for each store; otherwise the first
        ' company file entry is used.
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then CompanyFileIndex = Mappings.IndexOfCompanyFile(SiteName)

        ' Returns an error when the lookup finds no match (-1) or the company file setting is
        ' blank. In that case the batch keeps its entries and its text is not appended.
        If CompanyFileIndex = -1 OrElse Mappings.CompanyFiles(CompanyFileIndex).CompanyFile.Trim = "" Then
            outError = "MYOB Company File setting not found for Store " + FullSiteName + " in Global Settings."
            Return False
        Else

            ' The company file becomes the four-character field in the header, and the job number
            ' is added to every item line.
            Preceda.Company_File = Mappings.CompanyFiles(CompanyFileIndex).CompanyFile.Trim
            Preceda.JobNumber = Mappings.CompanyFiles(CompanyFileIndex).JobNumber.Trim

            For I As Integer = 0 To useSubmit.PayGroups.Roles.Count - 1
                ' Each leave role name is added only once, even if several pay groups list it.
                If useSubmit.PayGroups.Roles(I).IsLeave AndAlso Not Preceda.LeaveRoles.Contains(useSubmit.PayGroups.Roles(I).Name) Then Preceda.LeaveRoles.Add(useSubmit.PayGroups.Roles(I).Name)
            Next

            ' Adds a line break only when earlier stores have produced text, so the first store's
            ' block starts at the top of the file. In VB, a string compared with Nothing treats
            ' Nothing as empty.
            If StrOzzieCSV <> Nothing AndAlso StrOzzieCSV.Trim <> "" Then StrOzzieCSV &= vbCrLf

            StrOzzieCSV &= Preceda.BuildOutput()

            ' Starting a fresh batch stops one store's employees from appearing in the next
            ' store's block; the new batch keeps none of the previous settings.
            Preceda = New PayrollBatch

            Return True

        End If

    End Function

#End Region

#Region "Methods Specific to Preceda"

    Public ReadOnly Property App_Title() As String
        Get
            ' Gives the file name of the calling assembly without its extension;
            ' IAppInfo_App_Title passes this value on to the interface.
            Return System.IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetCallingAssembly.Location)
        End Get
    End Property

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        ' Label the exporter uses for this output type.
        Return "Preceda File"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, 
                                            ByVal PayrollFormat As modEnums.enmPayrollFormat, 
                                            ByVal StartDate As Date, 
                                            ByRef outResult As clDBTSInfo, 
                                            ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

        Return True

    End Function

    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        ' Setting the flag to True lets departments be mapped to cost centre codes.
        outAllowMappingDepartmentsToCodes = True
        Return "Cost Centre"
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, 
                                                   ByVal PayrollFormat As modEnums.enmPayrollFormat, 
                                                   ByVal Mappings As MyobSettings, 
                                                   ByVal UserID As String, 
                                                   ByVal Password As String, 
                                                   ByVal SiteName As String, 
                                                   ByRef outPayCats As List(Of Xero.modXero.clsPayCat), 
                                                   ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, 
                                         ByRef FreeText As Boolean, 
                                         ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        ' All three ByRef flags are set by the call; column codes are free text and can be mapped
        ' for each staff member.
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "Codes"
        Return "\Pay\"
    End Function

    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        ' Both branches return the same text, so ForPartPeriod makes no difference.
        If ForPartPeriod Then
            Return BridaToTitle() + " - \Pay\"
        Else
            Return BridaToTitle() + " - \Pay\"
        End If
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        ' An empty title, with FreeText left unchanged.
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, 
                                        ByVal PayrollFormat As modEnums.enmPayrollFormat, 
                                        ByVal Mappings As MyobSettings, 
                                        ByVal SiteName As String, 
                                        ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        ' Returning False leaves progress updates to the caller.
        Return False
    End Function
#End Region

#Region "Classes Specific to Preceda"
    ''' <summary>
    ''' In-memory collection of one store's employees and pay lines, turned into text by
    ''' BuildOutput.
    ''' </summary>
    Private Class PayrollBatch

        Public Company_File As String
        Public JobNumber As String
        ''' <summary>
        ''' Filled by Finish_Current_Store from the pay group roles marked as leave, and passed on
        ''' to every BuildSummary call.
        ''' </summary>
        Public LeaveRoles As New List(Of String) 'Take all leaves not just ARL
        ''' <summary>
        ''' Employees are added only by FindOrAddEmployee, so only staff who received timesheet
        ''' entries appear.
        ''' </summary>
        Public Employees As New List(Of EmployeeRecord)
        'Note: Only employees to be paid are included in the list
        Public PeriodEndDate As Date

        ''' <summary>
        ''' A linear search that matches on both code and external code. It returns the index of the
        ''' match, or appends a new record and returns Count - 1, so the index always refers to a
        ''' valid entry.
        ''' </summary>
        Public Function FindOrAddEmployee(ByVal Code As String, ByVal ExternalCode As String) As Integer

            For I As Integer = 0 To Employees.Count - 1
                If Employees(I).EmployeeCode = Code AndAlso Employees(I).Department = ExternalCode Then Return I
            Next

            Dim NewEmployee As New EmployeeRecord
            NewEmployee.EmployeeCode = Code
            NewEmployee.Department = ExternalCode
            Employees.Add(NewEmployee)

            Return Employees.Count - 1

        End Function

#Region "CSV Creation "

        Public Function BuildOutput() As String

            ' Header record: "H", then the period end date, the company file padded with spaces on
            ' the left and cut to its first four characters (for example "12" gives "  12" and
            ' "ABCDE" gives "ABCD"), then "F" or "W" from the fortnightly setting. The last field
            ' is the end date written three times with no separators, all separated by tildes and
            ' quoted.
            Dim CSV As String = "H~""" + PeriodEndDate.ToString("dd/MM/yyyy") + """~""" + Left(Company_File.PadLeft(4, " "c), 4) + If(_comodFiles.GarviDex.FortnightlyTimesheet, """~""F", """~""W") + """~""" + PeriodEndDate.ToString("dd/MM/yyyy") + PeriodEndDate.ToString("dd/MM/yyyy") + PeriodEndDate.ToString("dd/MM/yyyy") + """"

            ' The header always ends with a line break, so a batch with no employees gives only
            ' the header and that break.
            CSV &= vbCrLf

            For I As Integer = 0 To Employees.Count - 1
                CSV &= Employees(I).BuildSummary(JobNumber, LeaveRoles)
                ' Puts line breaks between employee blocks but not after the last one, so
                ' Finish_Current_Store controls the break between stores.
                If I <> Employees.Count - 1 Then CSV = CSV + vbCrLf
            Next

            Return CSV

        End Function

#End Region

        ''' <summary>
        ''' One employee in the batch, holding pay items in EarningGroups. LeaveGroups and
        ''' OverrideGroups are created but not filled by AddHours.
        ''' </summary>
        Public Class EmployeeRecord

            Public EmployeeCode As String
            Public Department As String
            Public EarningGroups As List(Of EarningGroup)
            Public LeaveGroups As List(Of EarningGroup)
            Public OverrideGroups As List(Of EarningGroup)
            'There is no need to identify C, V, S, K and K1 employees separately

            Public Sub New()
                EarningGroups = New List(Of EarningGroup)
                LeaveGroups = New List(Of EarningGroup)
                OverrideGroups = New List(Of EarningGroup)
            End Sub

            ''' <summary>
            ''' Adds the hours to an existing line when the description and source match and the
            ''' source is neither "$" nor "X-". For example, "07"/"B-" with 3 hours and then 2 hours
            ''' gives one line of 5 hours that keeps the first entry's date, column and job. Any
            ''' other entry gets a new group with a single line.
            ''' </summary>
            Public Sub AddHours(ByVal PayCategory As String, ByVal ColumnName As String, ByVal Hours As Single, ByVal SomeDate As Date, ByVal Source As String, ByVal Job1 As String)

                Dim Found As Boolean = False

                For I As Integer = 0 To EarningGroups.Count - 1
                    For J As Integer = 0 To EarningGroups(I).Lines.Count - 1
                        ' Each group holds only one line and matching keys are always merged, so
                        ' at most one line can match. Exit For leaves only the inner loop, and the
                        ' outer loop goes on harmlessly.
                        If PayCategory = EarningGroups(I).Lines(J).Description AndAlso Source = EarningGroups(I).Lines(J).PayType AndAlso EarningGroups(I).Lines(J).PayType <> "$" AndAlso EarningGroups(I).Lines(J).PayType <> "X-" Then
                            EarningGroups(I).Lines(J).Hours += Hours
                            Found = True
                            Exit For
                        End If
                    Next
                Next

                If Not Found Then
                    EarningGroups.Add(New EarningGroup(ColumnName, PayCategory, Hours, SomeDate, Source, Job1))
                End If

                'USE FOR ADDING OR MODIFYING ONE-LINE EMPLOYEE INFORMATION THAT IS NOT COMBINED
            End Sub

            ''' <summary>
            ''' Writes one line per pay item, each starting with a tab, then "~" and the quoted
            ''' six-digit Code, then the quoted two-character factor followed directly by the amount
            ''' times 100, then the job number and job. Items are separated by line breaks with none
            ''' after the last, and an employee with no items gives an empty string.
            ''' </summary>
            Public Function BuildSummary(ByVal JobNumber As String, ByVal LeaveRoles As List(Of String)) As String

                Dim CSV As String = ""

                If EarningGroups.Count > 0 Then
                    For I As Integer = 0 To EarningGroups.Count - 1
                        For J As Integer = 0 To EarningGroups(I).Lines.Count - 1
                            If EarningGroups(I).Lines(J).PayType = "$" Then
                                ' "$" lines also carry two quoted copies of the entry date, both
                                ' formatted as Effective_From. The date and job come from the
                                ' group's first line, which is the only line the group has.
                                CSV &= vbTab + "~""" + FormatField("Code", Department) + """~""" + FormatField("Time_Factor", EarningGroups(I).Lines(J).Description) + FormatField("D_Amount", CStr(EarningGroups(I).Lines(J).Hours)) + "~""" + FormatField("Effective_From", CStr(EarningGroups(I).Lines(0).Date.Date)) + """~""" + FormatField("Effective_From", CStr(EarningGroups(I).Lines(0).Date.Date)) + """~~~" + FormatField("Job_Number", JobNumber) + "~" + FormatField("Job", EarningGroups(I).Lines(0).Job)
                            ElseIf EarningGroups(I).Lines(J).PayType = "X-" Then
                                ' Same layout as the "$" line except for an extra "~" before the
                                ' dates, which moves them one field to the right.
                                CSV &= vbTab + "~""" + FormatField("Code", Department) + """~""" + FormatField("Time_Factor", EarningGroups(I).Lines(J).Description) + FormatField("D_Amount", CStr(EarningGroups(I).Lines(J).Hours)) + "~~""" + FormatField("Effective_From", CStr(EarningGroups(I).Lines(0).Date.Date)) + """~""" + FormatField("Effective_From", CStr(EarningGroups(I).Lines(0).Date.Date)) + """~~~" + FormatField("Job_Number", JobNumber) + "~" + FormatField("Job", EarningGroups(I).Lines(0).Job)
                            ElseIf EarningGroups(I).Lines(J).PayType = "B-" OrElse EarningGroups(I).Lines(J).PayType = "T-" Then
                                ' "B-" and "T-" lines leave out the dates; this text is identical
                                ' to the fallback branch below.
                                CSV &= vbTab + "~""" + FormatField("Code", Department) + """~""" + FormatField("Time_Factor", EarningGroups(I).Lines(J).Description) + FormatField("D_Amount", CStr(EarningGroups(I).Lines(J).Hours)) + "~~" + FormatField("Job_Number", JobNumber) + "~" + FormatField("Job", EarningGroups(I).Lines(0).Job)
                            Else
                                CSV &= vbTab + "~""" + FormatField("Code", Department) + """~""" + FormatField("Time_Factor", EarningGroups(I).Lines(J).Description) + FormatField("D_Amount", CStr(EarningGroups(I).Lines(J).Hours)) + "~~" + FormatField("Job_Number", JobNumber) + "~" + FormatField("Job", EarningGroups(I).Lines(0).Job)
                            End If
                            If J <> EarningGroups(I).Lines.Count - 1 Then CSV &= vbCrLf
                        Next
                        If I <> EarningGroups.Count - 1 Then CSV &= vbCrLf
                    Next
                End If

                Return CSV

            End Function

            ''' <summary>
            ''' Turns a value into the fixed form of the named field, and any unknown name gives an
            ''' empty string.
            ''' </summary>
            Private Function FormatField(ByVal FieldName As String, ByVal Value As String) As String

                Dim Result As String
                Dim Amount As Single
                Dim HasDollarSign As Boolean

                Select Case FieldName
                    Case "Code"
                        ' Pads with zeros on the left to six characters and keeps the first six:
                        ' "123" gives "000123" and "1234567" gives "123456".
                        Result = Left(Value.ToString.PadLeft(6, "0"c), 6)
                    Case "Time_Factor"
                        Value = "00" + Value
                        ' Keeps the last two characters after adding "00" in front: "7" gives "07"
                        ' and "ORD" gives "RD".
                        Result = Left(Value.Substring(Value.Length - 2, 2).ToString.PadLeft(2, "0"c), 2)
                    Case "D_Amount"
                        HasDollarSign = Value.Contains("$")
                        Value = Value.Replace("$", "")
                        ' Val reads the leading number and ignores what follows. For example,
                        ' "7.5" becomes 7.5, and times 100 gives 750, written as "750", or as
                        ' "$750.00" if the value contained a dollar sign.
                        Amount = CSng(Val(Value))
                        Amount = Amount * 100
                        If HasDollarSign Then
                            Result = "$" + Format(Amount, "0.00").ToString
                        Else
                            Result = Format(Amount, "0").ToString
                        End If
                    Case "Effective_From", "Effective_To", "Period_End"
                        ' The value is read back as a date from the CStr text of the entry date
                        ' and written as day/month/year.
                        Result = Format(CDate(Value), "dd/MM/yyyy")
                    Case "Job_Number", "Job"
                        Result = Value
                    Case Else
                        Result = ""
                End Select

                Return Result

            End Function

            ''' <summary>
            ''' Holds the column name an entry arrived with and its pay lines; the constructor
            ''' always creates exactly one line.
            ''' </summary>
            Public Class EarningGroup

                Public GroupName As String
                Public Lines As List(Of TimesheetLine)

                Public Sub New(ByVal GroupName As String, 
                               ByVal Description As String, 
                               ByVal Hours As Single, 
                               ByVal SomeDate As Date, 
                               ByVal PayType As String, 
                               ByVal Job As String)
                    Lines = New List(Of TimesheetLine)
                    Me.GroupName = GroupName
                    Lines.Add(New TimesheetLine(Description, Hours, SomeDate, PayType, Job))
                End Sub

            End Class

            Public Class TimesheetLine

                Public Description As String
                ''' <summary>
                ''' Totalled by AddHours when lines merge, and multiplied by 100 when written as
                ''' D_Amount.
                ''' </summary>
                Public Hours As Single 'Could be $ or hourly rate for paycodes beginning with B or T
                Public [Date] As Date
                ''' <summary>
                ''' The prefix taken from the pay code ("B-", "T-", "$", "X-" or empty), which
                ''' decides both merging and output layout.
                ''' </summary>
                Public PayType As String
                Public Job As String

                Public Sub New(ByVal Description As String, 
                               ByVal Hours As Single, 
                               ByVal SomeDate As Date, 
                               ByVal PayType As String, 
                               ByVal Job As String)
                    Me.Description = Description
                    Me.Hours = Hours
                    Me.Date = SomeDate
                    Me.PayType = PayType
                    Me.Job = Job
                End Sub

            End Class

        End Class

    End Class
#End Region

    ''' <summary>The product's name, as the application's assembly gives it.</summary>
    Private Shared Function BridaToTitle() As String
        ' Used as the prefix of the centralised payroll button text.
        Return My.Application.Info.ProductName
    End Function

    ''' <summary>
    ''' Explicit interface implementation that forwards to the public App_Title property.
    ''' </summary>
    Private ReadOnly Property IAppInfo_App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return App_Title
        End Get
    End Property
End Class
End Namespace
