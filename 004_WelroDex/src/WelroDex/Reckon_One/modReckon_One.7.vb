' Plain data classes with public fields and no behaviour describe employees, pay setups,
' year-to-date totals and pay runs, nested so that one object graph holds a whole record.
' EmployeeInfo holds EmployeeData, which holds a PaySetup and a list of Ytd, and each Ytd carries
' YtdLeaf entries. PayRun holds a list of PayRunEmployeeData, each with PayDetailEarningsLeave
' lines and a PayDetailTax whose LumpSums and Terminations share the Summary shape.
' ReckonTimesheets carries one pay period with a CustomEmployeeData per employee. No field has an
' initializer, so every list and nested object is Nothing until it is assigned.
Namespace WelroDex.Reckon_One
Partial Public Module modReckon_One

#Region "Classes"

#Region "PayRun"

    ''' <summary>
    ''' CalcBasis and Rate are plain Integer, so an unset value reads as 0 and cannot be told apart
    ''' from a real zero, unlike the nullable numbers elsewhere; Limit and Qty are held as text.
    ''' </summary>
    Public Class CompanyContribution
        Public Id As String
        Public PayItemsCompanyContributionsId As String
        Public CalcBasis As Integer
        Public Limit As String
        ''' <summary>
        ''' With no As clause this field is typed Object, so any value can be stored and nothing is
        ''' checked at compile time; the same holds for every untyped field below.
        ''' </summary>
        Public PayeeId
        Public Qty As String
        Public Rate As Integer
    End Class

    ''' <summary>
    ''' Supers is a single object while the other four members are lists.
    ''' </summary>
    Public Class PaySetup
        Public Earnings As List(Of Earning)
        Public Allowances As List(Of Allowance)
        Public Deductions As List(Of Deduction)
        Public Supers As Supers
        Public CompanyContributions As List(Of CompanyContribution)
    End Class

    ''' <summary>
    ''' EffectiveDate is kept as a string, so no date parsing or validation happens here.
    ''' </summary>
    Public Class YtdLeaf
        Public Id As String
        Public HeaderId As String
        ''' <summary>
        ''' Double? is Nothing when no amount was set, which differs from an amount of 0.
        ''' </summary>
        Public Amount As Double?
        Public EffectiveDate As String
        Public PayItemId As String
        Public PayItemTypeId As String
        Public PayItemName As String
    End Class

    ''' <summary>
    ''' Year and YtdPaymentSummaries are strings, and YtdGrossPays and YtdTax are List(Of Object),
    ''' so their elements carry no type; only YtdLeaves has typed entries.
    ''' </summary>
    Public Class Ytd
        Public EmployeeId As String
        Public Year As String
        Public TotalGrossPay As Double?
        Public TotalAllowance As Double?
        Public TotalDeduction As Double?
        Public TotalSuper As Double?
        Public TotalResc As Double?
        Public TotalTax As Double?
        Public TotalLeave As Double?
        Public TotalOvertime As Double?
        Public TotalGrossBonusAndCommission As Double?
        Public TotalDirectorFee As Double?
        Public TotalSalarySacrifice As Double?
        Public TotalLumpSumPayment As Double?
        Public TotalEmployeeTerminationPayment As Double?
        Public TotalFBT As Double?
        Public TotalBaseGrossPay As Double?
        ''' <summary>
        ''' Boolean? gives three states, and Nothing means the flag was not set rather than False.
        ''' </summary>
        Public IsYtdDataFromReckonOne As Boolean?
        Public YtdGrossPays As List(Of Object)
        Public YtdLeaves As List(Of YtdLeaf)
        Public YtdTax As List(Of Object)
        Public YtdPaymentSummaries As String
    End Class

    ''' <summary>
    ''' The award, classification, manager, department and InterimSTP2EmploymentTypeId fields are
    ''' untyped Object, while HireDate, LongServiceDate and TerminationDate are strings, not Date
    ''' values.
    ''' </summary>
    Public Class EmployeeData
        Public EmployeeNumber As String
        Public BaseRateAmount As Double?
        Public BaseRateAmountType As Integer?
        Public EmploymentType As Integer?
        Public InterimSTP2EmploymentTypeId
        Public Award
        Public AwardId
        Public ClassificationId
        Public Classification
        Public PayFrequencyId As Integer?
        Public PaySchedule As String
        Public PayScheduleId As String
        Public WeeklyHours As Double?
        Public JobTitle As String
        Public Manager As String
        Public ManagerId
        Public JobDescription As String
        Public DepartmentDetails
        Public HireDate As String
        Public LongServiceDate As String
        Public TerminationDate As String
        Public TerminationReasonType As String
        Public TerminationReasonName As String
        Public TerminationReasonCode As String
        Public TerminationSingleTouchPayrollReportVersion As String
        Public IsTerminated As Boolean?
        Public HasTerminationPay As Boolean?
        Public Comment As String
        Public TerminationPayruns As List(Of Object)
        Public PersonalDetail As PersonalDetail
        Public Payments As List(Of Payment)
        Public Tax As Tax
        Public Leaves As List(Of Leaf)
        Public PaySetup As PaySetup
        Public Ytds As List(Of Ytd)
    End Class

    ''' <summary>
    ''' LastModified is the only date field here and is a nullable Date; EmployeeData nests the full
    ''' employee record beneath these contact fields.
    ''' </summary>
    Public Class EmployeeInfo
        Public CashbookId As String
        Public ContactId As String
        Public PortalUserId As String
        Public OwnerPortalCompanyId As String
        Public PaymentTermId As String
        ''' <summary>
        ''' CustomerCreditLimit is untyped, so a number or text both fit.
        ''' </summary>
        Public CustomerCreditLimit
        Public CustomerSupplierTermID As String
        Public Description As String
        Public FirstNameBranchName As String
        Public SurnameBusinessName As String
        Public IsCustomer As Boolean?
        Public IsSupplier As Boolean?
        Public IsActive As Boolean?
        Public IsPerson As Boolean?
        Public IsTpar As Boolean?
        Public IsComplete As Boolean?
        Public Email As String
        Public Website As String
        Public BusinessNumber1 As String
        Public Notes As String
        Public AreaCode As String
        Public PhoneNumber As String
        Public FaxCode As String
        Public FaxNumber As String
        Public MobileCode As String
        Public MobileNumber As String
        Public IsBusinessAddressDifferent As Boolean?
        Public IsEmployee As Boolean?
        Public IsSuperfund As Boolean?
        Public STP2DataIsIncomplete As Boolean?
        Public Addresses As List(Of Address)
        Public LastModified As Date?
        Public EmployeeData As EmployeeData
    End Class

    ''' <summary>
    ''' Despite the plural name, an instance pairs exactly one Employee with one EmployeeInfo.
    ''' </summary>
    Public Class Employees
        Public Employee As Employee
        Public EmployeeInfo As EmployeeInfo
    End Class

    Public Class EmployeeList
        Public Items As List(Of Employee)
    End Class

    ''' <summary>
    ''' This summary names its fields PayRunType and Status, while PayRun uses PayRunTypeId and
    ''' PayrunStatus, so the two shapes cannot be copied into each other field by field.
    ''' </summary>
    Public Class PayRuns
        Public Id As String
        Public PayRunName As String
        Public PayRunType As Integer?
        Public PaymentDate As Date?
        Public PayEndingDate As Date?
        Public PayStartingDate As Date?
        Public Status As Integer?
        Public Total As Double?
        Public JournalID
    End Class

#End Region

#Region "PayDetail"

    ''' <summary>
    ''' Quantity, Rate and Amount are stored separately, and nothing here derives Amount from the
    ''' other two.
    ''' </summary>
    Public Class PayDetailEarningsLeave
        Public DateFrom As Date?
        Public DateTo As Date?
        Public IsCashOut As Boolean?
        Public Project
        Public Customer
        Public LumpSumTaxOverrideAmount
        Public BaseRate As Double?
        Public Multiplier As Double?
        Public LoadingRate As Double?
        Public LoadingAmount As Double?
        Public Id As String
        Public PayItemId As String
        Public PayItem As String
        Public Quantity As Double?
        Public Rate As Double?
        Public Amount As Double?
        Public YTDAmount As Double?
        Public PayItemTypeId As Integer?
    End Class

    ''' <summary>
    ''' TaxableGrossEarnings is text while Amount and YTDAmount are nullable numbers.
    ''' </summary>
    Public Class GrossEarnings
        Public TaxableGrossEarnings As String
        Public Amount As Double?
        Public YTDAmount As Double?
        Public IsOverrideAmount As Boolean?
    End Class

    ''' <summary>
    ''' Both totals are untyped Object, and the same class serves LumpSums and Terminations.
    ''' </summary>
    Public Class Summary
        Public AmountTotal
        Public YTDAmount
    End Class

    Public Class LumpSums
        Public Summary As Summary
        Public Details
    End Class

    Public Class Terminations
        Public Summary As Summary
        Public Details
    End Class

    ''' <summary>
    ''' NumberOfPayPeriods is Double?, so it can hold a fractional count as well as Nothing.
    ''' </summary>
    Public Class PayDetailTax
        Public NumberOfPayPeriods As Double?
        Public GrossEarnings As GrossEarnings
        Public LumpSums As LumpSums
        Public Terminations As Terminations
    End Class

    ''' <summary>
    ''' Only PayDetailEarningsLeave and PayDetailTax are typed; the other three detail fields are
    ''' Object.
    ''' </summary>
    Public Class PayRunEmployeeData
        Public EmployeeId As String
        Public EmployeeName As String
        Public PayFrequencyId As Integer?
        Public PayStartDate As Date?
        Public PayEndDate As Date?
        Public EarningsAndLeaveTotal As Double?
        Public AllowancesAndReimbursementsTotal As Double?
        Public DeductionsAndOtherSuperTotal As Double?
        Public CompanyTotal As Double?
        Public TaxTotal As Double?
        Public NetTotal As Double?
        Public GrossTotal As Double?
        Public Status As Integer?
        Public PayDetailEarningsLeave As List(Of PayDetailEarningsLeave)
        Public PayDetailAllowancesAndReimbursements
        Public PayDetailDeductionsAndSupers
        Public PayDetailCompanySummary
        Public PayDetailTax As PayDetailTax
    End Class

    Public Class PayRun
        Public CashbookId As String
        Public PayRunName As String
        Public PayRunTypeId As Integer?
        Public PayRunId As String
        Public PayDate As Date?
        Public PayEndingDate As Date?
        Public PayrunStatus As Integer?
        Public Total As Double?
        ''' <summary>
        ''' Despite its name, this list holds PayRunEmployeeData, not the EmployeeData class above.
        ''' </summary>
        Public EmployeeData As List(Of PayRunEmployeeData)
    End Class

#End Region

    ''' <summary>
    ''' Unlike PayRun, the pay dates here are strings, so any conversion to Date has to happen where
    ''' they are read.
    ''' </summary>
    Public Class ReckonTimesheets
        Public PayRunName As String
        Public PayDate As String
        Public PayStartDate As String
        Public PayEndDate As String
        Public CustomEmployeeData As List(Of CustomEmployeeData)
    End Class

    Partial Public Class CustomEmployeeData
        Public EmployeeId As String
        Public PayDetailEarnings As List(Of EarningsDetails)
        Public PayDetailAllowances As List(Of AllowanceDetails)
        Public PayDetailDeductions As List(Of DeductionDetails)
    End Class

#End Region

End Module
End Namespace
