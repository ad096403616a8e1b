' Collects timesheet lines in memory, grouped per staff member, while a store is exported, then
' writes them to one text file in a chosen folder when that store finishes. Initialise must run
' first, because it sets the folder that Finish_Current_Store writes into. Start_Next_Store then
' sets the file name and clears the staff list. Each Write_Timesheet call adds a line under a
' staff entry in the shared ExportState, and Finish_Current_Store renders that state and appends
' it to disk. Most other interface members only return fixed values or True.
Namespace WelroDex
Public Class clDB_Reckon_IIF_File
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Holds everything accumulated for the current store: output folder, period end, base file
    ''' name and the staff entries in first-seen order.
    ''' </summary>
    Private Class ExportState
        Public FolderPath As String
        Public Entries As List(Of StaffEntry)
        Public PeriodEnd As Date
        Public FileName As String

        ''' <summary>
        ''' One staff member's timesheet lines, kept in the order Write_Timesheet added them.
        ''' </summary>
        Public Class StaffEntry
            Public Sub New()
                Lines = New List(Of TimesheetLine)
            End Sub

            Public EmployeeCode As String
            Public EmployeeName As String
            Public Lines As List(Of TimesheetLine)

            ''' <summary>
            ''' Renders one output line per timesheet line, joined by CrLf with no trailing
            ''' separator, so three lines produce two CrLfs. An entry with no lines returns an empty
            ''' string. Hours are written with CStr, so their format follows the current culture.
            ''' </summary>
            Public Function BuildDescription(FileName As String, Mappings As clGlobalSettings.MyobSettings) As String
                Dim Result As String = ""
                Dim Line As TimesheetLine
                Dim DateText As String

                For i As Integer = 0 To Lines.Count - 1
                    Line = Lines(i)
                    DateText = Format(Line.Date, "") & "" & Format(Line.Date, "") & "" & Format(Line.Date, "")
                    ' AllocTSToDay decides where the job goes: when it is False the job sits just
                    ' after the date text, and when it is True it goes after the hours. The other
                    ' slot then gets an empty string, so the field count stays the same either
                    ' way.
                    Result = Result & "" & DateText & "" & If(Not Mappings.AllocTSToDay, Line.Job, "") & "" & EmployeeName & "" & "" & Line.PayrollCategory & "" & CStr(Line.Hours) & "" & If(Mappings.AllocTSToDay, Line.Job, "") & ""
                    If i <> Lines.Count - 1 Then
                        Result = Result & vbCrLf
                    End If
                    Line = Nothing
                Next

                Return Result
            End Function

            Public Class TimesheetLine
                ''' <summary>
                ''' The date arrives as text and is parsed with CDate, which uses the current
                ''' culture. An unparsable string throws here, inside Write_Timesheet.
                ''' </summary>
                Public Sub New(DateText As String, Category As String, JobName As String, HoursWorked As Single)
                    [Date] = CDate(DateText)
                    PayrollCategory = Category
                    Hours = HoursWorked
                    Job = JobName
                End Sub

                Public [Date] As Date
                Public PayrollCategory As String
                Public Hours As Single
                Public Job As String
            End Class
        End Class

        Sub New()
            Entries = New List(Of StaffEntry)
        End Sub

        ''' <summary>
        ''' Finds the entry by linear search and returns its index into Entries. A match needs both
        ''' code and name to be equal, so the same code with a different name adds a second entry.
        ''' This way, repeated calls for one person keep adding to a single entry.
        ''' </summary>
        Public Function FindOrAddStaff(Code As String, Name As String) As Integer
            For i As Integer = 0 To Entries.Count - 1
                If Entries(i).EmployeeCode = Code Then
                    If Entries(i).EmployeeName = Name Then
                        Return i
                    End If
                End If
            Next

            Dim NewEntry As New StaffEntry
            NewEntry.EmployeeCode = Code
            NewEntry.EmployeeName = Name
            Entries.Add(NewEntry)

            Return Entries.Count - 1
        End Function

        ''' <summary>
        ''' Joins each staff entry's block and adds a CrLf after every block, so the result always
        ''' ends with a line break. An entry with no lines still contributes an empty line.
        ''' </summary>
        Public Function BuildFileContent(Mappings As clGlobalSettings.MyobSettings) As String
            Dim Result As String = ""

            'Take the start of ANEWFILE so that each file
            'is valid when imported into QuickBooks
            Result = ""
            For i = 0 To Entries.Count - 1
                Result = Result & Entries(i).BuildDescription(FileName, Mappings) & vbCrLf
            Next

            Return Result
        End Function
    End Class

    ''' <summary>
    ''' This single state object is shared by every interface call on this instance.
    ''' Start_Next_Store resets its entries for each store.
    ''' </summary>
    Private State As New ExportState

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Reckon IIF file"
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Returns True at once if the previous path still exists, skipping the dialog and the
    ''' local-options save. Otherwise the user picks a folder. Cancelling returns False, leaves
    ''' inoutPreviousPath unchanged and leaves FolderPath unset.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        State.PeriodEnd = PeriodEndDate

        If inoutPreviousPath <> "" Then
            If My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
                State.FolderPath = inoutPreviousPath
                Return True
            End If
        End If

        Dim fileDialog = New FolderBrowserDialog
        fileDialog.Description = "Select path to save Reckon QuickBooks IIF file."
        ' Presetting the dialog with a stale or invalid path may throw, and that is ignored so the
        ' dialog still opens.
        Try
            fileDialog.SelectedPath = inoutPreviousPath
        Catch
        End Try
        If fileDialog.ShowDialog <> DialogResult.OK Then Return False
        inoutPreviousPath = fileDialog.SelectedPath
        State.FolderPath = fileDialog.SelectedPath

        ' The chosen folder is stored as TSOutputPath in the local options and written back, and
        ' it is also returned through inoutPreviousPath.
        ReadLocOpts(Form, "", "")
        LocOpts.Control.TSOutputPath = fileDialog.SelectedPath
        WriteLocOpts(Form)
        Return True
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Only the staff code and name, PayrollCategory, timesheetDate, Job1 and Hours are kept; the
    ''' other arguments are ignored. Always returns True unless the date conversion throws.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, timesheetDate As DateTime, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        ' The name key is Surname directly followed by FirstName with no separator, and
        ' BuildDescription later writes it in that form.
        Dim siNo = State.FindOrAddStaff(StaffEnt.Code, StaffEnt.Surname & StaffEnt.FirstName)

        ' The date goes through CStr here and back through CDate in the line constructor, so both
        ' conversions use the same culture.
        State.Entries(siNo).Lines.Add(New ExportState.StaffEntry.TimesheetLine(CStr(timesheetDate), PayrollCategory, Job1, Hours))

        Return True
    End Function

    ''' <summary>
    ''' Appends rather than overwrites, so exporting the same store and period twice doubles the
    ''' content in one file. ASCII encoding turns non-ASCII characters into question marks. Any IO
    ''' error is returned through outError with False.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Try
            ' The path is the folder, the cleaned file name, a hyphen, the period end as yyMMdd
            ' and ".txt". For example, a file name "A:B" becomes "AB-" followed by the six date
            ' digits.
            My.Computer.FileSystem.WriteAllText(State.FolderPath & "\" & CleanFileName(State.FileName) & "-" & Format(State.PeriodEnd, "yyMMdd") & ".txt", State.BuildFileContent(Mappings), True, System.Text.Encoding.ASCII)
        Catch ex As Exception
            outError = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Strips every character the platform forbids in file names instead of replacing it, so a name
    ''' made only of such characters becomes empty.
    ''' </summary>
    Private Function CleanFileName(FileName As String) As String
        For Each InvalidChar In IO.Path.GetInvalidFileNameChars
            FileName = FileName.Replace(CStr(InvalidChar), "")
        Next
        Return FileName
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Clearing Entries here keeps each store's file limited to the staff written after this call.
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        State.FileName = FileName
        State.Entries = New List(Of ExportState.StaffEntry)
        Return True
    End Function

    ''' <summary>
    ''' The Read_ members below return True without assigning their ByRef outputs, so callers get
    ''' back whatever they passed in.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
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

    ''' <summary>
    ''' Does nothing, so collected entries stay in memory until the next Start_Next_Store and are
    ''' never written.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' Turns off department-to-code mapping and returns an empty title.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Allows free-text mapping per staff member. Pluralised is not assigned.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "Accrual"
    End Function

    ''' <summary>
    ''' A part period gives "Import Payrun", and a full period gives "Import Pay".
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim outResult As String
        If ForPartPeriod Then
            outResult = "Import Payrun"
        Else
            outResult = "Import Pay"
        End If

        Return outResult
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "CSV file"
    End Function


    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    ''' <summary>
    ''' Returns an empty title without assigning FreeText.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' Returning False leaves progress updates to the caller, and ChangeProgress is left
    ''' unassigned.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function
End Class
End Namespace
