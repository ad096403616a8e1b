' Declares, inside the partial PayrollExporter class, the callback delegate types and the IAppInfo
' contract that a payroll output back end implements, so the exporter can drive any format through
' one set of members. Nearly every operation returns a Boolean success flag and passes results and
' error text back through ByRef parameters, so a caller should check the return value before using
' an out value. The contract covers session set-up and teardown, per-store start and finish,
' transaction control, staff and timesheet reads and writes, and captions and refresh hooks for
' the settings screens.
Imports ObsaTo.Core
Imports WelroDex.Xero

Namespace WelroDex
Partial Public Class PayrollExporter

    ''' <summary>
    ''' A handler gets a site name and fills outStaff and outStaffAPI through ByRef.
    ''' KeepNonPayrollStaff reaches the handler unchanged for it to act on.
    ''' </summary>
    Public Delegate Sub GetStaffFileEventHandler(ByVal SiteName As String, ByRef outStaff As clStaff, ByRef outStaffAPI As StaffList, ByVal KeepNonPayrollStaff As Boolean)
    ''' <summary>
    ''' Has the same shape as delChangeProgress below, but the two are distinct delegate types, so
    ''' an instance of one does not convert directly to the other.
    ''' </summary>
    Public Delegate Sub Progress_ChangedEventHandler(ByVal FullStoreName As String, ByVal Percentage As Integer)
    Public Delegate Sub delChangeProgress(ByVal FullSiteName As String, ByVal Percentage As Integer)
    Public Delegate Sub delReadPayGroup(ByVal BatchName As String)

#Region "Interface that all Database versions must use"

    Public Interface IAppInfo
        ReadOnly Property App_Title As String
        Function DirectConnect() As Boolean
        ''' <summary>
        ''' inoutPreviousPath is ByRef, so an implementation can both read the last path and replace
        ''' it. The Boolean result reports whether set-up succeeded.
        ''' </summary>
        Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean
        Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean
        ''' <summary>
        ''' Success and ComparisonOnly are inputs, so the implementation is told how the store's
        ''' processing ended rather than working it out itself. Failure text comes back in outError.
        ''' </summary>
        Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean
        Function Begin_Transaction(ByRef outError As String) As Boolean
        ''' <summary>
        ''' A Sub with no error output, so it gives the caller no way to learn that a rollback
        ''' failed.
        ''' </summary>
        Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String)
        Function Commit_Transaction(ByRef outError As String) As Boolean
        Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean
        Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean
        Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean
        Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean
        Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean
        ''' <summary>
        ''' Receives one timesheet line with every value already resolved by the caller, including
        ''' rate, multiplier, fixed rate, category, date, hours, department, allowance, two jobs and
        ''' ReallocatedFrom.
        ''' </summary>
        Function Write_Timesheet(ByVal RegLine1 As String, ByVal RegLine2 As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As StaffListItem, ByVal payDetUse As PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal TimesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean
        Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean
        Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings)
        ''' <summary>
        ''' The caption methods return label text and pass UI behaviour flags back through ByRef
        ''' parameters instead of separate properties.
        ''' </summary>
        Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String
        Function AccrualTitle(ByRef FreeText As Boolean) As String
        Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String
        Function AllowRefreshTimesheetColumnCodeList() As Boolean
        ''' <summary>
        ''' Category lists come back through outPayCats and outTrackCats, and the Boolean result
        ''' reports success.
        ''' </summary>
        Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of clsPayCat), ByRef outTrackCats As List(Of clsPayCat)) As Boolean
        Function AllowRefreshAccrualsList() As Boolean
        Function RefreshAccrualsList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of clsPayCat)) As Boolean
        Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String
        Function OutputType() As String
        Function ShowDBSettingsButton() As Boolean
        ''' <summary>
        ''' The delegate is passed ByRef, so an implementation may replace the reference the caller
        ''' holds.
        ''' </summary>
        Function UpdateProgressInternally(ByRef ChangeProgress As delChangeProgress, ByVal FullSiteName As String) As Boolean
    End Interface
#End Region

End Class
End Namespace
