' Holds data classes whose public fields carry payroll and accounting records. These cover payroll
' settings and pay items, employees with tax, bank and pay-template lines, and organisation and
' tracking-category responses. No class has methods, and lists link parents to children, such as
' PayItemsAU to its four lists or TrackingCategory to its options. Each field keeps its type's
' default until assigned. A missing value therefore reads as Nothing, 0, False or
' DateTime.MinValue, unless the field is declared nullable.
Namespace WelroDex.XeroJSON
Partial Public Module modXero

#Region "SettingsAU"

    ''' <summary>
    ''' DaysInPayrollYear is a String, so callers must parse it before any arithmetic, e.g. "364"
    ''' becomes 364 through Integer.Parse.
    ''' </summary>
    Public Class SettingsAU
        Public Accounts As List(Of AccountAU)
        Public TrackingCategories As TrackingCategoriesAU
        Public DaysInPayrollYear As String
    End Class

    ''' <summary>
    ''' Each of the four lists stays Nothing until assigned, so check for Nothing before iterating,
    ''' not only for an empty list.
    ''' </summary>
    Public Class PayItemsAU
        Public EarningsRates As List(Of EarningsRateAU)
        Public DeductionTypes As List(Of DeductionTypeAU)
        Public ReimbursementTypes As List(Of ReimbursementTypeAU)
        Public LeaveTypes As List(Of LeaveTypeAU)
    End Class

#End Region
#Region "Employees"

    Public Class EmployeeAU
        Public EmployeeID As String
        Public FirstName As String
        Public LastName As String
        Public Status As String
        Public Email As String
        ''' <summary>
        ''' DateOfBirth and StartDate are non-nullable DateTime, so an unset value reads as
        ''' DateTime.MinValue rather than Nothing; test for that before using either date.
        ''' </summary>
        Public DateOfBirth As DateTime
        Public Gender As String
        Public Phone As String
        Public Mobile As String
        Public StartDate As DateTime
        Public OrdinaryEarningsRateID As String
        Public PayrollCalendarID As String
        Public UpdatedDateUTC As DateTime
    End Class
    Public Class HomeAddressAU
        Public AddressLine1 As String
        Public City As String
        Public Region As String
        Public PostalCode As String
        Public Country As String
    End Class

    Public Class TaxDeclarationAU
        Public TaxFileNumber As String
        Public EmploymentBasis As String
        Public AustralianResidentForTaxPurposes As Boolean
        Public TaxFreeThresholdClaimed As Boolean
        Public HasHELPDebt As Boolean
        Public HasSFSSDebt As Boolean
        Public EligibleToReceiveLeaveLoading As Boolean
        Public UpdatedDateUTC As DateTime
        Public HasStudentStartupLoan As Boolean
        Public ResidencyStatus As String
    End Class

    Public Class BankAccountAU
        Public StatementText As String
        Public AccountName As String
        Public BSB As String
        Public AccountNumber As String
        Public Remainder As Boolean
        ''' <summary>
        ''' Amount is a binary Double, so money such as 0.10 is held only approximately; Remainder
        ''' is a separate flag, so nothing here stops a True Remainder alongside a nonzero Amount.
        ''' </summary>
        Public Amount As Double
    End Class

#End Region
#Region "Employees - Pay Templates"

    Public Class EarningsLineAU
        Public EarningsRateID As String
        Public Amount As Double
        Public CalculationType As String
        ''' <summary>
        ''' AnnualSalary and RatePerUnit are nullable, so an absent value stays Nothing and can be
        ''' told apart from an explicit 0, unlike Amount and NumberOfUnitsPerWeek, which read 0
        ''' either way.
        ''' </summary>
        Public AnnualSalary As Double?
        Public RatePerUnit As Double?
        Public NumberOfUnitsPerWeek As Double

        'If you pass an EarningsRateID for a that has a rate type of SALARYANDWAGES the calculation type will default to FIXEDAMOUT. If you pass an EarningsRateID for a that has a rate type of ANNUALSALARY the calculation type will default to ANNUALSALARY.
    End Class
    Public Class DeductionLineAU
        Public DeductionTypeID As String
        Public Amount As Double
        Public CalculationType As String
    End Class
    Public Class SuperLineAU
        Public SuperMembershipID As String
        Public ContributionType As String
        ''' <summary>
        ''' Amount and Percentage are both plain Doubles that read 0 when unset; nothing in this
        ''' class ties either one to ContributionType or CalculationType.
        ''' </summary>
        Public Amount As Double
        Public CalculationType As String
        Public MinimumMonthlyEarnings As Double
        Public ExpenseAccountCode As String
        Public LiabilityAccountCode As String
        Public Percentage As Double
    End Class
    Partial Public Class LeaveLineAU
        Public LeaveTypeID As String
        ''' <summary>
        ''' NumberOfUnits and AnnualNumberOfUnits are independent Doubles; no code here derives one
        ''' from the other, so setting one leaves the other untouched.
        ''' </summary>
        Public NumberOfUnits As Double
        Public CalculationType As String
        Public AnnualNumberOfUnits As Double
    End Class
#End Region

    Public Class Organisation
        Public APIKey As String
        Public Name As String
        Public LegalName As String
        Public PaysTax As Boolean
        Public Version As String
        Public OrganisationType As String
        Public BaseCurrency As String
        Public CountryCode As String
        Public IsDemoCompany As Boolean
        Public OrganisationStatus As String
        Public RegistrationNumber As String
        Public TaxNumber As String
        ''' <summary>
        ''' FinancialYearEndDay and FinancialYearEndMonth read 0 when unassigned, which is no valid
        ''' day or month, so check them before building a date: New DateTime(2020, 0, 0) throws.
        ''' </summary>
        Public FinancialYearEndDay As Integer
        Public FinancialYearEndMonth As Integer
        Public SalesTaxBasis As String
        Public SalesTaxPeriod As String
        Public DefaultSalesTax As String
        Public DefaultPurchasesTax As String
        Public CreatedDateUTC As DateTime
        Public OrganisationEntityType As String
        Public Timezone As String
        Public ShortCode As String
        Public OrganisationID As String
        Public Edition As String
        ''' <summary>
        ''' The brackets escape the keyword Class; the field's name is still Class, so
        ''' reflection-based serializers see it under that name.
        ''' </summary>
        Public [Class] As String
        Public LineOfBusiness As String
        Public Addresses As List(Of BusinessAddress)
        Public Phones As List(Of Phone)
        Public ExternalLinks As List(Of ExternalLink)
        Public PaymentTerms As PaymentTerms

    End Class
    Public Class TrackingCategories
        Public Id As String
        Public Status As String
        Public ProviderName As String
        ''' <summary>
        ''' DateTimeUTC is nullable here but non-nullable in OrginasationData, so only this wrapper
        ''' can report an absent timestamp as Nothing.
        ''' </summary>
        Public DateTimeUTC As DateTime?
        Public Categories As List(Of TrackingCategory)

    End Class
    ''' <summary>
    ''' The brackets escape the keyword Option, so the type is named Option but must be written
    ''' [Option] in code, as in List(Of [Option]) below.
    ''' </summary>
    Public Class [Option]
        Public TrackingOptionID As String
        Public Name As String
        Public Status As String
        ''' <summary>
        ''' Each Boolean? flag keeps three states: Nothing when never assigned, else True or False.
        ''' </summary>
        Public AsyncHasValidationErrors As Boolean?
        Public IsDeleted As Boolean?
        Public IsArchived As Boolean?
        Public IsActive As Boolean?
    End Class
    Public Class TrackingCategory
        Public Name As String
        Public Status As String
        Public TrackingCategoryID As String
        Public Options As List(Of [Option])
    End Class

    Public Class OrginasationData
        Public Id As String
        Public Status As String
        Public ProviderName As String
        Public DateTimeUTC As DateTime
        Public Organisations As List(Of Organisation)

    End Class

    Public Class AccountAU
        Public AccountID As String
        Public Type As String
        Public Code As String
        Public Name As String
    End Class

    Public Class TimesheetCategoriesAU
        Public TrackingCategoryID As String
        Public TrackingCategoryName As String

    End Class

    Public Class TrackingCategoriesAU
        ''' <summary>
        ''' Holds one TimesheetCategoriesAU object rather than a list, so only a single category ID
        ''' and name can be carried.
        ''' </summary>
        Public TimesheetCategories As TimesheetCategoriesAU
    End Class

    Public Class EarningsRateAU
        Public EarningsRateID As String
        Public Name As String
        Public EarningsType As String
        Public RateType As String
        Public AccountCode As String
        Public TypeOfUnits As String
        Public IsExemptFromTax As Boolean
        Public IsExemptFromSuper As Boolean
        Public IsReportableAsW1 As Boolean
        Public UpdatedDateUTC As DateTime
        Public CurrentRecord As Boolean
        ''' <summary>
        ''' Multiplier, AccrueLeave and Amount are nullable, so a rate lacking them keeps Nothing
        ''' instead of 0 or False, while the Boolean flags above read False when unset.
        ''' </summary>
        Public Multiplier As Double?
        Public AccrueLeave As Boolean?
        Public EmploymentTerminationPaymentType As String
        Public Amount As Double?
        Public AllowanceType As String
    End Class

    Public Class DeductionTypeAU
        Public DeductionTypeID As String
        Public DeductionCategory As String
        Public Name As String
        Public AccountCode As String
        Public ReducesTax As Boolean
        Public ReducesSuper As Boolean
        Public IsExemptFromW1 As Boolean
        Public UpdatedDateUTC As DateTime
        ''' <summary>
        ''' CurrentRecord is a plain Boolean, so an unassigned value reads False just like an
        ''' explicit False.
        ''' </summary>
        Public CurrentRecord As Boolean
    End Class

    Public Class ReimbursementTypeAU
        Public ReimbursementTypeID As String
        Public Name As String
        Public AccountCode As String
        Public UpdatedDateUTC As DateTime
        Public CurrentRecord As Boolean
    End Class

    Public Class LeaveTypeAU
        Public LeaveTypeID As String
        Public Name As String
        Public TypeOfUnits As String
        ''' <summary>
        ''' NormalEntitlement reads 0 when unset, which cannot be told apart from an explicit zero
        ''' entitlement.
        ''' </summary>
        Public NormalEntitlement As Double
        Public IsPaidLeave As Boolean
        Public ShowOnPayslip As Boolean
        Public UpdatedDateUTC As DateTime
        Public CurrentRecord As Boolean
    End Class

End Module
End Namespace
