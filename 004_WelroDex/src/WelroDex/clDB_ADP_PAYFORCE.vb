' Gathers timesheet hours for each store into a PayrollBatch and writes them as a single CSV file
' for ADP Payforce. Initialise picks the output folder and sets the period end date on the batch.
' Write_Timesheet adds hour entries per employee to the current batch. Finish_Current_Store stamps
' the company file and leave names on the batch, appends its output to an in-memory buffer and
' starts a new batch, while a rollback just discards the batch. Finalise writes the buffer to disk
' once at the end, and the remaining interface members return fixed values because no payroll
' database is opened.
Option Strict Off
Option Explicit On
Imports WelroDex.clBridaToDataSet
Imports System.Text
Imports System.IO
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports WelroDex.modCreateReports
Imports WelroDex.clGlobalSettings
Imports System.Web.Script.Serialization
Imports WelroDex.Xero.modXero
Imports WelroDex.WebSharedClasses
Imports System.Drawing.Printing
Imports WelroDex.modContainers
Imports WelroDex.modPayCycle
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.PayrollExporter
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clDB_ADP_PAYFORCE
    Implements IAppInfo
    ''' <summary>
    ''' Form saved by Initialise and used as the owner of the error message shown by Finalise.
    ''' </summary>
    Private TimesheetsFormObject As Form
    ''' <summary>
    ''' Batch for the store being processed; Finish_Current_Store and the rollback replace it with a
    ''' new one, so entries never carry from one store into the next.
    ''' </summary>
    Private csv As New PayrollBatch
    ''' <summary>
    ''' Output of every finished store, joined by CRLF, held in memory until Finalise writes it.
    ''' </summary>
    Private My_Read_File_Contents As String
    ''' <summary>
    ''' Full path of the CSV file, set by Initialise as the chosen folder plus "ADPPayforceTS.csv".
    ''' </summary>
    Public Path As String
    Public ReadOnly Property App_Title As String Implements IAppInfo.App_Title
        Get
            Return "ADP Payforce"
        End Get
    End Property

    ''' <summary>
    ''' Nothing is opened, so beginning or committing a transaction always reports success without
    ''' doing anything.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements IAppInfo.Begin_Transaction
        Return True
    End Function
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements IAppInfo.Commit_Transaction
        Return True
    End Function
    ''' <summary>
    ''' Returns False because output goes to a CSV file, not through a direct connection.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements IAppInfo.DirectConnect
        Return False
    End Function
    Public Sub Finalise(Mappings As MyobSettings) Implements IAppInfo.Finalise
        Try
            ' With AllocTSToDay off, any existing file text is put before this run's output, so
            ' repeated runs build up one file; with it on, the file holds only this run's output.
            If Not Mappings.AllocTSToDay Then
                If My.Computer.FileSystem.FileExists(Path) Then
                    Dim temp As String
                    temp = My.Computer.FileSystem.ReadAllText(Path)
                    My_Read_File_Contents = temp & vbCrLf & My_Read_File_Contents
                End If
            End If
            ' Append is False, so the file is replaced with the buffer; ASCII encoding turns
            ' non-ASCII characters into '?'.
            My.Computer.FileSystem.WriteAllText(Path, My_Read_File_Contents, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' Errors are shown to the user rather than thrown, and since this is a Sub the caller
            ' gets no failure signal.
            MessageDialogs.MessageBoxCompat.ShowMessage(TimesheetsFormObject, "Error: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try

    End Sub

    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean Implements IAppInfo.Finish_Current_Store
        'required by new related companies format:
        If Not _comodFiles.GarviDex.CentralisedPayrollBureau Then FullSiteName = _comodFiles.GarviDex.Sites.Item(0).FullSiteName
        'end of required code
        Dim strCompanyFile As String = ""
        Dim intCompanyFile As Integer
        ' A centralised bureau looks up the company file by SiteName; otherwise entry 0 is always
        ' used. For example, with three company files but no bureau, index 0 is chosen whatever
        ' the site.
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            intCompanyFile = Mappings.IndexOfCompanyFile(SiteName)
        Else
            intCompanyFile = 0
        End If
        ' -1 means no company file matches the site; the batch is discarded so this store's hours
        ' are not written with the next store's.
        If intCompanyFile = -1 Then
            'prob not ever going to happen.
            outError = "No company file nominated for store: " & FullSiteName & "."
            csv = New PayrollBatch
            Return False
        Else
            ' A company file entry that is blank after trimming is treated the same as a missing
            ' one.
            If Mappings.CompanyFiles(intCompanyFile).CompanyFile.Trim = "" Then
                outError = "No company file nominated for store: " & FullSiteName & "."
                csv = New PayrollBatch
                Return False
            End If
            strCompanyFile = Mappings.CompanyFiles(intCompanyFile).CompanyFile.Trim
            csv.CompanyFile = strCompanyFile
            ' Names of leave roles are added once each, before BuildOutput runs, so the output
            ' built from this batch can see them.
            For lnt As Integer = 0 To useSubmit.PayGroups.Roles.Count - 1
                If useSubmit.PayGroups.Roles(lnt).IsLeave Then
                    If Not csv.LeaveNames.Contains(useSubmit.PayGroups.Roles(lnt).Name) Then csv.LeaveNames.Add(useSubmit.PayGroups.Roles(lnt).Name)
                End If
            Next
            ' In VB, comparing a string to Nothing treats Nothing as "", so a CRLF goes in only
            ' when the buffer already has text. For example, the first store adds no leading
            ' break, and the second is separated from it by CRLF.
            If My_Read_File_Contents <> Nothing AndAlso My_Read_File_Contents.Trim <> "" Then My_Read_File_Contents &= vbCrLf
            My_Read_File_Contents &= csv.BuildOutput()
            ' New batch for the next store; PeriodEndDate from Initialise was set only on the
            ' first batch.
            csv = New PayrollBatch
        End If

        Return True
    End Function
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements IAppInfo.Initialise
        Me.TimesheetsFormObject = Form
        csv.PeriodEndDate = PeriodEndDate
        ' A remembered folder that still exists is reused without showing the dialog.
        If inoutPreviousPath <> "" Then
            If My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
                Path = inoutPreviousPath + "\ADPPayforceTS.csv"
                Return True
            End If
        End If
        Dim PathFolderDialog As New System.Windows.Forms.FolderBrowserDialog()
        With PathFolderDialog
            .Description = "ADP Payforce Timesheets Upload Folder"
        End With
        ' Setting SelectedPath to an unusable path may throw; that is ignored and the dialog opens
        ' at its default location.
        Try
            PathFolderDialog.SelectedPath = inoutPreviousPath
        Catch ex As Exception
            'not an issue.
        End Try
        ' On OK the chosen folder goes back through inoutPreviousPath so the next run can skip the
        ' dialog; on cancel Path stays unchanged and False is returned.
        If PathFolderDialog.ShowDialog() = DialogResult.OK Then
            inoutPreviousPath = PathFolderDialog.SelectedPath
            Path = PathFolderDialog.SelectedPath + "\ADPPayforceTS.csv"
            Return True
        Else
            Return False
        End If
    End Function
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function
    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements IAppInfo.Read_Current_Timesheets
        Return True
    End Function
    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements IAppInfo.Read_Jobs
        Return True
    End Function
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function
    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements IAppInfo.Read_Staff_Details
        Return True
    End Function
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements IAppInfo.Rollback_Transaction_And_Finish_Current_Store
        'can't as I can't begin transaction as no file created.
        ' The failed store's employees are dropped, so the next store does not write them.
        csv = New PayrollBatch
    End Sub
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements IAppInfo.Start_Next_Store
        Return True
    End Function
    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements IAppInfo.Write_Staff_Record
        Return True
    End Function
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As StaffListItem, payDetUse As PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, timesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String,
                              Allowance As String,
                              Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements IAppInfo.Write_Timesheet
        Dim EmpIndex As Integer
        Dim IsTermNumber As Boolean
        ' The lookup comes before the checks below, so the employee is already in the batch even
        ' when this call returns False.
        EmpIndex = csv.FindOrAddEmployee(StaffEnt.Code, StaffEnt.ExternalPayrollCode)
        ' The payroll code must be non-blank and accepted by CInt; the formatted string is
        ' discarded and only whether the conversion throws matters. For example, "123" passes,
        ' "A12" throws and gives False, and "12.6" passes because CInt rounds it.
        If StaffEnt.ExternalPayrollCode.Trim <> "" Then
            IsTermNumber = True
            Try
                Dim pointlessResult As String = Format(CInt(StaffEnt.ExternalPayrollCode), "00000")
            Catch
                IsTermNumber = False
            End Try
        Else
            outError = "Cannot write timesheet for an ADP Payforce staff member with a blank Employee On Site ID: " + modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) + "."
            Return False
        End If
        If Not IsTermNumber Then
            outError = "Cannot write timesheet for an ADP Payforce staff member with a blank Employee On Site ID: " + modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) + StringTable.StringTable.GetMessageText(132360)
            Return False
        End If
        Dim strPayrollCategory As String
        strPayrollCategory = PayrollCategory
        ' A "C:" category has its two-character prefix removed and uses the unit text of message
        ' 67422. For example, "C:OT" is stored as "OT".
        If strPayrollCategory.StartsWith("C:") Then
            csv.Employees(EmpIndex).AddGroup(strPayrollCategory.Substring(2), Job1, ColumnName, Hours, timesheetDate, StringTable.StringTable.GetMessageText(67422))
        ElseIf strPayrollCategory.StartsWith(StringTable.StringTable.GetMessageText(133062)) Then
            csv.Employees(EmpIndex).AddGroup(strPayrollCategory.Substring(2), Job1, ColumnName, Hours, timesheetDate, StringTable.StringTable.GetMessageText(23586))
        Else
            csv.Employees(EmpIndex).AddGroup(strPayrollCategory, Job1, ColumnName, Hours, timesheetDate, "Units")
        End If

        Return True
    End Function
    ''' <summary>
    ''' Departments may be mapped to codes, and no title text is supplied for them.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return ""
    End Function
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function
    ''' <summary>
    ''' Timesheet columns may be mapped per staff member and take free-text codes, with an empty
    ''' title.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return ""
    End Function
    ''' <summary>
    ''' ForPartPeriod chooses the label for the first of the two fortnightly runs; otherwise the
    ''' label for the second run is returned.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "Fortnightly Pay Runs (first of two)"
        Else
            Return "Fortnightly Pay Runs (second of two)"
        End If
    End Function
    ''' <summary>
    ''' Describes the output as a CSV file, matching the file written by Finalise.
    ''' </summary>
    Public Function OutputType() As String Implements IAppInfo.OutputType
        Return ".csv file"
    End Function
    Public Function ShowDBSettingsButton() As Boolean Implements IAppInfo.ShowDBSettingsButton
        Return True
    End Function
    ''' <summary>
    ''' No code list is fetched; this returns True and leaves both lists untouched.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of clsPayCat), ByRef outTrackCats As List(Of clsPayCat)) As Boolean Implements IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements IAppInfo.AccrualTitle
        Return ""
    End Function
    Public Function AllowRefreshAccrualsList() As Boolean Implements IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As MyobSettings, SiteName As String, ByRef outAccruals As List(Of clsPayCat)) As Boolean Implements IAppInfo.RefreshAccrualsList
        Return True
    End Function
    ''' <summary>
    ''' Returns False and never uses the ChangeProgress delegate.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As delChangeProgress, FullSiteName As String) As Boolean Implements IAppInfo.UpdateProgressInternally
        Return False
    End Function
End Class
End Namespace
