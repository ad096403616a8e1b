' Declares a serializable class that implements the PayrollExporter IAppInfo contract, plus nested
' types for login details. clRedCatAuth pairs a HostInfo string, set to "*" by both of its
' constructors, with a clRedCatLogin that holds a username, a password and an auth_type fixed at
' "username". The class keeps one clRedCatAuth in the private LoginDetails field. App_Title
' returns the application name from the project's resources.
Imports ObsaTo.Core

Namespace WelroDex
''' <summary>
''' With &lt;Serializable()&gt;, .NET serialization stores the object's fields, including the
''' private LoginDetails. That only works because clRedCatAuth and clRedCatLogin are marked
''' serializable as well, so any new field type added here needs the same attribute.
''' </summary>
<Serializable()> Public Class clDB_RedCat
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Both constructors set HostInfo to "*", so it is never Nothing after construction; only the
    ''' credential constructor creates LoginObject.
    ''' </summary>
    <Serializable> Public Class clRedCatAuth
        Public HostInfo As String
        Public LoginObject As clRedCatLogin

        ''' <summary>
        ''' The nested login is built from the given credentials, so its auth_type is always
        ''' "username" and cannot be chosen here.
        ''' </summary>
        Public Sub New(UserName As String, Password As String)
            HostInfo = "*"
            LoginObject = New clRedCatLogin(UserName, Password)
        End Sub

        ''' <summary>
        ''' LoginObject stays Nothing after this constructor, so any code that reads
        ''' LoginObject.username on such an instance must assign LoginObject first or it will raise
        ''' a NullReferenceException.
        ''' </summary>
        Public Sub New()
            HostInfo = "*"
        End Sub
    End Class
    ''' <summary>
    ''' All three fields are public and writable, so a caller can change auth_type after
    ''' construction even though both constructors set it to "username".
    ''' </summary>
    <Serializable> Public Class clRedCatLogin
        Public username As String
        Public Password As String
        Public auth_type As String

        ''' <summary>
        ''' VB identifiers are case-insensitive, so the parameters Username and Password hide the
        ''' fields of the same name, and the Me. qualifier is what makes each assignment reach the
        ''' field instead of the parameter.
        ''' </summary>
        Public Sub New(Username As String, Password As String)
            Me.username = Username
            Me.Password = Password
            Me.auth_type = "username"
        End Sub

        ''' <summary>
        ''' Fields start as empty strings rather than Nothing, so string operations on a
        ''' default-constructed login do not fail on a null reference.
        ''' </summary>
        Public Sub New()
            Me.username = ""
            Me.Password = ""
            Me.auth_type = "username"
        End Sub
    End Class
    <Serializable> Public Class clAuthResponse

    End Class
    ''' <summary>
    ''' Dim at class level declares a Private field, so only members of clDB_RedCat can reach this
    ''' login data; serializing the outer object writes it out along with everything it references.
    ''' </summary>
    Dim LoginDetails As clRedCatAuth

    ''' <summary>
    ''' The Implements clause binds this property to IAppInfo.App_Title, so callers that hold only
    ''' the interface reach it too.
    ''' </summary>
    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            ' My.Resources.AppName is the strongly typed accessor that Visual Basic generates for
            ' the project's resource file. It looks the string up through a ResourceManager, using
            ' the current UI culture unless My.Resources.Culture has been set, so a localized
            ' resource file can change the title without touching this code.
            Return My.Resources.AppName
        End Get
    End Property

    ''' <summary>
    ''' Each Implements clause ties the method to its IAppInfo member explicitly, so the Visual
    ''' Basic method name could differ, but the parameter list, including which parameters are
    ''' ByRef, must match the interface exactly or the project will not compile.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
        Throw New NotImplementedException()
    End Sub

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
        Throw New NotImplementedException()
    End Sub

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Form and inoutPreviousPath are ByRef in the interface, so callers must pass assignable
    ''' variables rather than expressions or properties whose value is discarded.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' The ByRef outError parameter belongs to the interface's signature, so every caller passes a
    ''' String variable here alongside the Boolean return.
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        Throw New NotImplementedException()
    End Function

    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Throw New NotImplementedException()
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Throw New NotImplementedException()
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Throw New NotImplementedException()
    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Throw New NotImplementedException()
    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Throw New NotImplementedException()
    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Throw New NotImplementedException()
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Throw New NotImplementedException()
    End Function

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' With this many positional parameters, callers that pass arguments by position depend on this
    ''' exact order, so reordering the interface would silently swap same-typed Single or String
    ''' values such as Rate, Multiplier and FixedRate.
    ''' </summary>
    Public Function Write_Timesheet(RegLine1 As String, RegLine2 As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As StaffListItem, payDetUse As PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Throw New NotImplementedException()
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Throw New NotImplementedException()
    End Function

    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        Throw New NotImplementedException()
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Throw New NotImplementedException()
    End Function

    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        Throw New NotImplementedException()
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' The out lists are typed as Xero.modXero.clsPayCat by the interface, so this class depends on
    ''' that type even though it targets a different back end.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Throw New NotImplementedException()
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Throw New NotImplementedException()
    End Function

    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Throw New NotImplementedException()
    End Function

    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Throw New NotImplementedException()
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Throw New NotImplementedException()
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' ChangeProgress is passed ByRef as a PayrollExporter.delChangeProgress delegate, so the
    ''' interface lets the method replace the caller's progress callback.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Throw New NotImplementedException()
    End Function

End Class
End Namespace
