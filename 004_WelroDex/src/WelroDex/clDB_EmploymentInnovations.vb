' Implements the payroll exporter interface for a target that receives a CSV roster file instead
' of a live connection, so most members return fixed answers and the real work is in
' Finish_Current_Store and its helper GetDetailData. Initialise stores the owner form and output
' folder, and Start_Next_Store records whether the period is weekly. Finish_Current_Store then
' walks the submitted timesheet's rows, days and columns, asks GetDetailData for one
' comma-separated line per column and department, and writes the lot to a file named from the
' period end. Write_Timesheet accepts its data without using it, so the file comes entirely from
' the submitted timesheet. The three private fields carry state between calls, so Initialise and
' Start_Next_Store must run before Finish_Current_Store.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Namespace WelroDex
Public Class clDB_EmploymentInnovations
    Implements PayrollExporter.IAppInfo

#Region "Core required functionality"
    ''' <summary>
    ''' Owner window for the overwrite prompt and the write-failure message; set by Initialise.
    ''' </summary>
    Private _form As Form
    ''' <summary>
    ''' Set by Start_Next_Store; decides whether the file name date is 6 or 13 days after the week
    ''' start.
    ''' </summary>
    Private _UseWeeklyTimeSheet As Boolean
    ''' <summary>
    ''' Output folder copied from the path given to Initialise; nothing is written back through that
    ''' ByRef argument.
    ''' </summary>
    Private _Path As String
    Private _AppTitle As String

    Public Sub New()
        ' The title feeds every caption, button text, output type and message this class returns.
        _AppTitle = "Employment Innovations"
    End Sub

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return _AppTitle
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        ' False because output goes to a file, with no database or service connection.
        Return False
    End Function

    ''' <summary>
    ''' Only keeps the form and folder; mappings and period end are ignored, and it always returns
    ''' True.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        _form = Form
        _Path = inoutPreviousPath
        Return True
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Each timesheet line is accepted and discarded; the CSV is built later from the submitted
    ''' timesheet in Finish_Current_Store.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Return True
    End Function

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return True
    End Function

    ''' <summary>
    ''' Builds the whole CSV in memory and writes it once, returning False if the user declines to
    ''' overwrite an existing file or if the write fails.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments,
                                   Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Dim WeekStartDate As Date = useSubmit.TimeSheetStartDate

        ' Pay group in effect at the week start; it is the fallback when resolving each employee's
        ' group and is passed on to the mapping lookup.
        Dim payUse As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(WeekStartDate)
        Dim Path As String = _Path


        Dim UseBatch As String = Nothing
        Dim SiteIndex As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
        ' A site name not in the site list falls back to the first site, so its settings are used
        ' instead of failing.
        If SiteIndex = -1 Then SiteIndex = 0 'CHR-84 & CHR-111
        Dim SeparatePayrollForMainSite As String = _comodFiles.GarviDex.Sites(SiteIndex).SeparatePayrollForMainSite
        ' A batch key is set only when both batch flags are on; otherwise it stays Nothing and is
        ' still used as the key for the customised award batch in GetDetailData.
        If _comodFiles.GarviDex.UsePayGroupBatches Then
            If _comodFiles.GarviDex.MYOBByBatch Then
                UseBatch = _comodFiles.GarviDex.Sites(SiteIndex).PayGroupBatch
            End If
        End If

        Dim CSVText As String = ""
        ' The header line is written as it stands, ahead of the detail lines.
        CSVText = "Pay Employee No., Start Date, Start Time, End Date, End Time, Breaks, Rostered Hours, Activity Code, Shift Type, Shift Link, Site ID"

        Dim dataText As String = ""
        Dim outText As String

        ' Rows are skipped when the staff code is not in the staff list, when the staff member is
        ' hidden from timesheets, or when no pay group resolves for them.
        For Rw As Integer = 0 To useSubmit.Rows.Count - 1
            Dim IndEmp As Integer = useSubmit.Staff.IndexOf(useSubmit.Rows(Rw).StaffCode, True)
            If IndEmp <> -1 Then
                If Not useSubmit.Staff(IndEmp).DoNotShowOnTimesheet Then
                    Dim payUseForEmp As clGroups.clGroup = _comodMain.GetPayGroup(useSubmit.Staff, useSubmit.Staff(IndEmp).Code, payUse)

                    Dim ShouldAdd As Boolean = True
                    If payUseForEmp IsNot Nothing Then

                        ' A group marked not for payroll still contributes only if it also shows
                        ' on payroll reports; every other group keeps ShouldAdd True.
                        If payUseForEmp.NotToPayroll Then
                            ShouldAdd = payUseForEmp.ShowOnPayrollReports
                        End If

                        If ShouldAdd Then
                            ' Rows whose split-column minutes and adjustments total zero produce
                            ' no lines at all.
                            If useSubmit.Rows(Rw).GetSplitColumnMinutesAndAdjustments(useSubmit.Columns) <> 0 Then
                                For Dy As Integer = 0 To useSubmit.Rows(Rw).Days.Count - 1
                                    ' Days with no paid splits are skipped, which also ensures
                                    ' GetDetailData can read the first and last paid split.
                                    If useSubmit.Rows(Rw).Days(Dy).PaidSplits.Count > 0 Then
                                        ' The day index is an offset from the week start, so Dy =
                                        ' 3 is the fourth day of the period.
                                        Dim dtStart As Date = WeekStartDate.AddDays(Dy)

                                        ' Distinct departments across the day's paid splits, in
                                        ' first-seen order; splits in Bar, Kitchen, Bar give Bar
                                        ' then Kitchen, so each department gets at most one line
                                        ' per column.
                                        Dim usedDepartmentsToday As New List(Of String)
                                        For Spl As Integer = 0 To useSubmit.Rows(Rw).Days(Dy).PaidSplits.Count - 1
                                            Dim useDepartment As String = useSubmit.Rows(Rw).Days(Dy).PaidSplits(Spl).Department
                                            If usedDepartmentsToday.Contains(useDepartment) = False Then
                                                usedDepartmentsToday.Add(useDepartment)
                                            End If
                                        Next

                                        For Col As Integer = 0 To useSubmit.Columns.Count - 1

                                            Dim useDataText As String = ""

                                            ' A line break goes in before this column's text only
                                            ' when the column has non-zero minutes across all
                                            ' departments and earlier text already exists.
                                            If useSubmit.Rows(Rw).Days(Dy).GetSplitColumnMinutes(Col, "") / 60 <> 0 Then
                                                If dataText <> "" Then dataText &= vbCrLf
                                            End If

                                            If usedDepartmentsToday.Count = 0 Then
                                                dataText &= GetDetailData(useSubmit, RunningParallel, Mappings, Rw, Dy, Col, "", IndEmp, payUseForEmp, SiteName, UseBatch, SeparatePayrollForMainSite, Departments, dtStart, payUse)
                                            Else
                                                ' One line per department, joined with line breaks;
                                                ' a department with zero hours returns empty text
                                                ' and adds no separator.
                                                For lp As Integer = 0 To usedDepartmentsToday.Count - 1
                                                    Dim deptText As String = GetDetailData(useSubmit, RunningParallel, Mappings, Rw, Dy, Col, usedDepartmentsToday(lp), IndEmp, payUseForEmp, SiteName, UseBatch, SeparatePayrollForMainSite, Departments, dtStart, payUse)
                                                    If useDataText <> "" AndAlso deptText <> "" Then useDataText &= vbCrLf
                                                    useDataText &= deptText
                                                Next
                                                dataText &= useDataText
                                            End If

                                        Next
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The header is followed by the accumulated detail lines as a single block.
        CSVText &= vbCrLf & dataText

        ' Makes sure the folder ends in a backslash before the file name is appended.
        If Path.Substring(Path.Length - 1) <> "\" Then Path &= "\"

        ' The name uses the period end: week start plus 6 days when weekly, plus 13 otherwise, as
        ' yyyyMMdd with a fixed suffix; a weekly period starting on the 1st of a month is named
        ' for the 7th.
        outText = Path & "\" & Format(WeekStartDate.AddDays(IIf(_UseWeeklyTimeSheet, 6, 13)), "yyyyMMdd") & "-EI-Roster.csv"
        ' An existing file triggers a prompt whose default is Cancel; cancelling returns False and
        ' leaves the file untouched.
        If My.Computer.FileSystem.FileExists(outText) Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(_form, vbCrLf & vbCrLf & "The " & _AppTitle & " file:" & vbCrLf & vbCrLf & outText & vbCrLf & vbCrLf & "already exists, would you like to over write it?", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Return False
        End If

        Try
            ' Overwrites rather than appends, in ASCII, so characters outside ASCII cannot be
            ' written as themselves.
            My.Computer.FileSystem.WriteAllText(outText, CSVText, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' The exception text is shown to the user, and False tells the caller the store did
            ' not finish.
            MessageDialogs.MessageBoxCompat.ShowMessage(_form, vbCrLf & vbCrLf & "Failed to write " & _AppTitle & " CSV file, error message: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Builds one CSV line for a row, day and column, limited to SplitDepartment, and returns empty
    ''' text when that department has no hours in the column.
    ''' </summary>
    Private Function GetDetailData(useSubmit As clSubmitted, RunningParallel As Boolean, Mappings As clGlobalSettings.MyobSettings, Rw As Integer, Dy As Integer, Col As Integer, SplitDepartment As String, IndEmp As Integer, payUseForEmp As clGroups.clGroup, SiteName As String, UseBatch As String, SeparatePayrollForMainSite As String, Departments As clDepartments, dtStart As Date, payUse As clGroups.clPayGroup) As String
        Dim useDataText As String = ""

        ' Start and end times come from the first and last paid splits of the day, so any breaks
        ' between splits are not shown. The start time is placed on the roster day's own date, and
        ' an end time earlier than the start is moved to the following day.
        Dim dtStartTime As Date = DateTime.ParseExact(dtStart.Date.ToString("dd/MM/yyyy") & " " & Convert.ToDateTime(useSubmit.Rows(Rw).Days(Dy).PaidSplits(0).Span.StartTime.ToString(False, False)).ToString("hh:mm tt"), "dd/MM/yyyy hh:mm tt", System.Globalization.CultureInfo.InvariantCulture)
        Dim dtEndTime As Date = DateTime.ParseExact(dtStart.Date.ToString("dd/MM/yyyy") & " " & Convert.ToDateTime(useSubmit.Rows(Rw).Days(Dy).PaidSplits(useSubmit.Rows(Rw).Days(Dy).PaidSplits.Count - 1).Span.EndTime.ToString(False, False)).ToString("hh:mm tt"), "dd/MM/yyyy hh:mm tt", System.Globalization.CultureInfo.InvariantCulture)
        If dtEndTime < dtStartTime Then dtEndTime = dtEndTime.AddDays(1)

        ' Minutes become hours; 450 minutes gives 7.5.
        Dim dblHours As Single = useSubmit.Rows(Rw).Days(Dy).GetSplitColumnMinutes(Col, SplitDepartment) / 60
        ' Empty text here is what callers test to skip the line and its separator.
        If dblHours = 0 Then Return useDataText

        ' The award comes from the timesheet or the server, looked up through the batch key chosen
        ' in Finish_Current_Store.
        Dim useAward As ObsaTo.Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(useSubmit, _comodFiles.CustomisedAwardBatches.Items(UseBatch).CustomisedAward)
        ' Hourly rate is the department's wage for the column divided by its hours; a wage of 180
        ' over 7.5 hours gives 24.
        Dim dblPay As Single = useSubmit.Rows(Rw).Days(Dy).GetDepartmentColumnWage(SplitDepartment, Col, False, useSubmit.Columns, useAward) / dblHours

        Dim blnIsLeave As Boolean = False
        Dim useRate As String = ""
        ' The mapped code for this column comes from the mapping lookup using site, batch, staff
        ' member, group name and column name, with surrounding spaces trimmed.
        useRate = _comodDBMappings.GetDBMapping(payUse, RunningParallel, UseBatch, SiteName, SeparatePayrollForMainSite, useSubmit.Staff(IndEmp), Mappings, payUseForEmp.Name, useSubmit.Columns(Col).NameOrAlias(), blnIsLeave).Trim

        Dim useDataRate As String = ""
        ' Leave columns put LEAVE in their own field; all other columns leave it empty.
        If useSubmit.Columns(Col).isLeave Then
            useDataRate = "LEAVE"
        End If

        ' Allowance lines carry no times: setting both to Date.MinValue makes the time fields
        ' below blank.
        If useRate = "ALLOWANCE" Then
            dtStartTime = Date.MinValue
            dtEndTime = Date.MinValue
        End If

        Dim useIndex As Integer = Mappings.IndexOfCompanyFile(SiteName)
        ' An unmatched site falls back to the first company file entry.
        If useIndex = -1 Then useIndex = 0

        Dim MultiplierIndex As Integer = -1
        ' Departments are looked up only when the department feature is on; otherwise no job is
        ' added.
        If _comodFiles.Depts.Use Then
            MultiplierIndex = Departments.IndexOf(SplitDepartment)
        End If

        Dim jobUse As String = ""
        If MultiplierIndex <> -1 Then
            ' Parallel runs take the department's parallel job rather than its usual one.
            If RunningParallel Then
                jobUse = Departments.Items(MultiplierIndex).ParallelMYOBJob
            Else
                jobUse = Departments.Items(MultiplierIndex).MYOBJob
            End If
        End If

        ' Field order is mapped code, external payroll code, company file, leave marker, hours,
        ' rate, start, end and export date.
        useDataText = useDataText & useRate
        useDataText = useDataText & "," & useSubmit.Staff(IndEmp).ExternalPayrollCode
        ' An empty company file is written as the text null, and a job is appended in the same
        ' field after an opening parenthesis.
        useDataText = useDataText & "," & If(String.IsNullOrEmpty(Mappings.CompanyFiles(useIndex).CompanyFile), "null", Mappings.CompanyFiles(useIndex).CompanyFile)
        useDataText = useDataText & If(jobUse <> "", "(" & jobUse, "")
        useDataText = useDataText & "," & useDataRate
        useDataText = useDataText & "," & CStr(dblHours)
        useDataText = useDataText & "," & CStr(dblPay)
        ' Times equal to Date.MinValue, which only allowance lines get, are written as empty
        ' fields.
        useDataText = useDataText & "," & If(dtStartTime.ToString = Date.MinValue.ToString, "", dtStartTime.ToString("dd/MM/yyyy hh:mm tt"))
        useDataText = useDataText & "," & If(dtEndTime.ToString = Date.MinValue.ToString, "", dtEndTime.ToString("dd/MM/yyyy hh:mm tt"))
        ' The last field is the date the export runs, not the roster date.
        useDataText = useDataText & "," & Now.Date.ToString("dd/MM/yyyy")

        Return useDataText
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' Only the weekly flag is kept; file name, credentials and the other arguments are
        ' ignored.
        _UseWeeklyTimeSheet = IsWeekly
        Return True
    End Function
#End Region

#Region "Data required if we're reading data from the database"
    ''' <summary>
    ''' Like the other read members in this region, it returns True without filling its output
    ''' arguments.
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

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Nothing to undo, because the file is written only at the end of Finish_Current_Store.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    ''' <summary>
    ''' No staff records are written; it reports success without acting.
    ''' </summary>
    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub

#Region "Departments / cost centres"
    ''' <summary>
    ''' Lets departments map to free codes, titled as the app title followed by Job.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return _AppTitle & " " & "Job"
    End Function
#End Region

#Region "Leave / wages / rates"
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        ' Column codes cannot be refreshed, so RefreshTimesheetColumnCodeList returns False
        ' without filling its lists.
        Return False
    End Function

    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, _
                                                       SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Not part of the interface; always reports no company file chosen.
    ''' </summary>
    Public Function GetCompanyFileForMapping(Form As Form, SiteName As String, ByRef outCoFile As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Column mapping can be set per staff member and typed freely, with singular and plural titles
    ''' built from the app title.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = _AppTitle & " Allowances"
        Return _AppTitle & " Allowance"
    End Function

    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim result As String
        ' Part-period runs get their own button caption; both captions end with the app title.
        If ForPartPeriod Then
            result = "Part Period Payroll - " & _AppTitle
        Else
            result = "Payroll - " & _AppTitle
        End If
        Return result
    End Function
#End Region

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        ' Used as the description of what this exporter produces.
        Return _AppTitle & " file"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return False
    End Function

#Region "Accruals"
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        ' No accrual title, and FreeText is left as the caller passed it.
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        ' Accruals cannot be refreshed, so RefreshAccrualsList returns False without filling its
        ' list.
        Return False
    End Function

    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function
#End Region

End Class
End Namespace
