' Nested data holders for employees, pay templates, leave, timesheets, pay items and NZ salary
' records, with public fields and no behaviour. Envelope classes (Employees, EmployeeInfo,
' PayItems, Timesheets) share Id, Status, ProviderName and DateTimeUTC fields and hold lists of
' the per-record AU types. Most List fields start as Nothing, so callers must check them before
' use. Non-nullable DateTime fields read DateTime.MinValue when unset.
Namespace WelroDex.XeroJSON
Partial Module modXero

    ''' <summary>
    ''' Carries the same line lists as PayTemplatesAU, plus a balance date and a Tax amount.
    ''' </summary>
    Public Class OpeningBalancesAU
        Public OpeningBalanceDate As DateTime
        Public EarningsLines As List(Of EarningsLineAU)
        Public DeductionLines As List(Of DeductionLineAU)
        Public Tax As Double
        Public SuperLines As List(Of SuperLineAU)
        ''' <summary>
        ''' The element type is Object, so readers must cast or inspect each item themselves.
        ''' </summary>
        Public ReimbursementLines As List(Of Object)
        Public LeaveLines As List(Of LeaveLineAU)
    End Class

    Public Class PayTemplatesAU
        Public EarningsLines As List(Of EarningsLineAU)
        Public DeductionLines As List(Of DeductionLineAU)
        Public SuperLines As List(Of SuperLineAU)
        Public ReimbursementLines As List(Of Object)
        Public LeaveLines As List(Of LeaveLineAU)
    End Class

    Public Class SuperMembershipAU
        Public SuperMembershipID As String
        Public SuperFundID As String
        Public EmployeeNumber As String
    End Class

    Public Class LeaveBalanceAU
        Public LeaveName As String
        Public LeaveTypeID As String
        Public NumberOfUnits As Double
        Public TypeOfUnits As String
    End Class

    Public Class LeavePeriodAU
        Public PayPeriodStartDate As DateTime
        Public PayPeriodEndDate As DateTime
        Public LeavePeriodStatus As String
        Public NumberOfUnits As Double
    End Class

    ''' <summary>
    ''' Each LeavePeriods entry holds its own unit count and status, separate from StartDate and
    ''' EndDate.
    ''' </summary>
    Public Class LeaveApplicationAU
        Public LeaveApplicationID As String
        Public EmployeeID As String
        Public LeaveTypeID As String
        Public LeavePeriods As List(Of LeavePeriodAU)
        Public Title As String
        Public StartDate As DateTime
        Public EndDate As DateTime
        Public UpdatedDateUTC As DateTime
    End Class

    ''' <summary>
    ''' Nested objects such as HomeAddress, TaxDeclaration, OpeningBalances and PayTemplate are
    ''' Nothing unless assigned.
    ''' </summary>
    Public Class EmployeeInfoAU
        Public EmployeeID As String
        Public FirstName As String
        Public LastName As String
        Public Status As String
        Public Email As String
        Public DateOfBirth As DateTime
        Public Gender As String
        Public HomeAddress As HomeAddressAU
        Public Phone As String
        Public Mobile As String
        Public StartDate As DateTime
        Public OrdinaryEarningsRateID As String
        Public PayrollCalendarID As String
        Public UpdatedDateUTC As DateTime
        Public IsAuthorisedToApproveLeave As Boolean
        Public TaxDeclaration As TaxDeclarationAU
        Public BankAccounts As List(Of BankAccountAU)
        Public OpeningBalances As OpeningBalancesAU
        Public PayTemplate As PayTemplatesAU
        Public SuperMemberships As List(Of SuperMembershipAU)
        Public LeaveBalances As List(Of LeaveBalanceAU)
    End Class

    Public Class TimesheetLineAU
        Public EarningsRateID As String
        Public TrackingItemID As String
        ''' <summary>
        ''' A list of values rather than a single total, so hours for a line come from summing or
        ''' indexing it.
        ''' </summary>
        Public NumberOfUnits As List(Of Double)
        ''' <summary>
        ''' Nullable, unlike the DateTime fields in the employee and leave classes, so a missing
        ''' value stays Nothing instead of becoming DateTime.MinValue.
        ''' </summary>
        Public UpdatedDateUTC As DateTime?
    End Class

    Public Class TimesheetsAU
        Public TimesheetID As String
        Public EmployeeID As String
        ''' <summary>
        ''' Dates here are strings, not DateTime, so callers must parse them; EndDate follows the
        ''' same rule.
        ''' </summary>
        Public StartDate As String
        Public EndDate As String
        Public Status As String
        Public Hours As Double?
        ''' <summary>
        ''' The only list in the timesheet types created up front, so Add works on a new instance
        ''' without a Nothing check.
        ''' </summary>
        Public TimesheetLines As New List(Of TimesheetLineAU)
        Public UpdatedDateUTC As DateTime?
    End Class

    Public Class Employees
        Public Id As String
        Public Status As String
        Public ProviderName As String
        Public DateTimeUTC As DateTime
        Public EmployeeRecords As List(Of EmployeeAU)
    End Class

    ''' <summary>
    ''' RatePerUnit is a String, not a number, so numeric callers must convert it.
    ''' </summary>
    Public Class EarningsLineMinimumPayloadAU
        Public EarningsRateID As String
        Public CalculationType As String
        Public RatePerUnit As String
    End Class

    Public Class EarningsLinesAU
        ''' <summary>
        ''' Holds a single line, not a list, so a template built from these classes carries one
        ''' earnings line.
        ''' </summary>
        Public EarningsLine As EarningsLineMinimumPayloadAU
    End Class

    Public Class PayTemplateAU
        ''' <summary>
        ''' Built eagerly, like PayTemplate and Employees below, so the chain EmployeePayTemplates →
        ''' PayTemplates → PayTemplateAU → EarningsLinesAU exists down to EarningsLine, which stays
        ''' Nothing until assigned.
        ''' </summary>
        Public EarningsLines As New EarningsLinesAU
    End Class

    Public Class PayTemplates
        Public EmployeeID As String
        Public PayTemplate As New PayTemplateAU
    End Class

    Public Class EmployeePayTemplateAU
        ''' <summary>
        ''' Unlike the other containers in this chain, this list is not created and is Nothing until
        ''' assigned.
        ''' </summary>
        Public Employee As List(Of PayTemplates)
    End Class

    Public Class EmployeePayTemplates
        Public Employees As New List(Of EmployeePayTemplateAU)
    End Class

    Public Class EmployeeInfo
        Public Id As String
        Public Status As String
        Public ProviderName As String
        Public DateTimeUTC As DateTime
        Public Employees As List(Of EmployeeInfoAU)
    End Class

    Public Class PayItems
        Public Id As String
        Public Status As String
        Public ProviderName As String
        Public DateTimeUTC As DateTime
        Public Settings As SettingsAU
        Public PayItemsDetail As PayItemsAU
    End Class

    Public Class Timesheets
        Public Id As String
        Public Status As String
        Public ProviderName As String
        Public DateTimeUTC As DateTime
        Public TimesheetRecords As List(Of TimesheetsAU)
        Public LeaveApplications As List(Of LeaveApplicationAU)
    End Class

    Public Class Pagination
        ''' <summary>
        ''' All counters are nullable, so a missing value is Nothing rather than zero.
        ''' </summary>
        Public page As Integer?
        Public pageSize As Integer?
        Public pageCount As Integer?
        Public itemCount As Integer?
    End Class

    Partial Public Class SalaryAndWageNZ
        Public salaryAndWagesID As String
        Public earningsRateID As String
        ''' <summary>
        ''' Every numeric field here is nullable, so an unset amount reads as Nothing, not zero.
        ''' </summary>
        Public numberOfUnitsPerWeek As Double?
        Public ratePerUnit As Double?
        Public numberOfUnitsPerDay As Double?
        Public daysPerWeek As Double?
        Public effectiveFrom As DateTime?
        Public annualSalary As Double?
        Public status As String
        Public paymentType As String
    End Class

End Module
End Namespace
