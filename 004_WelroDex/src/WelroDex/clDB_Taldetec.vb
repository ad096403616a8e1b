' Gathers timesheet hours per employee in memory during a payroll export and writes them as
' delimited text lines, one file per store. Initialise sets the period end date and output folder,
' Start_Next_Store clears the employee list, each Write_Timesheet call merges one row's hours into
' an employee's allocations, and Finish_Current_Store turns the collected data into text and
' writes the file. The nested ExportState holds the folder, date and employee list that all of
' these calls read and change, so Initialise must succeed before any store is finished. Most other
' interface members only return fixed values.
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace WelroDex
Public Class clDB_Taldetec
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Export state for the whole run: FolderPath and PeriodEndDate are set once by Initialise,
    ''' while Employees is replaced by Start_Next_Store for each store.
    ''' </summary>
    Private Class ExportState
        Public FolderPath As String
        Public PeriodEndDate As DateTime
        Public Employees As New List(Of EmployeeTimesheet2)

        ''' <summary>
        ''' One entry per distinct Code and PayrollCode pair. GroupName holds the staff member's
        ''' full name and is both the sort key and an output field.
        ''' </summary>
        Public Class EmployeeTimesheet2
            Public Code As String
            Public GroupName As String
            Public PayrollCode As String
            ''' <summary>
            ''' Holds one entry per pay category, or per category and job pair under cross-charging.
            ''' </summary>
            Public Allocations As New List(Of PayAllocation)

            Public Class PayAllocation
                Public Category As String
                Public Hours As Single
                Public Job As String
            End Class

            ''' <summary>
            ''' Merges hours into an existing allocation or adds a new one. Example: with [Ordinary,
            ''' JobA, 4h], AddHours("Ordinary", 3, "JobB") adds a second entry under cross-charging.
            ''' In any other format it raises the first entry to 7h, and that entry keeps JobA.
            ''' </summary>
            Public Sub AddHours(ByVal Category As String, PayrollFormat As enmPayrollFormat, ByVal Hours As Single, ByVal Job As String)
                Dim Matched As Boolean
                For A = 0 To Me.Allocations.Count - 1
                    ' Matched is reset for each allocation, so the job comparison applies only
                    ' under cross-charging. In other formats the category alone decides the match.
                    Matched = True
                    If PayrollFormat = enmPayrollFormat.TALDETEC_CROSS_CHARGING Then
                        If Me.Allocations.Item(A).Job <> Job Then
                            Matched = False
                        End If
                    End If
                    If Me.Allocations.Item(A).Category = Category AndAlso Matched Then
                        Me.Allocations.Item(A).Hours += Hours
                        Return
                    End If
                Next
                ' Reached only when no allocation matched, because a match returns straight after
                ' adding its hours.
                Dim P As New PayAllocation
                P.Category = Category
                P.Hours = Hours
                P.Job = Job
                Me.Allocations.Add(P)
            End Sub

            ''' <summary>
            ''' Builds one line per allocation and joins them with vbLf, with no trailing line feed.
            ''' An employee with no allocations yields "", which BuildOutputText skips.
            ''' </summary>
            Public Function GetOutputLines(ByVal PeriodEndDate As DateTime, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal CompanyFile As String, ByVal JobNumberFromMapping As String) As String
                Dim s As String = ""
                Dim JobNumber As String
                For A = 0 To Me.Allocations.Count - 1
                    If PayrollFormat = enmPayrollFormat.TALDETEC_CROSS_CHARGING Then
                        'The job number actually read from the company file needs to favour the company file as it may change.
                        JobNumber = JobNumberFromMapping
                        If Me.Allocations.Item(A).Job <> "" Then
                            ' A result of -1 means the job has no company file mapping, so the
                            ' store's job number is kept.
                            Dim iCov As Integer = Mappings.IndexOfCompanyFile(Me.Allocations.Item(A).Job)
                            If iCov <> -1 Then
                                JobNumber = Mappings.CompanyFiles(iCov).JobNumber
                            End If
                        End If
                        ' The setting chooses between two cross-charging layouts. The account-code
                        ' layout ends with the resolved job number. The other layout adds the
                        ' trimmed payroll code, the company file, the store's job number and then
                        ' the resolved job number.
                        If _comodFiles.GarviDex.UseTaldetecAccountCodes Then
                            s = s & If(s = "", "", vbLf) & StringTable.StringTable.GetMessageText(1054256) & Me.PayrollCode &
                                StringTable.StringTable.GetMessageText(21468) & Me.Allocations.Item(A).Category &
                                StringTable.StringTable.GetMessageText(21468) & Format(PeriodEndDate, "dd-MM-yyyy") &
                                StringTable.StringTable.GetMessageText(21468) & CStr(Me.Allocations.Item(A).Hours) &
                                StringTable.StringTable.GetMessageText(21468) & Me.GroupName &
                                StringTable.StringTable.GetMessageText(134476) & JobNumber &
                                StringTable.StringTable.GetMessageText(134476)
                        Else
                            s = s & If(s = "", "", vbLf) & StringTable.StringTable.GetMessageText(1054256) & Me.PayrollCode &
                                StringTable.StringTable.GetMessageText(21468) & Me.Allocations.Item(A).Category &
                                StringTable.StringTable.GetMessageText(21468) & Format(PeriodEndDate, "dd-MM-yyyy") &
                                StringTable.StringTable.GetMessageText(21468) & CStr(Me.Allocations.Item(A).Hours) &
                                StringTable.StringTable.GetMessageText(21468) & Me.GroupName &
                                StringTable.StringTable.GetMessageText(21468) & Me.PayrollCode.Trim &
                                StringTable.StringTable.GetMessageText(246668) & CompanyFile &
                                StringTable.StringTable.GetMessageText(134476) & JobNumberFromMapping &
                                StringTable.StringTable.GetMessageText(21468) & JobNumber
                        End If
                    Else
                        ' Formats other than cross-charging carry no job data. This line adds the
                        ' current time, the assembly name and the registration lines instead. Any
                        ' field separator inside RegLine1 or RegLine2 is replaced with " - " so
                        ' the field count stays fixed. RegLine2 is added only when it is
                        ' non-empty.
                        s = s & If(s = "", "", vbLf) & StringTable.StringTable.GetMessageText(1054256) & Me.PayrollCode &
                            StringTable.StringTable.GetMessageText(21468) & Me.Allocations.Item(A).Category &
                            StringTable.StringTable.GetMessageText(21468) & Format(PeriodEndDate, StringTable.StringTable.GetMessageText(131112)) &
                            StringTable.StringTable.GetMessageText(21468) & CStr(Me.Allocations.Item(A).Hours) &
                            StringTable.StringTable.GetMessageText(1054266) & Format(Now, StringTable.StringTable.GetMessageText(22826)) &
                            StringTable.StringTable.GetMessageText(127756) & My.Application.Info.AssemblyName &
                            StringTable.StringTable.GetMessageText(127768) & _comodFiles.GarviDex.RegLine1.Replace(StringTable.StringTable.GetMessageText(21468), " - ") &
                            If(_comodFiles.GarviDex.RegLine2 = "", "", " - " & _comodFiles.GarviDex.RegLine2.Replace(StringTable.StringTable.GetMessageText(21468), " - ")) &
                            StringTable.StringTable.GetMessageText(1054294)
                    End If
                Next
                Return s
            End Function

        End Class

        ''' <summary>
        ''' Joins every employee's lines with vbLf in list order, which Write_Timesheet keeps sorted
        ''' by GroupName. Employees with no lines add nothing.
        ''' </summary>
        Public Function BuildOutputText(ByVal CompanyFile As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByVal JobNumberFromMapping As String) As String
            Dim s = ""

            Dim Lines As String
            For CURRENT_EMPLOYEE = 0 To Me.Employees.Count - 1

                Lines = Me.Employees.Item(CURRENT_EMPLOYEE).GetOutputLines(Me.PeriodEndDate, PayrollFormat, Mappings, CompanyFile, JobNumberFromMapping)

                If Lines <> "" Then
                    s = s & If(s = "", "", vbLf) & Lines
                End If

            Next
            ' A final line feed is always added, so a store with no employees still produces a
            ' file containing only vbLf.
            s &= vbLf
            Return s

        End Function

        ''' <summary>
        ''' Looks up employees by Code and PayrollCode only, so a later call with a different
        ''' GroupName reuses the entry and keeps its first name. The returned index is valid only
        ''' until the list is next sorted.
        ''' </summary>
        Public Function FindOrAddEmployee(ByVal GroupName As String, ByVal Code As String, ByVal PayrollCode As String) As Integer
            For A = 0 To Me.Employees.Count - 1
                If Me.Employees.Item(A).Code = Code AndAlso Me.Employees.Item(A).PayrollCode = PayrollCode Then
                    Return A
                End If
            Next
            Dim Et As New EmployeeTimesheet2
            Et.Code = Code
            Et.GroupName = GroupName
            Et.PayrollCode = PayrollCode
            Me.Employees.Add(Et)
            Return Me.Employees.Count - 1
        End Function

    End Class

    ''' <summary>
    ''' The single state object shared by every interface method of this instance.
    ''' </summary>
    Private Mine As ExportState

    Public Sub New()
        Me.Mine = New ExportState

    End Sub

#Region "iDB Methods"

    ''' <summary>
    ''' Transactions are no-ops because output is written only when the store is finished. Both
    ''' methods report success and leave outError untouched.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Returning False reports that this exporter does not connect directly to a back end.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise


    End Sub

    ''' <summary>
    ''' Writes the collected hours for the current store to a file. The file name joins the folder,
    ''' a fixed prefix, the sanitised full site name, the period end date and a fixed extension.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, RunningParallel As Boolean, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        Dim Filename As String = Me.Mine.FolderPath & StringTable.StringTable.GetMessageText(17466) & RemoveInvalidFileNameChars(FullSiteName) & " - " & Format(Me.Mine.PeriodEndDate, "dd-MM-yyyy") & StringTable.StringTable.GetMessageText(26342)

        Dim CompanyFile As String = ""
        Dim MappingJobNumber As String = ""

        ' Cross-charging requires the store to have a mapping with both a company file and a job
        ' number. If either is missing, the call fails and no file is written.
        If PayrollFormat = enmPayrollFormat.TALDETEC_CROSS_CHARGING Then
            Dim iCov As Integer = Mappings.IndexOfCompanyFile(SiteName)
            If iCov = -1 OrElse Mappings.CompanyFiles(iCov).CompanyFile.Trim = "" OrElse Mappings.CompanyFiles(iCov).JobNumber.Trim = "" Then
                outError = "You must specify a Company File and a Job Number for the store called """ & FullSiteName & """."
                Return False
            End If
            CompanyFile = Mappings.CompanyFiles(iCov).CompanyFile.Trim
            MappingJobNumber = Mappings.CompanyFiles(iCov).JobNumber.Trim

        End If


        Try
            ' Passing False for append overwrites any existing file of that name. ASCII encoding
            ' means characters outside ASCII are written as replacement characters.
            My.Computer.FileSystem.WriteAllText(Filename, Me.Mine.BuildOutputText(CompanyFile, PayrollFormat, Mappings, MappingJobNumber), False, System.Text.Encoding.ASCII)

        Catch ex As Exception
            ' Write failures are returned through outError with the exception message, not
            ' rethrown.
            outError = "Output failed, listed below is the error. It is possible your designated file already exists in this location and is open in Excel. " & ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' A previous path that still exists is reused without showing the dialog. Otherwise the user
    ''' picks a folder, and cancelling returns False. The chosen folder goes back through
    ''' inoutPreviousPath so the caller can reuse it.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        Me.Mine.PeriodEndDate = PeriodEndDate

        If inoutPreviousPath <> "" AndAlso My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
            Me.Mine.FolderPath = inoutPreviousPath
            Return True
        End If

        Dim FBD As New FolderBrowserDialog
        FBD.Description = "Select output directory for export file:"
        ' Any exception from setting the initial path is ignored, so the dialog still opens with
        ' its default selection.
        Try
            FBD.SelectedPath = inoutPreviousPath
        Catch ex As Exception
        End Try

        If FBD.ShowDialog() <> DialogResult.OK Then
            Return False
        End If

        inoutPreviousPath = FBD.SelectedPath
        Me.Mine.FolderPath = FBD.SelectedPath

        Return True

    End Function

    ''' <summary>
    ''' Reading from a back end is not used here. These methods report success and leave their
    ''' output parameters unset.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

        Return True

    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items

        Return True

    End Function

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details

        Return True

    End Function

    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    ''' <summary>
    ''' A fresh list per store keeps one store's hours out of the next store's file. The other
    ''' parameters are not used.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

        Me.Mine.Employees = New List(Of ExportState.EmployeeTimesheet2)
        Return True

    End Function

    ''' <summary>
    ''' Staff records are not exported, so this reports success without doing anything.
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""

    End Function


    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function


    ''' <summary>
    ''' Staff-specific column mapping and free-text codes are allowed, so the pay category sent to
    ''' Write_Timesheet is whatever text the user mapped.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "Heading On Timesheet"
        Return "Pay Cat."

    End Function

    ''' <summary>
    ''' Returns the button caption for a part-period export or a full export.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "Export &All Staff Not To Be Paid Through Xero"
        Else
            Return "Export Timesheets In &Taldetec Format"
        End If

    End Function


    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Taldetec CSV"
    End Function
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function
    ''' <summary>
    ''' Uses only StaffEnt, PayrollCategory, Hours and ReallocatedFrom. ReallocatedFrom becomes the
    ''' allocation's job, which GetOutputLines later looks up as a company file name under
    ''' cross-charging.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, Multiplier As Single, FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        Dim iSite As Integer = Nothing

        Dim FullName As String = ""
        If Not StaffEnt Is Nothing Then
            ' A missing staff entry fails the row before anything is added. The full name becomes
            ' the employee's GroupName.
            FullName = modAPIStaffListItem.FullName("", StaffEnt, False, False, False, True, False, False, False, False)
        Else
            outError = "No staff entry given for a timesheet row."
            Return False
        End If
        ' The index is used at once, before the sort below can move entries.
        iSite = Me.Mine.FindOrAddEmployee(FullName, StaffEnt.Code, StaffEnt.ExternalPayrollCode.Trim)

        ' A blank external payroll code fails the row, with the longer form of the name in the
        ' message.
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "No code given for employee """ & modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & """."
            Return False
        End If

        ' Rows for the same employee and category accumulate here rather than producing separate
        ' output lines.
        Me.Mine.Employees.Item(iSite).AddHours(PayrollCategory, PayrollFormat, Hours, ReallocatedFrom)

        ' Re-sorting after every row keeps employees in name order for BuildOutputText. List.Sort
        ' is not stable, so employees with equal names may change order.
        Me.Mine.Employees.Sort(Function(A, B) A.GroupName.CompareTo(B.GroupName))

        Return True

    End Function

    Public Function RefreshTimesheetColumnCodeList(Form As System.Windows.Forms.Form, ByVal PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of WelroDex.Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function


    Public Function RefreshAccrualsList(Form As System.Windows.Forms.Form, ByVal PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' Returning False leaves progress reporting to the caller, and ChangeProgress is not used.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally

        Return False

    End Function

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Taldetec Time Sheet Extract Manager"
        End Get
    End Property

#End Region

End Class

End Namespace
