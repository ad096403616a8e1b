' Answers the PayrollExporter.IAppInfo calls for a text-file MYOB output with fixed captions,
' flags and success values. It does no reading, writing or connecting. The class has no fields, so
' no state passes between calls, and any call order gives the same results. The run calls
' (Initialise, the store, read, write and transaction functions, and the two refresh functions)
' all return True. None of them assigns outError or its other ByRef results, so those keep
' whatever the caller passed in. Only DepartmentCodeTitle and TimesheetColumnTitle write to their
' ByRef parameters.
Namespace WelroDex
Public Class clDB_MYOB_Text_File
    Implements PayrollExporter.IAppInfo

    ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "BridaTo MYOB"
        End Get
    End Property
    
    ''' <summary>
    ''' Constant False. No argument or state affects it.
    ''' </summary>
    Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Form and inoutPreviousPath are not touched, so the caller's previous path comes back
    ''' unchanged after this True return.
    ''' </summary>
    Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        Return True
    End Function

    ''' <summary>
    ''' Success is reported whatever the Success and ComparisonOnly flags say. outError is never
    ''' assigned.
    ''' </summary>
    Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Return True
    End Function

    ''' <summary>
    ''' FileName, UserID and Password are accepted but not read.
    ''' </summary>
    Function Start_Next_Store(SiteName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        Return True
    End Function

    ''' <summary>
    ''' outResult is left as passed, so a caller reading it after the True return sees its own
    ''' starting value.
    ''' </summary>
    Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    ''' <summary>
    ''' outResult is not created here. A caller gets back the clDBTSInfo reference it supplied,
    ''' possibly Nothing.
    ''' </summary>
    Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    ''' <summary>
    ''' The list is neither created nor filled, so it is still Nothing if the caller passed Nothing.
    ''' </summary>
    Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Every argument is ignored. Because each row returns True, a loop over timesheet lines never
    ''' stops on an error from here.
    ''' </summary>
    Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Return True
    End Function


    ''' <summary>
    ''' Begin and Commit return True, and the rollback below has an empty body. Between them no
    ''' pending work is held for them to act on.
    ''' </summary>
    Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    ''' <summary>
    ''' No staff record is written. Rate, HoursInPayPeriod and SalaryItems are not read.
    ''' </summary>
    Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' outSalaryItems is not assigned and keeps the caller's reference.
    ''' </summary>
    Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub
    ''' <summary>
    ''' The flag is set to True on every call before the label is returned, so the two values always
    ''' arrive together.
    ''' </summary>
    Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Sub-Account"
    End Function

    Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return True
    End Function
    ''' <summary>
    ''' This returns True, in step with AllowRefreshTimesheetColumnCodeList, yet outPayCats and
    ''' outTrackCats are never assigned.
    ''' </summary>
    Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function
    ''' <summary>
    ''' All three ByRef values are overwritten on each call regardless of their incoming values. The
    ''' returned title differs from the text put in Pluralised.
    ''' </summary>
    Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "Pay Items"
        Return "Work Codes"
    End Function

    Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        ' The Boolean selects the label. For example, ForPartPeriod = True gives the paper-payroll
        ' text, and False falls through to Case Else and gives "Save Text File".
        Select Case ForPartPeriod
            Case True
                Return "Requires MYOB Paper Payroll"

            Case Else
                Return "Save Text File"

        End Select

    End Function

    Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return ".txt file"
    End Function

    Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True

    End Function

    ''' <summary>
    ''' This returns a zero-length title. Unlike TimesheetColumnTitle, it leaves FreeText as the
    ''' caller passed it.
    ''' </summary>
    Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""

    End Function

    ''' <summary>
    ''' This reports False, while RefreshAccrualsList below still returns True without assigning
    ''' outAccruals.
    ''' </summary>
    Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Function RefreshAccrualsList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' This returns False, and ChangeProgress is not assigned or invoked.
    ''' </summary>
    Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

End Class
End Namespace
