' Turns a store's submitted timesheet into a CSV payroll import file by implementing the payroll
' exporter interface, where most members return fixed values or do nothing. Initialise must run
' first, since it keeps the owner form and the output folder. Start_Next_Store records the weekly
' flag for each store. Finish_Current_Store does the real work: for each visible staff row it
' converts minutes in each ordered timesheet column of the site's batch into hours, pairs them
' with a pay category, writes one line per employee, asks before overwriting an existing file,
' then saves it.
Imports System.Windows.Forms
Imports ObsaTo
Imports ObsaTo.Core
Imports System.IO
Imports WelroDex.clGroups

Namespace WelroDex
Public Class clDB_DralaTor
    Implements PayrollExporter.IAppInfo
    '   Uses MYOB to calculate payroll and BridaTo to write file imports.

    Private mForm                                              As System.Windows.Forms.Form
    Private mIsWeekly                                          As Boolean
    ''' <summary>
    ''' Folder that receives the CSV, copied from Initialise; the ByRef argument there is never
    ''' written back.
    ''' </summary>
    Private mPreviousPath                                      As String

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "DralaTor"
        End Get
    End Property

    ''' <summary>
    ''' No live connection is opened; output goes to a file, matching OutputType.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Keeps only the form and folder; Mappings and PeriodEndDate are not used here.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        mForm = Form
        mPreviousPath = inoutPreviousPath
        Return True
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Per-entry data is accepted and dropped; the file is built later from the submitted rows in
    ''' Finish_Current_Store instead.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, StaffEnt As StaffListItem, payDetUse As PayDetails, Rate As Single, Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, ByVal Hours As Single, ColumnNameOrAlias As String, ByVal ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Return True
    End Function

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return True
    End Function

    ''' <summary>
    ''' Returns False when the user cancels the overwrite prompt or the write throws (outError set);
    ''' otherwise True, even if no staff lines were produced.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, ByVal Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Dim tDate                                              As Date
        Dim PUse                                               As clGroups.clPayGroup
        Dim ToFile                                             As String
        Dim Contents                                           As String
        Dim BatchPos                                           As Integer
        Dim HinData                                            As Boolean
        Dim FoundPC                                            As String
        Dim SitePos                                            As Integer

        tDate = useSubmit.TimeSheetStartDate
        ' Pay group in force on the timesheet start date; its column list gives the index into
        ' each row's TotalColumnMinutes.
        PUse = _comodFiles.Groups.GetPayGroupAt(tDate)

        ' Folder Exports and site North give Exports\North followed by the start date as
        ' yyyy-MM-dd and .csv.
        ToFile = mPreviousPath & "\" & FullSiteName & " " & useSubmit.TimeSheetStartDate.ToString("yyyy-MM-dd") & ".csv"
        Contents = ""

        Dim Batch1 As String = ""
        SitePos = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
        ' An unknown site falls back to the first site's settings; an empty site list would make
        ' the next line throw.
        If SitePos = -1 Then SitePos = 0
        Dim SeparatePayrollForMainSite = _comodFiles.GarviDex.Sites(SitePos).SeparatePayrollForMainSite
        ' Batch1 stays empty unless both flags are set, and only column orders and mappings whose
        ' Batch equals Batch1 count below.
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then Batch1 = _comodFiles.GarviDex.Sites(SitePos).PayGroupBatch

        For I = 0 To useSubmit.Rows.Count - 1
            Dim Data                                           As String
            Data = ""
            Dim staffPos                                       As Integer
            staffPos = useSubmit.Staff.IndexOf(useSubmit.Rows(I).StaffCode, True)
            ' Staff not found, or flagged DoNotShowOnTimesheet, get no line at all.
            If staffPos <> -1 AndAlso useSubmit.Staff(staffPos).DoNotShowOnTimesheet = False Then
                Dim EmpCode                                        As String = useSubmit.Staff(staffPos).ExternalPayrollCode
                ' The group written out is only the first character of the pay group; an empty pay
                ' group makes Substring throw.
                Dim EmpGroup                                       As String = useSubmit.Staff(staffPos).PayGroup.Substring(0, 1)
                Dim CoFilePos                                      As Integer
                ' Company file is looked up by site, so it is the same for every line; with no
                ' match the field is left empty.
                CoFilePos = Mappings.IndexOfCompanyFile(SiteName)
                Dim CoFile                                         As String
                CoFile = ""
                If CoFilePos <> -1 Then
                    CoFile = Mappings.CompanyFiles(CoFilePos).CompanyFile
                End If

                ' Each slot C looks for the column order numbered C; slots with no entry or
                ' OrderNumber of zero or less add nothing, not even a separator.
                For C = 1 To Mappings.TimesheetColumnCount
                    Dim TotNormHours                               As Single = 0
                    Dim OrderPos                                   As Integer
                    OrderPos = Mappings.IndexOfOrderNumber(C)
                    If OrderPos <> -1 AndAlso Mappings.TimesheetColumnOrder(OrderPos).OrderNumber > 0 Then
                        ' A column order from another batch leaves TotNormHours at 0, so its hours
                        ' field is blank.
                        If Mappings.TimesheetColumnOrder(OrderPos).Batch = Batch1 Then
                            BatchPos = PUse.IndexOfColumn(Mappings.TimesheetColumnOrder(OrderPos).ColumnName)
                            If BatchPos <> -1 Then
                                ' Minutes become hours, e.g. 450 minutes gives 7.5, written as
                                ' 7.50.
                                TotNormHours += useSubmit.Rows(I).TotalColumnMinutes(BatchPos) / 60
                            End If
                        End If
                        ' The separator depends on C, not on earlier output, so if slot 1 is
                        ' skipped the data starts with a comma.
                        If C > 1 Then
                            Data = Data & ","
                        End If
                        ' Zero hours give an empty field rather than 0.00.
                        Data = Data & If(TotNormHours > 0, Format(TotNormHours, "0.00").ToString, "")

                        HinData = False
                        FoundPC = ""
                        ' Takes the first mapping that matches batch, column and the staff
                        ' member's full pay group; the loop stops there even if that mapping's
                        ' category is empty, so later duplicates are ignored.
                        For D = 0 To Mappings.Mappings.Count - 1
                            If Mappings.Mappings(D).Batch = Batch1 Then
                                If Mappings.Mappings(D).ColumnName = Mappings.TimesheetColumnOrder(OrderPos).ColumnName Then
                                    If useSubmit.Staff(staffPos).PayGroup = Mappings.Mappings(D).PayGroup Then
                                        If Mappings.Mappings(D).MYOBPayCategory <> "" Then
                                            HinData = True
                                            FoundPC = Mappings.Mappings(D).MYOBPayCategory
                                        End If
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        If HinData Then
                            ' The category is written only when hours are positive; the comma is
                            ' kept either way so fields stay aligned.
                            Data = Data & "," & If(TotNormHours > 0, FoundPC, "")
                        Else
                            ' With no category for this pay group, an empty field is still added
                            ' if any mapping for the column in this batch has a category, keeping
                            ' the line the same shape as for staff who do have one.
                            For ThisCol = 0 To Mappings.Mappings.Count - 1
                                If Mappings.Mappings(ThisCol).Batch = Batch1 Then
                                    If Mappings.Mappings(ThisCol).ColumnName = Mappings.TimesheetColumnOrder(OrderPos).ColumnName Then
                                        If Mappings.Mappings(ThisCol).MYOBPayCategory <> "" Then
                                            Data = Data & ","
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

                ' Lines are joined with newlines and the file has no trailing newline.
                If Contents <> "" Then
                    Contents = Contents & vbNewLine
                End If
                ' Line layout: employee code, the hours and category fields, company file, group
                ' letter; e.g. E01,7.50,WAGES,CO1,A for one slot.
                Contents = Contents & EmpCode & "," & Data & "," & CoFile & "," & EmpGroup
            End If

        Next

        Dim Response                 As DialogResult
        ' When the file is absent Response stays at its default, which is not Cancel, so the write
        ' goes ahead.
        If My.Computer.FileSystem.FileExists(ToFile) = True Then
            Response = MessageDialogs.MessageBoxCompat.ShowMessage(mForm, "File already exists." & vbNewLine & ToFile & vbNewLine & "Overwrite?", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, Nothing)
        End If
        If Response = DialogResult.Cancel Then
            Return False
        End If

        Try
            ' Overwrites rather than appends, encoded as ASCII, so non-ASCII characters in names
            ' or codes are replaced; no rows still gives an empty file.
            My.Computer.FileSystem.WriteAllText(ToFile, Contents, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' The exception message is handed back through outError for the caller to show.
            outError = "Error writing file." & vbNewLine & ex.Message
            Return False
        End Try

        Return True
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, payUse As clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' The weekly flag is stored per store; nothing else is prepared here.
        mIsWeekly = IsWeekly
        Return True
    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Nothing is written before Finish_Current_Store, so there is nothing to roll back.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' Departments cannot be mapped to codes for this output.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    ''' <summary>
    ''' Column codes are free text, so there is no list to refresh and
    ''' RefreshTimesheetColumnCodeList leaves its out lists untouched.
    ''' </summary>
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Not part of the interface; it always reports that no company file was chosen.
    ''' </summary>
    Public Function GetCompanyFileForMapping(Form As Form, SiteName As String, ByRef outCoFile As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Mappings are keyed by timesheet column only, not per staff member, and accept typed text.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = False
        FreeText = True
        Pluralised = "fields"
        Return "Fields"
    End Function

    ''' <summary>
    ''' The ampersand marks the C access key on the button caption.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim Caption                          As String
        Select Case ForPartPeriod
            Case True : Caption = "&Create Timesheet Import file"
            Case Else : Caption = "&Create Payroll Import file"
        End Select
        Return Caption
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "File"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' Returns an empty title and leaves FreeText as passed in.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Accruals are not supported, so nothing is loaded and False is returned.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function
End Class
End Namespace
