' Exports timesheet hours as a CSV file that MYOB imports, one file per store, by implementing the
' payroll exporter's IAppInfo interface. Initialise fixes the output folder and period end date on
' the shared batch, and Start_Next_Store clears the batch's staff list. Each Write_Timesheet call
' then checks the staff member's payroll code and folds the hours into that member's lines.
' Finish_Current_Store renders the batch and writes it to disk. The transaction, read and schedule
' members of the interface do no work here and report success or fixed values.
Imports WelroDex.Xero.modXero
Imports System.Windows.Forms
Imports ObsaTo.Core

Namespace WelroDex
Public Class clDB_MYOB_IMS
Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Holds what one store's export accumulates: the target folder, the period end date and the
    ''' staff entries, in the order they were first seen, which is also the order they appear in the
    ''' file.
    ''' </summary>
    Private Class ExportBatch
        Public BatchPath As String
        Public Staff As List(Of StaffEntry)
        Public PeriodEndDate As Date

        ''' <summary>
        ''' One staff member's lines, keyed on the pair of internal code and payroll code, with one
        ''' line for each distinct category and job pair.
        ''' </summary>
        Public Class StaffEntry
            Public Code As String
            Public PayrollCode As String
            Public FirstName As String
            Public Surname As String
            Public Lines As List(Of TimesheetLine)

            ''' <summary>
            ''' A single CSV row. StartDate and EndDate span the timesheet dates that were merged
            ''' into it.
            ''' </summary>
            Public Class TimesheetLine
                Public Category As String
                Public Job As String
                Public Hours As Single
                Public Rate As Single
                Public StartDate As DateTime
                Public EndDate As DateTime

                Public Sub New(ByVal Category As String, ByVal Job As String, ByVal Hours As Single, ByVal Rate As Single, ByVal TimesheetDate As DateTime)
                    Me.Category = Category
                    Me.Job = Job
                    Me.Hours = Hours
                    Me.Rate = Rate
                    Me.StartDate = TimesheetDate
                    Me.EndDate = TimesheetDate
                End Sub
            End Class

            Public Sub New()
                Me.Lines = New List(Of TimesheetLine)()
            End Sub

            ''' <summary>
            ''' Merges hours into the first line with the same category and job, so repeated days
            ''' collapse into a single row. On a match, only Hours and EndDate change, and the rate
            ''' passed in is ignored. For example, 4 hours of category Ordinary on job J1 at rate
            ''' 25, then 3.5 more hours on the next day, give one line of 7.5 hours at rate 25. That
            ''' line's EndDate is the second day. Any other category or job appends a new line.
            ''' </summary>
            Public Sub AddHours(ByVal Category As String, ByVal Job As String, ByVal Hours As Single, ByVal Rate As Single, ByVal TimesheetDate As DateTime)
                Dim lastIndex As Integer
                Dim lineIndex As Integer

                lastIndex = Me.Lines.Count - 1
                For lineIndex = 0 To lastIndex
                    If Me.Lines(lineIndex).Category = Category Then
                        If Me.Lines(lineIndex).Job = Job Then
                            ' EndDate takes the date of the latest call rather than the latest
                            ' date, so calls must arrive in date order for the range to be
                            ' correct.
                            Me.Lines(lineIndex).Hours += Hours
                            Me.Lines(lineIndex).EndDate = TimesheetDate
                            Exit Sub
                        End If
                    End If
                Next
                Me.Lines.Add(New TimesheetLine(Category, Job, Hours, Rate, TimesheetDate))
            End Sub

            ''' <summary>
            ''' Renders every line as "payroll code, category, hours, job, rate, start date, end
            ''' date, today's date", with the dates formatted dd/MM/yyyy. Lines are joined with CRLF
            ''' and have no trailing newline. An entry with no lines yields an empty string.
            ''' </summary>
            Public Function BuildSummary() As String
                Dim outTxt As String
                Dim lineIndex As Integer
                Dim lastIndex As Integer

                outTxt = ""
                If Me.Lines.Count > 0 Then
                    lastIndex = Me.Lines.Count - 1
                    For lineIndex = 0 To lastIndex
                        ' Fields are joined as they are and not quoted, so a comma inside a
                        ' category or job would shift the columns. Hours are rounded to two
                        ' places, so 7.333 is written as 7.33.
                        outTxt &= Me.PayrollCode &
                            "," & Me.Lines(lineIndex).Category & "," & Math.Round(Me.Lines(lineIndex).Hours, 2) & "," &
                            Me.Lines(lineIndex).Job & "," & Me.Lines(lineIndex).Rate & "," &
                            Me.Lines(lineIndex).StartDate.ToString("dd/MM/yyyy") & "," & Me.Lines(lineIndex).EndDate.ToString("dd/MM/yyyy") & "," & Now.ToString("dd/MM/yyyy")
                        ' The CRLF goes only between lines so that BuildFileContent can add its
                        ' own separator between staff members without leaving blank rows.
                        If lineIndex <> Me.Lines.Count - 1 Then
                            outTxt &= vbCrLf
                        End If
                    Next
                End If
                Return outTxt
            End Function
        End Class

        Public Sub New()
            Me.Staff = New List(Of StaffEntry)()
        End Sub

        ''' <summary>
        ''' Returns the index of the entry whose code and payroll code both match, adding a new
        ''' entry at the end if none does. The same staff code paired with a different payroll code
        ''' therefore becomes a separate entry. Names passed on later calls do not replace the names
        ''' stored the first time.
        ''' </summary>
        Public Function FindOrAddStaff(ByVal StaffCode As String, ByVal ExternalPayrollCode As String, ByVal StaffFirstName As String, ByVal StaffSurname As String) As Integer
            Dim newEntry As StaffEntry
            Dim staffIndex As Integer
            Dim lastIndex As Integer

            lastIndex = Me.Staff.Count - 1
            For staffIndex = 0 To lastIndex
                If Me.Staff(staffIndex).Code = StaffCode Then
                    If Me.Staff(staffIndex).PayrollCode = ExternalPayrollCode Then
                        Return staffIndex
                    End If
                End If
            Next
            newEntry = New StaffEntry()
            newEntry.Code = StaffCode
            newEntry.PayrollCode = ExternalPayrollCode
            newEntry.FirstName = StaffFirstName
            newEntry.Surname = StaffSurname
            Me.Staff.Add(newEntry)

            Return Me.Staff.Count - 1
        End Function

        ''' <summary>
        ''' Concatenates every staff member's summary, separated by CRLF. An empty staff list gives
        ''' empty file content.
        ''' </summary>
        Public Function BuildFileContent() As String
            Dim outText As String
            Dim lastIndex As Integer
            Dim staffIndex As Integer

            outText = ""
            lastIndex = Me.Staff.Count - 1
            For staffIndex = 0 To lastIndex
                outText &= Me.Staff(staffIndex).BuildSummary()
                If staffIndex <> Me.Staff.Count - 1 Then
                    outText &= vbCrLf
                End If
            Next
            Return outText
        End Function
    End Class

    ''' <summary>
    ''' Shared by Initialise, Write_Timesheet, Start_Next_Store and Finish_Current_Store. BatchPath
    ''' and PeriodEndDate persist across stores, while Staff is replaced for each store.
    ''' </summary>
    Private _batch As ExportBatch
    ''' <summary>
    ''' Kept from Initialise so that the confirmation after a file is written is shown over the
    ''' calling form.
    ''' </summary>
    Private _ownerForm As Form

#Region "Miscellaneous functions"

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "MYOB Import"
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function
#End Region

#Region "Configuration and initialisation functions"

    ''' <summary>
    ''' An existing folder passed in inoutPreviousPath is reused without prompting, and in that case
    ''' the ByRef value is left as it is. Otherwise the user picks a folder, and the choice is
    ''' written back so the caller can offer it next time. Cancelling returns False and changes
    ''' neither the path nor the batch path.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As DateTime) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        Dim folderDialog As Windows.Forms.FolderBrowserDialog

        Me._batch.PeriodEndDate = PeriodEndDate
        Me._ownerForm = Form
        If inoutPreviousPath <> "" AndAlso My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
            Me._batch.BatchPath = inoutPreviousPath
            Return True
        End If

        folderDialog = New Windows.Forms.FolderBrowserDialog()
        folderDialog.Description = "Please browse to the Code Downloads folder."
        ' Any exception from presetting the dialog's starting folder is discarded, so a bad
        ' previous path still opens the dialog.
        Try
            folderDialog.SelectedPath = inoutPreviousPath
        Catch ex As Exception
        End Try
        If folderDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Return False
        End If
        inoutPreviousPath = folderDialog.SelectedPath
        Me._batch.BatchPath = folderDialog.SelectedPath
        Return True
    End Function

#End Region

#Region "Payroll Transfer"

#Region "Begin transaction"

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

#End Region

#Region "Current store"

    ''' <summary>
    ''' Adds one timesheet entry to the current store's batch. Only the category, Job1, hours, rate
    ''' and date reach the CSV line. A False return carries a message naming the employee in
    ''' outError.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String,
            ByVal PayrollFormat As modEnums.enmPayrollFormat,
            ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As StaffListItem, ByVal payDetUse As PayDetails,
            ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String,
            ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String,
            ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String,
            ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim validCode As Boolean
        Dim staffIndex As Integer

        ' Non-payroll staff are skipped with success, so they neither appear in the file nor stop
        ' the export.
        If StaffEnt.IsNonPayroll Then
            Return True
        End If

        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "Failed to import hours for employee " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " because they don't have an employee code."
            Return False
        End If

        validCode = True
        ' The payroll code is accepted only if CInt can convert it. Text such as "A12" throws and
        ' is reported as not a number, while "0042" converts and is kept exactly as entered.
        Try
            Dim codeText As String = CStr(CInt(StaffEnt.ExternalPayrollCode))
        Catch ex As Exception
            validCode = False
        End Try

        If Not validCode Then
            outError = "Failed to import hours for employee " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " because their employee code is not a number."
            Return False
        End If

        ' The returned index is valid for the Staff list because FindOrAddStaff either found it
        ' there or has just appended the entry.
        staffIndex = Me._batch.FindOrAddStaff(StaffEnt.Code, StaffEnt.ExternalPayrollCode, StaffEnt.FirstName, StaffEnt.Surname)
        Me._batch.Staff(staffIndex).AddHours(PayrollCategory, Job1, Hours, Rate, timesheetDate)
        Return True
    End Function

    ''' <summary>
    ''' Writes the accumulated batch in ASCII encoding to BatchPath, then shows the full path to the
    ''' user. Any exception from naming, writing or the message is returned in outError with False.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings,
                ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Try
            Dim FileName As String
            ' The file is named after the start date plus 13 days for fortnightly timesheets or 6
            ' days otherwise, formatted MM-dd-yy. An existing file with that name is overwritten.
            FileName = FullSiteName & "." & Format(useSubmit.TimeSheetStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "MM-dd-yy") & ".csv"
            My.Computer.FileSystem.WriteAllText(Me._batch.BatchPath & "\" & FileName, Me._batch.BuildFileContent(), False, System.Text.Encoding.ASCII)

            MessageDialogs.MessageBoxCompat.ShowMessage(Me._ownerForm, "Written to " & Me._batch.BatchPath & "\" & FileName, MsgBoxStyle.OkOnly, Nothing)
        Catch Excep As Exception
            outError = Excep.Message
            Return False
        End Try
        Return True
    End Function

#End Region

#Region "Commit Transaction"

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

#End Region

#Region "New store"

    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat,
                ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String,
                ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' Starts each store with an empty staff list, so a file holds only the hours written since
        ' this call. The folder and period end date from Initialise carry over.
        Me._batch.Staff = New List(Of ExportBatch.StaffEntry)()
        Return True
    End Function

#End Region

#End Region

#Region "Read from MYOB and Nightshift"

#Region "Base Hourly Name"

    ''' <summary>
    ''' Reports success without setting outResult, since this export reads nothing from MYOB.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

#End Region

#Region "Timesheets"

    ''' <summary>
    ''' Reports success without reading or setting outResult.
    ''' </summary>
    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

#End Region

#Region "Salary Wage Items"

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

#End Region

#Region "Staff Details"

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

#End Region

#End Region


#Region "Schedule functions"

    ''' <summary>
    ''' Does nothing. Hours already gathered stay in the batch until the next Start_Next_Store
    ''' clears them.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    End Sub

    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat,
                ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As System.Collections.Generic.List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

#End Region

#Region "Finalisation"

    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub

#End Region

    ''' <summary>
    ''' Department mapping is turned off and the title is empty.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Timesheet columns map to free text labelled "Job 1", which can be set per staff member. That
    ''' value is what Write_Timesheet receives as Job1. Pluralised is not assigned.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "Job 1"
    End Function

    ''' <summary>
    ''' The part-period wording is chosen when ForPartPeriod is True, and the plain export wording
    ''' otherwise.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "This Cycle & Export to CSV..."
        Else
            Return "Export to CSV..."
        End If
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "MYOB Import"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of clsPayCat), ByRef outTrackCats As List(Of clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Returns False without filling outAccruals, to match AllowRefreshAccrualsList reporting no
    ''' support.
    ''' </summary>
    Public Function RefreshAccrualsList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Returns False, so progress updates are left to the caller.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

End Class
End Namespace
