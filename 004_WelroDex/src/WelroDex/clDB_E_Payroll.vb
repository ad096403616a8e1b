' Collects payroll hours during an export and writes them, one site at a time, as a tab-separated
' text file. The exporter calls Initialise to record the owner form and period end date, then
' calls Write_Timesheet for each entry. Write_Timesheet finds or creates a group keyed by staff
' code and payroll code in the private store, then merges the hours into a line for each category
' and job pair. Finish_Current_Store renders every group and writes the file, while the rollback
' path discards the groups; both paths clear the shared group list so the next site starts empty.
' Most other interface members return fixed answers, or report success without reading or writing
' anything.
Namespace WelroDex
Public Class clDB_E_Payroll
    Implements PayrollExporter.IAppInfo
    ''' <summary>
    ''' _store is the only state shared by Write_Timesheet, Finish_Current_Store and the rollback.
    ''' It lives as long as this object, and only its group list is cleared between sites, so the
    ''' period end date carries over.
    ''' </summary>
    Private _store As New PayrollStore

    ''' <summary>
    ''' Keeps groups in insertion order, and the rows of the file follow that order.
    ''' </summary>
    Private Class PayrollStore
        Public _payCodeGroups As New List(Of PayCodeGroup)
        Public _periodEndDate As Date
        Public Class PayCodeGroup
            Public StaffCode As String
            Public PayrollCode As String
            ''' <summary>
            ''' Holds one entry for each distinct category and job pair, because AddHours merges
            ''' repeats.
            ''' </summary>
            Public _lines As New List(Of PayLine)
            Public Class PayLine
                Public JobName As String
                Public ExternalPayrollCode As String
                Public PayCategory As String
                Public Hours As Single
                Public Rate As Single
                ''' <summary>
                ''' Takes job before category, unlike AddHours, which takes category first; callers
                ''' must keep the two orders apart.
                ''' </summary>
                Sub New(job As String, category As String, hoursWorked As Single, externalCode As String, payRate As Single)
                    JobName = job
                    PayCategory = category
                    Hours = hoursWorked
                    ExternalPayrollCode = externalCode
                    Rate = payRate
                End Sub
            End Class
            ''' <summary>
            ''' Searches linearly for a line with the same category and job. A match only adds to
            ''' Hours and keeps the first externalCode and rate; for example, 3.25 hours and then
            ''' 4.5 hours at a different rate give one line of 7.75 at the first rate.
            ''' </summary>
            Public Sub AddHours(category As String, job As String, hoursWorked As Single, externalCode As String, payRate As Single)
                For m As Integer = 0 To _lines.Count - 1
                    If _lines(m).PayCategory = category Then
                        If _lines(m).JobName = job Then
                            _lines(m).Hours += hoursWorked
                            Exit Sub
                        End If
                    End If
                Next
                _lines.Add(New PayLine(job, category, hoursWorked, externalCode, payRate))
            End Sub
            Public Function BuildSummary() As String
                Dim b As Boolean
                Dim str As String = ""
                ' Fills the rate column only if at least one site in _comodFiles.GarviDex.Sites
                ' has MaintainWageRates set. If there are no sites, b stays False and the column
                ' is left blank.
                For c As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                    If _comodFiles.GarviDex.Sites(c).MaintainWageRates Then
                        b = True
                        Exit For
                    Else
                        b = False
                    End If
                Next
                For m As Integer = 0 To _lines.Count - 1
                    ' Puts a newline only between rows, so a group's text has no trailing newline.
                    If str <> "" Then
                        str &= vbNewLine
                    End If
                    ' Writes the columns payroll code, job, category, hours and rate, with numbers
                    ' rounded to 4 places using banker's rounding. For example, hours of 7.75
                    ' print as "7.75". When the rate is blank, the row still ends in a tab, so
                    ' every row keeps five columns.
                    str &= PayrollCode & vbTab & _lines(m).JobName & vbTab & _lines(m).PayCategory & vbTab & CStr(Math.Round(CDbl(_lines(m).Hours), 4, MidpointRounding.ToEven)) & vbTab & If(b, CStr(Math.Round(CDbl(_lines(m).Rate), 4, MidpointRounding.ToEven)), "")
                Next
                Return str
            End Function
        End Class
        ''' <summary>
        ''' Matches on both staff code and payroll code, so one staff member under two payroll codes
        ''' gets two groups. A missing pair is appended, and the returned index is valid until the
        ''' list is cleared.
        ''' </summary>
        Public Function FindGroupIndex(code As String, payrollCode As String) As Integer
            For m As Integer = 0 To _payCodeGroups.Count - 1
                If _payCodeGroups(m).StaffCode = code Then
                    If _payCodeGroups(m).PayrollCode = payrollCode Then
                        Return m
                    End If
                End If
            Next
            Dim d As New PayCodeGroup With {.StaffCode = code, .PayrollCode = payrollCode}
            _payCodeGroups.Add(d)
            Return _payCodeGroups.Count - 1
        End Function
        Public Function BuildSummary() As String
            Dim result As String = ""
            For m As Integer = 0 To _payCodeGroups.Count - 1
                ' Adds a newline after every group, so the file ends with one. An empty store
                ' yields "".
                result &= _payCodeGroups(m).BuildSummary & vbNewLine
            Next
            Return result
        End Function
    End Class

    Private _ownerForm As Form
    Private _lastJob As String = ""
    Public Path As String
    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "BridaTo Cloud Roster"
        End Get
    End Property
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function
    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Try
            ' The timesheet folder is chosen by session host and username, and it is created if it
            ' does not exist.
            Dim timesheetFolder As String = _comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username)
            If Not IO.Directory.Exists(timesheetFolder) Then IO.Directory.CreateDirectory(timesheetFolder)
            ' Joins the name straight onto the folder string as "STD_TB", then the full site name,
            ' "_", the period end date as yyyy-MM-dd, and ".csv". The file is overwritten rather
            ' than appended, and ASCII encoding replaces any non-ASCII characters in names.
            My.Computer.FileSystem.WriteAllText(timesheetFolder & "STD_TB" & FullSiteName & "_" & Format(_store._periodEndDate, "yyyy-MM-dd") & ".csv", _store.BuildSummary, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' The error is both shown to the user and returned in outError, with the same text.
            MessageDialogs.MessageBoxCompat.ShowMessage(_ownerForm, "Failed to write Standard Timesheet file: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            outError = "Failed to write Standard Timesheet file: " & ex.Message
            Return False
        Finally
            ' Groups are cleared whether or not the write succeeds, so the next site starts empty.
            _store._payCodeGroups.Clear()
        End Try
        Return True
    End Function
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        _ownerForm = Form
        ' The period end date is used only in the output file name. If Initialise is not called
        ' first, the date stays at the default Date value.
        _store._periodEndDate = PeriodEndDate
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
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As System.Collections.Generic.List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function
    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
        ' The failed site's hours are dropped, so the next site's file does not hold them.
        _store._payCodeGroups.Clear()
    End Sub
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        Return True
    End Function
    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As System.Collections.Generic.List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, timesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        ' A code that is empty or all spaces stops the entry before any hours are stored, and
        ' Write_Timesheet returns False with the staff member's full name in the message.
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "Staff member " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " does not have a Payroll Number in BridaTo Cloud Roster."
            Return False
        End If
        ' Creates the group on first use, so every group gets at least one line straight away.
        Dim groupIndex As Integer = _store.FindGroupIndex(StaffEnt.Code, StaffEnt.ExternalPayrollCode)
        _lastJob = Job1
        ' PayrollCodeFromBackEnd becomes the category column and Job1 the job column. Of the
        ' remaining arguments, only StaffEnt's codes, Hours and Rate reach the stored line.
        _store._payCodeGroups(groupIndex).AddHours(PayrollCodeFromBackEnd, Job1, Hours, StaffEnt.ExternalPayrollCode, Rate)
        Return True
    End Function

    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return ""
    End Function
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        ' Tells the caller that timesheet columns are free text and cannot be mapped per staff
        ' member. Pluralised is left as passed in.
        AllowTimesheetColumnMapByStaffMember = False : FreeText = True : Return ""
    End Function
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            ' The ampersand marks P as the keyboard access key of the button caption.
            Return "Assess &Pay for Part Pay Period"
        Else
            Return "Assess &Pay"
        End If
    End Function
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Standard Timesheet File"
    End Function
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return False
    End Function
    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return False
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function
    ''' <summary>
    ''' Reports success but leaves outAccruals as passed in. AllowRefreshAccrualsList returns False,
    ''' which tells the caller this refresh is not offered.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function
End Class
End Namespace
