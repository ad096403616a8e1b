' Exports submitted timesheets for Sympac by appending rows to a CSV file in a chosen folder. The
' class has no database connection: Initialise fixes the output folder, prompting for one if none
' is remembered. Start_Next_Store records the file-name stem and whether the period is weekly.
' Finish_Current_Store then uses both to name the file and writes that store's rows.
' Start_Next_Store must run before Finish_Current_Store for each store, or the previous store's
' stem and period length are reused. Most other interface members report success or return fixed
' values without doing anything.
Namespace WelroDex
''' <summary>
''' Output-only implementation of the payroll exporter interface. Its state is the four fields
''' below, which carry values from Initialise and Start_Next_Store into Finish_Current_Store.
''' </summary>
Public Class clDB_Sympac
    Implements PayrollExporter.IAppInfo

#Region "Accessors"
    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Sympac"
        End Get
    End Property

    ''' <summary>
    ''' False tells the caller there is no direct connection; all output goes through a file.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function
#End Region

#Region "Functions"

    ''' <summary>
    ''' Owner window for the folder dialog and for the write-error message.
    ''' </summary>
    Dim mForm As Form
    ''' <summary>
    ''' Output folder from Initialise; Finish_Current_Store adds a trailing backslash before
    ''' building the file path.
    ''' </summary>
    Dim mCompanyFolder As String
    ''' <summary>
    ''' Set by Start_Next_Store; it picks a 6-day or 13-day offset for the date in the file name.
    ''' </summary>
    Dim mForWeekly As Boolean
    ''' <summary>
    ''' File-name stem from Start_Next_Store's FileName argument; it goes before the period-end
    ''' date.
    ''' </summary>
    Dim mLoadedCompanyFolder As String

    ''' <summary>
    ''' Prompts only when no folder is remembered. The chosen folder is also written back through
    ''' inoutPreviousPath, so the caller can pass it in next time and skip the dialog.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        mForm = Form
        mCompanyFolder = inoutPreviousPath
        Dim Browser As FolderBrowserDialog
        If mCompanyFolder Is Nothing OrElse mCompanyFolder = "" Then

            Browser = New FolderBrowserDialog
            Browser.Description = "Select the Sympac Import CSV file folder..."
            ' Cancelling stops the export before any folder is stored.
            If Browser.ShowDialog(mForm) = DialogResult.Cancel Then Return False
            inoutPreviousPath = Browser.SelectedPath
            mCompanyFolder = Browser.SelectedPath

        End If

        Initialise = True

    End Function

    ''' <summary>
    ''' There is nothing to open, so this always reports success.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction

        Begin_Transaction = True

    End Function

    ''' <summary>
    ''' Rows are not written one timesheet at a time; Finish_Current_Store builds the whole file
    ''' from the submitted data. This call only reports success.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String,
                                    ByVal RegisteredStore As String,
                                    ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                    ByVal Mappings As clGlobalSettings.MyobSettings,
                                    ByVal StaffEnt As ObsaTo.Core.StaffListItem,
                                    ByVal payDetUse As ObsaTo.Core.PayDetails,
                                    ByVal Rate As Single,
                                    ByVal Multiplier As Single,
                                    ByVal FixedRate As Single,
                                    ByVal EmpRecID As String,
                                    ByVal PayrollCategory As String,
                                    ByVal TimesheetDate As Date,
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

        Return True

    End Function

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally

        Return True

    End Function

    ''' <summary>
    ''' Builds one CSV line per staff member, column and (optionally) day with a nonzero total, then
    ''' appends them to the period file. A failed write shows a message and returns False.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String,
                                         ByVal FullSiteName As String,
                                         ByVal RunningParallel As Boolean,
                                         ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                         ByVal Mappings As clGlobalSettings.MyobSettings,
                                         ByVal useSubmit As clSubmitted,
                                         ByVal Success As Boolean,
                                         ByVal ComparisonOnly As Boolean,
                                         ByVal Departments As clDepartments,
                                         ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance),
                                         ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        Dim PayGroup As clGroups.clPayGroup

        ' The pay group is chosen from the timesheet start date; it is passed to GetPayGroup for
        ' each staff member and to the code mapping.
        PayGroup = _comodFiles.Groups.GetPayGroupAt(useSubmit.TimeSheetStartDate)
        Dim CompanyFile As String = mCompanyFolder

        Dim Ind As Integer

        Dim PayGroupBatch As String = Nothing
        Ind = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
        ' An unknown site name falls back to the first site's settings instead of failing.
        If Ind = -1 Then Ind = 0
        Dim UseSeparateSiteCompany = _comodFiles.GarviDex.Sites(Ind).SeparatePayrollForMainSite
        ' A pay group batch is passed to the mapping only when both batch settings are on;
        ' otherwise it stays Nothing.
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then
            PayGroupBatch = _comodFiles.GarviDex.Sites(Ind).PayGroupBatch
        End If

        If CompanyFile.Substring(CompanyFile.Length - 1) <> "\" Then CompanyFile &= "\"

        ' Name is folder\stem_yyyy_MM_dd.csv, using the start date plus 6 days when weekly or plus
        ' 13 otherwise. That is the last day of a 7- or 14-day period, so all stores in a period
        ' share a file when they share a stem.
        Dim FileToWrite As String = CompanyFile & mLoadedCompanyFolder & "_" & Format(useSubmit.TimeSheetStartDate.AddDays(If(mForWeekly, 6, 13)), "yyyy_MM_dd") & ".csv"

        Dim strHdr As String = ""
        ' The column header goes in only when the file is new. For an existing file a line break
        ' is used instead, so the appended rows start on a fresh line.
        If My.Computer.FileSystem.FileExists(FileToWrite) = False Then
            strHdr = "Employee_or_Position_ID,Organisation_Unit_Code,Calculation_Start_Date,Calculation_End_Date,Calculation_Amount" & vbCrLf
        Else
            strHdr = vbCrLf
        End If
        Dim strOut As String = ""

        For Submitted = 0 To useSubmit.Rows.Count - 1

            Dim ind3 As Integer
            Dim StaffCode As String = useSubmit.Rows(Submitted).StaffCode

            ' Rows whose staff code is not in the submitted staff list are skipped.
            ind3 = useSubmit.Staff.IndexOf(StaffCode, True)
            If ind3 <> -1 Then


                ' Staff flagged to be hidden on the timesheet are left out of the export.
                If useSubmit.Staff(ind3).DoNotShowOnTimesheet Then Continue For

                Dim PayGroupUse As clGroups.clGroup = GetPayGroup(useSubmit.Staff, useSubmit.Staff(ind3).Code, CType(PayGroup, clGroups.clPayGroup))

                ' Despite its name, True here lets the row through. It stays True unless the
                ' group's NotToPayroll is set and ShowOnPayrollReports is False. Staff with no pay
                ' group are skipped entirely.
                Dim NotToPayroll As Boolean = True
                If PayGroupUse IsNot Nothing Then
                    If PayGroupUse.NotToPayroll Then NotToPayroll = PayGroupUse.ShowOnPayrollReports

                    If NotToPayroll Then
                        ' Only rows for which this call returns True are exported; both branches
                        ' below use the split minutes and adjustments it prepares.
                        If useSubmit.Rows(Submitted).GetSplitColumnMinutesAndAdjustments(useSubmit.Columns) Then

                            ' Per-day mode writes one line per day and column, dated with that
                            ' day. Otherwise one line per column covers the whole period with the
                            ' date left empty.
                            If Mappings.AllocTSToDay Then
                                ' Marks columns whose positive adjustment has already been added,
                                ' so it lands on just one day.
                                Dim MaxOut(0 To useSubmit.Columns.Count - 1) As Boolean
                                ' What is still to be taken off for each column's negative
                                ' adjustment. It is a copy, so the submitted timesheet keeps its
                                ' adjustments.
                                Dim AdjustLeft(0 To useSubmit.Columns.Count - 1) As Single
                                For ColInd = 0 To useSubmit.Columns.Count - 1
                                    AdjustLeft(ColInd) = useSubmit.Rows(Submitted).Adjustments(ColInd)
                                Next

                                ' Day index d maps to the timesheet start date plus d days. Days
                                ' without paid splits are skipped and take none of the adjustment.
                                For Days = 0 To useSubmit.Rows(Submitted).Days.Count - 1
                                    If useSubmit.Rows(Submitted).Days(Days).PaidSplits.Count > 0 Then
                                        Dim DayStart As Date = useSubmit.TimeSheetStartDate.AddDays(Days)
                                        For ColInd = 0 To useSubmit.Columns.Count - 1
                                            If useSubmit.Columns(ColInd).DoNotFeedToPayroll = False Then

                                                ' The column's split minutes divided by 60, on the
                                                ' same scale as the adjustments they are combined
                                                ' with.
                                                Dim Mins As Single = useSubmit.Rows(Submitted).Days(Days).GetSplitColumnMinutes(ColInd, "") / 60
                                                Dim AdjustHrs As Single = AdjustLeft(ColInd)
                                                ' A positive adjustment goes entirely onto the first
                                                ' day processed for the column. Example: +2 with 3
                                                ' on that day gives 5, and later days get nothing
                                                ' extra. A fully used negative adjustment leaves 0,
                                                ' which also falls here and adds nothing.
                                                If AdjustHrs >= 0 Then
                                                    Mins += If(MaxOut(ColInd), 0, AdjustHrs)
                                                    MaxOut(ColInd) = True
                                                Else
                                                    ' A negative adjustment is taken from successive
                                                    ' days until used up. Example: -5 against 3 on day
                                                    ' one gives 0 with -2 left; 4 on the next day then
                                                    ' gives 2 and clears the remainder.
                                                    If Mins + AdjustHrs < 0 Then
                                                        AdjustLeft(ColInd) += Mins
                                                        Mins = 0
                                                    Else
                                                        Mins += AdjustHrs
                                                        AdjustLeft(ColInd) = 0
                                                    End If
                                                End If

                                                ' Single converts to Boolean as nonzero, so zero
                                                ' totals are skipped. Negative totals are still
                                                ' written.
                                                If Mins Then
                                                    If strOut <> "" Then strOut &= vbCrLf
                                                    Dim IsITL As Boolean = False
                                                    Dim ThisDB = ""
                                                    ' The organisation unit field is the trimmed mapping
                                                    ' for this staff member, pay group, site and column
                                                    ' name.
                                                    ThisDB = _comodDBMappings.GetDBMapping(PayGroup, RunningParallel, PayGroupBatch, SiteName, UseSeparateSiteCompany, useSubmit.Staff(ind3), Mappings, PayGroupUse.Name, useSubmit.Columns(ColInd).Name, IsITL).Trim
                                                    Dim ThisCo As Integer = _comodFiles.GlobalSettings.MYOB.IndexOfCompanyFile(SiteName)
                                                    strOut &= useSubmit.Staff(ind3).ExternalPayrollCode & "," & ThisDB & "," & DayStart.ToString("yyyy-MM-dd") & "," & Format(Mins, "0.00")
                                                End If
                                            End If
                                        Next
                                    End If
                                Next

                            Else

                                For ColInd = 0 To useSubmit.Columns.Count - 1
                                    If useSubmit.Columns(ColInd).DoNotFeedToPayroll = False Then

                                        Dim Mins As Single = useSubmit.Rows(Submitted).GetSplitColumnMinutes(ColInd, "") / 60
                                        ' In whole-period mode the column's adjustment is simply
                                        ' added to its total, with no spreading across days.
                                        Mins += useSubmit.Rows(Submitted).Adjustments(ColInd)

                                        If Mins Then
                                            If strOut <> "" Then strOut &= vbCrLf
                                            Dim IsITL As Boolean = False
                                            Dim ThisDB = ""
                                            ThisDB = _comodDBMappings.GetDBMapping(PayGroup, RunningParallel, PayGroupBatch, SiteName, UseSeparateSiteCompany, useSubmit.Staff(ind3), Mappings, PayGroupUse.Name, useSubmit.Columns(ColInd).Name, IsITL).Trim
                                            Dim ThisCo As Integer = _comodFiles.GlobalSettings.MYOB.IndexOfCompanyFile(SiteName)
                                            strOut &= useSubmit.Staff(ind3).ExternalPayrollCode & "," & ThisDB & "," & "," & Format(Mins, "0.00")

                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The header, or the separating line break, is always written, even when no row produced
        ' output.
        strOut = strHdr & strOut
        Try
            ' Append mode adds to an existing period file instead of replacing it; the text is
            ' written as ASCII.
            My.Computer.FileSystem.WriteAllText(FileToWrite, strOut, True, System.Text.Encoding.ASCII)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(mForm, "Error writing file: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

        Finish_Current_Store = True

    End Function

    ''' <summary>
    ''' Nothing is held open, so committing only reports success.
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction

        Commit_Transaction = True

    End Function

    ''' <summary>
    ''' Only the weekly flag and the file-name stem are kept; they are read later by
    ''' Finish_Current_Store when it names the file.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String,
                                     ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                     ByVal Mappings As clGlobalSettings.MyobSettings,
                                     ByVal payUse As clGroups.clPayGroup,
                                     ByVal FileName As String,
                                     ByVal UserID As String,
                                     Password As String,
                                     ByVal IsWeekly As Boolean,
                                     ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

        mForWeekly = IsWeekly
        mLoadedCompanyFolder = FileName
        Start_Next_Store = True

    End Function

    ''' <summary>
    ''' No base hourly item is read; outResult is left as the caller passed it.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String,
                                          ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name

        Read_Base_Hourly_Name = True

    End Function

    ''' <summary>
    ''' Existing timesheets are not read back; outResult is left unchanged and success is reported.
    ''' </summary>
    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

        Read_Current_Timesheets = True

    End Function

    ''' <summary>
    ''' No job list is read; outResult is left as passed.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

        Read_Jobs = True

    End Function

    ''' <summary>
    ''' No salary or wage items are read; the list is left as passed.
    ''' </summary>
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items

        Read_Salary_Wage_Items = True

    End Function

    ''' <summary>
    ''' Staff details are not read from Sympac; outResult stays as passed.
    ''' </summary>
    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details

        Read_Staff_Details = True

    End Function

    ''' <summary>
    ''' Empty: no member of this class writes anything before Finish_Current_Store, so there is
    ''' nothing to undo here.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter. _
        IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    ''' <summary>
    ''' Staff records are not written; success is reported so the export can continue.
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record

        Write_Staff_Record = True

    End Function

    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

        'nothing
    End Sub

    ''' <summary>
    ''' An empty title with mapping set to False turns off department-to-code mapping for this
    ''' output.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle

        outAllowMappingDepartmentsToCodes = False
        Return ""

    End Function

    ''' <summary>
    ''' False together with RefreshTimesheetColumnCodeList returning False means column codes are
    ''' never fetched; they are typed in as free text instead.
    ''' </summary>
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList

        Return False

    End Function

    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

        Return False

    End Function

    ''' <summary>
    ''' Not part of the interface; it always reports that no company file is available.
    ''' </summary>
    Public Function GetCompanyFileForMapping(ByVal Form As Form, ByVal SiteName As String, ByRef outCoFile As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Column codes can be mapped per staff member and are entered as free text, labelled "Payroll
    ''' Code" (plural "Payroll Codes").
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle

        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "Payroll Codes"
        Return "Payroll Code"

    End Function

    ''' <summary>
    ''' The wording depends only on whether the export covers part of a period.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText

        If ForPartPeriod Then
            Return "Create Sympac upload .csv file for staff timesheets..."
        Else
            Return "Create Sympac upload .csv file..."
        End If

    End Function

    ''' <summary>
    ''' Reports that the output of this exporter is a file.
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType

        Return "File"

    End Function

    ''' <summary>
    ''' No database settings apply, so the settings button is hidden.
    ''' </summary>
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton

        Return False

    End Function

    ''' <summary>
    ''' An empty title with no list refresh (below) means no accrual mapping; FreeText is not set.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Accruals are never fetched; outAccruals is left as passed.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

#End Region

End Class
End Namespace
