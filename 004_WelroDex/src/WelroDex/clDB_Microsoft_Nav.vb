' Exports submitted timesheet hours as a tab-separated text file, one line per staff member,
' instead of connecting to a payroll database. Initialise keeps the owner form and output path,
' and Finish_Current_Store later builds the file from those and the submitted rows.
' Start_Next_Store only records the weekly flag. Nearly every other interface member is a
' fixed-value stub.
Imports ObsaTo.Core
Namespace WelroDex
Public Class clDB_Microsoft_Nav
    Implements PayrollExporter.IAppInfo
    ''' <summary>
    ''' Owner window for the overwrite prompt in Finish_Current_Store; set by Initialise.
    ''' </summary>
    Dim Form As System.Windows.Forms.Form

    ''' <summary>
    ''' Leading part of every output file path, taken unchanged from inoutPreviousPath in
    ''' Initialise.
    ''' </summary>
    Dim OutputPath As String
    ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Microsoft Nav"
        End Get
    End Property
    ''' <summary>
    ''' Returns False because the export is written to a text file in Finish_Current_Store, not
    ''' through a live connection.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function
    ''' <summary>
    ''' Keeps only the form and path; inoutPreviousPath is ByRef but is never reassigned, so the
    ''' caller's value is unchanged.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        Me.Form = Form
        OutputPath = inoutPreviousPath
        Return True
    End Function
	''' <summary>
	''' Transactions succeed without work, since nothing is written until Finish_Current_Store.
	''' </summary>
	Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
		Return True
	End Function
	''' <summary>
	''' Each entry is accepted and discarded. Hours are read again from useSubmit when the store
	''' finishes.
	''' </summary>
	Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As StaffListItem, payDetUse As PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
		Return True
	End Function
	Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
		Return True
	End Function
	''' <summary>
	''' Set by Start_Next_Store from its IsWeekly argument.
	''' </summary>
	Dim RunningWeekly As Boolean
	''' <summary>
	''' Builds the whole file in memory from useSubmit, then writes it in one call, so a failure
	''' leaves no partial export from this method.
	''' </summary>
	Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Dim StartDate As Date = useSubmit.TimeSheetStartDate
        ' The pay group in effect at the timesheet start date supplies the column positions used
        ' to index TotalColumnMinutes.
        Dim payUse As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(StartDate)

		' Path is OutputPath, the full site name, a space, the start date as "dd MMM" and ".txt",
		' e.g. site "North" starting 3 March gives "...North 03 Mar.txt" (month abbreviation
		' follows the current culture).
		Dim FileLoc As String = OutputPath & "" & FullSiteName & " " & useSubmit.TimeSheetStartDate.ToString("dd MMM") & ".txt"

        Dim UseBatch As String = ""
		Dim iSiteNum As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
		' A site name not in the list falls back to the first site's settings.
		If iSiteNum = -1 Then iSiteNum = 0
		Dim SeparatePayrollForSite As Boolean = _comodFiles.GarviDex.Sites(iSiteNum).SeparatePayrollForMainSite

        ' The batch filter is used only when both settings are on. Otherwise UseBatch keeps its
        ' initial value, and only mapped columns whose Batch equals it are counted.
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then
            UseBatch = _comodFiles.GarviDex.Sites(iSiteNum).PayGroupBatch
        End If

        Dim copyTxt As String = ""

        ' Each submitted row gives at most one output line. Rows with no matching staff entry, or
        ' with staff hidden from timesheets, are skipped.
        For iCount As Integer = 0 To useSubmit.Rows.Count - 1

            Dim FixedStaffNumber As String = ""

            Dim Submitted As clSubmitted.clRow = useSubmit.Rows(iCount)
            Dim FoundStaffIndex As Integer = useSubmit.Staff.IndexOf(Submitted.StaffCode, True)
            If FoundStaffIndex <> -1 Then
                Dim Member As clStaff.Entry = useSubmit.Staff(FoundStaffIndex)
                If Not Member.DoNotShowOnTimesheet Then
                    ' Every position from 1 to TimesheetColumnCount emits a field, even when
                    ' nothing maps to it, so fields stay aligned across lines.
                    For iTSCol As Integer = 1 To Mappings.TimesheetColumnCount
                        Dim Hours As Single = 0
                        ' A result of -1 means no mapped column sits at this position, and its
                        ' field is written as 0.
                        Dim iOrderNumber As Integer = Mappings.IndexOfOrderNumber(iTSCol)
                        If iOrderNumber <> -1 Then
                            If Mappings.TimesheetColumnOrder(iOrderNumber).Batch = UseBatch Then
                                ' A mapped column absent from this pay group also yields 0 hours.
                                Dim iCol As Integer = payUse.IndexOfColumn(Mappings.TimesheetColumnOrder(iOrderNumber).ColumnName)
                                If iCol <> -1 Then
                                    ' Minutes become hours, e.g. 450 minutes gives 7.5.
                                    Hours += Submitted.TotalColumnMinutes(iCol) / 60
                                End If
                            End If
                        End If

                        If FixedStaffNumber <> "" Then FixedStaffNumber &= vbTab
                        ' Positive hours get two decimals (7.5 becomes "7.50"). Zero or negative
                        ' values use plain ToString, so 0 becomes "0".
                        FixedStaffNumber &= If(Hours > 0, Format(Hours, "0.00").ToString, Hours.ToString)
                    Next
                    If copyTxt <> "" Then copyTxt &= vbCrLf
                    copyTxt &= 0 & vbTab & 0 & vbTab & Member.ExternalPayrollCode & vbTab & FixedStaffNumber
                End If
            End If

        Next

		' An existing file prompts the user with its path, and Cancel is the default button.
		' Cancel returns False without setting outError; OK lets the file be overwritten.
		If My.Computer.FileSystem.FileExists(FileLoc) AndAlso MessageDialogs.MessageBoxCompat.ShowMessage(Form, "" & FileLoc & "", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
            Return False
        End If

        Try
            ' Append is False, so the file is replaced. ASCII encoding turns non-ASCII characters,
            ' for example in payroll codes, into "?".
            My.Computer.FileSystem.WriteAllText(FileLoc, copyTxt, False, System.Text.ASCIIEncoding.ASCII)
        Catch ex As Exception
            ' The exception text is passed back to the caller through outError.
            outError = "" & ex.Message
            Return False
        End Try
        Return True
	End Function
	Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
		Return True
	End Function
	''' <summary>
	''' Only the weekly flag is stored; the file name is built later from OutputPath, not from
	''' FileName.
	''' </summary>
	Public Function Start_Next_Store(SiteName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
		RunningWeekly = IsWeekly
		Return True
	End Function
	''' <summary>
	''' The Read_ methods return True and leave their outputs as passed in.
	''' </summary>
	Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
		Return True
	End Function
	Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
		Return True
	End Function
	Public Function Read_Jobs(ByRef outResult As System.Collections.Generic.List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
		Return True
	End Function
	Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As System.Collections.Generic.List(Of String), PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
		Return True
	End Function
	Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
		Return True
	End Function
	''' <summary>
	''' Nothing to undo, because the file is written only at the end of Finish_Current_Store.
	''' </summary>
	Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

	End Sub
	Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As System.Collections.Generic.List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
		Return True
	End Function
	Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub
    ''' <summary>
    ''' Departments cannot be mapped to codes for this exporter.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function
	Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
		Return False
	End Function
	''' <summary>
	''' Always returns False and leaves both lists as passed in, matching
	''' AllowRefreshTimesheetColumnCodeList.
	''' </summary>
	Public Function RefreshTimesheetColumnCodeList(Form As System.Windows.Forms.Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
		Return False
	End Function
	''' <summary>
	''' Not part of the interface; always reports that no company file was chosen.
	''' </summary>
	Public Function GetCompanyFileForMapping(Form As System.Windows.Forms.Form, SiteName As String, ByRef outCoFile As String) As Boolean
		Return False
	End Function
    ''' <summary>
    ''' Timesheet columns are shown as free-text "Activity" entries, pluralised "Tasks", and cannot
    ''' be mapped per staff member.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = False
        FreeText = True
        Pluralised = "Tasks"

        Return "Activity"
    End Function
    ''' <summary>
    ''' Button text is given only for part-period runs.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "Create Activity File"
        Else
            Return ""
        End If
    End Function
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return ""
    End Function
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' FreeText is never assigned here, so it keeps the caller's value.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Accrual lists cannot be refreshed, matching AllowRefreshAccrualsList.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function
End Class
End Namespace
