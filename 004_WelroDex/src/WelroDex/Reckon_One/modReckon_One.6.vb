' Declares plain data-holder classes for books, pay and leave categories, employees and their
' addresses, emergency contacts, bank payments, tax settings, superannuation accounts, leave,
' earnings, allowances and deductions. The classes have no methods: every member is a public field
' except one auto-implemented property, so callers fill and read the values directly. Most number,
' boolean and date members are nullable, so an absent value stays Nothing instead of turning into
' zero or False. Some classes hold others through List fields: ListOfEmployee holds Employee,
' PersonalDetail holds EmergencyContact, and Supers holds SuperAccount.
Namespace WelroDex.Reckon_One
    Partial Public Module modReckon_One

        Public Class Book
            Public BookId As String
            Public BookName As String
            ''' <summary>
            ''' Nothing means no status was set, which is not the same as a status of 0.
            ''' </summary>
            Public Bookstatus As Integer?
            Public Country As String
        End Class

        ''' <summary>
        ''' Each category keeps ID and display-name pairs side by side, such as ExpenseAccountId
        ''' with ExpenseAccountName. Nothing here keeps the two in step, so code that changes one
        ''' must also change the other.
        ''' </summary>
        Public Class PayCats
            Public Id As String
            Public PayItemTypeId As Integer?
            Public PayItemTypeName As String
            Public SubTypeId As Integer?
            Public SubTypeName As String
            Public FullName As String
            Public Description As String
            Public Multiplier As Double?
            Public PayRateBasis As Integer?
            Public TerminationType As String
            Public ExpenseAccountId As String
            Public ExpenseAccountName As String
            Public LiabilityAccount As String
            Public LiabilityAccountName As String
            Public IncludeInTimeAccruals As Boolean?
            Public Status As Integer?
            Public TaxApplicableName As String
            Public CalculationBasisType As Integer?
            Public DefaultRate As Double?
            Public IsPercentValue As Boolean?
            Public LimitAmount As Double?
            Public LimitType As Integer?
            Public ShowAsAllowancePS As Boolean?
            Public PayeeId As String
            ''' <summary>
            ''' Typed Object, so it can hold any value or Nothing. Callers must test the runtime
            ''' type before they cast it, unlike PayeeId, which is a String.
            ''' </summary>
            Public Payee As Object
            Public IsDeductedForTax As Boolean?
        End Class

        ''' <summary>
        ''' Description, ExpenseAccountId, ExpenseAccountName and Maximum are typed Object here,
        ''' while the matching fields in PayCats are String or Double?. Reading them needs a type
        ''' check or cast.
        ''' </summary>
        Public Class LeaveCats
            Public LeaveItemId As String
            Public PayItemType As Integer?
            Public Status As Integer?
            Public LeaveItemType As Integer?
            Public Name As String
            Public Description As Object
            Public ExpenseAccountId As Object
            Public ExpenseAccountName As Object
            Public AnnualEntitlement As Double?
            Public AccrualPeriodId As Integer?
            Public Maximum As Object
            Public LeaveLoadingPercentage As Double?
            Public IsResetEveryYear As Boolean?
            Public IsPayOnTermination As Boolean?
            Public IsInTimeWorkedAccrual As Boolean?
            Public IsShownLeaveBalanceOnPaySlip As Boolean?
        End Class

        Public Class PayCatsWithSuper
            Public PayItemId As String
            Public PayItemType As Integer?
            Public Name As String
            Public Description As String
            Public PaySubType As Integer?
            Public DefaultRate As Double?
            Public IsPercentValue As Boolean?
            Public IsSR As Boolean?
            Public ExpenseAccountId As Object
            Public ExpenseAccountName As Object
            Public Status As Integer?
            Public Minimum As Object
            Public Limit As Object
            Public DeductGrossBeforeTax As Boolean?
            ''' <summary>
            ''' Object-typed, so its shape is not fixed by this class. Code that reads it has to
            ''' handle whatever value was stored, Nothing included.
            ''' </summary>
            Public IncludedItemInCalc As Object
        End Class

        Public Class Employee
            Public EmployeeId As String
            Public FirstName As String
            Public LastName As String
            Public Description As String
            Public EmployeeNumber As String
            Public IsComplete As Boolean?
            Public IsActive As Boolean?
            Public EmploymentType As Integer?
            Public PayrollEmail As String
            ''' <summary>
            ''' Unlike the date-like String fields in PersonalDetail, SuperAccount, Leaf and Tax,
            ''' these two are typed Date?, so no text parsing is needed and Nothing means the date
            ''' is absent.
            ''' </summary>
            Public HireDate As Date?
            Public TerminationDate As Date?
            Public TerminationReasonType As String
            Public TerminationReasonName As String
            Public TerminationReasonCode As String
            Public Comment As String
            Public PortalUserId As String
            Public OwnerCompanyId As String
            Public TaxScaleId As String
            Public PayScheduleId As String
            Public PayFrequencyId As Integer?

        End Class

        ''' <summary>
        ''' Items is not initialised, so it stays Nothing until assigned. Iterating it before then
        ''' throws, so check it first. Count is Object, so its numeric type is not guaranteed.
        ''' </summary>
        Public Class ListOfEmployee
            Public Items As List(Of Employee)
            Public NextPageLink As String
            Public Count As Object
        End Class

        Public Class Address
            Public AddressId As String
            Public AddressTypeId As String
            Public Line1 As String
            Public Line2 As String
            Public Line3 As String
            Public Town As String
            Public Postcode As String
            Public Suburb As String
            Public State As String
            Public Country As String
            Public AddressType As String
            ''' <summary>
            ''' Nullable, so Nothing is a third state alongside True and False. A plain If on this
            ''' field needs .GetValueOrDefault() or a HasValue check.
            ''' </summary>
            Public IsInternational As Boolean?
        End Class

        Public Class EmergencyContact
            Public Id As String
            Public EmployeeId As String
            Public Name As String
            Public Relationship As String
            Public AreaCode As String
            Public PhoneNumber As String
            Public IsPrimary As Boolean?
        End Class

        Public Class PersonalDetail
            ''' <summary>
            ''' Kept as text, unlike Employee.HireDate. Any date arithmetic needs the caller to
            ''' parse it first.
            ''' </summary>
            Public DateOfBirth As String
            Public MaritalStatusId As Integer?
            Public IsDisabled As Boolean?
            Public Gender As String
            Public PayrollEmail As String
            Public IsPaySlipPrint As Boolean?
            Public IsPaySlipEmail As Boolean?
            Public IsPaySumEmail As Boolean?
            Public IsPaySumPrint As Boolean?
            ''' <summary>
            ''' Nothing until assigned, the same as ListOfEmployee.Items. Callers appending contacts
            ''' must create the list first.
            ''' </summary>
            Public EmergencyContacts As List(Of EmergencyContact)
        End Class

        Public Class Payment
            Public EmployeePaymentID As String
            Public BankAccountID As String
            Public TypeId As Integer?
            Public AccountName As String
            Public BankName As String
            Public Bsb As String
            Public AccountNumber As String
            Public Reference As String
            ''' <summary>
            ''' Nullable, so a payment row with no amount is Nothing rather than 0, and sums over
            ''' payments need to skip or default the missing values.
            ''' </summary>
            Public Amount As Double?
            Public AmountTypeId As Integer?
        End Class

        Public Class Tax
            Public Tfn As String
            Public State As String
            Public StateId As String
            Public Residency As Integer?
            ''' <summary>
            ''' TaxOffset, ExtraTax, ExtraTaxFromDate and NumberOfChildren are Object. The other
            ''' numeric values in Tax use Double? or Integer?, so these four need a cast before
            ''' arithmetic.
            ''' </summary>
            Public TaxOffset As Object
            Public ExtraTax As Object
            Public ExtraTaxFromDate As Object
            Public AmountTypeId As Integer?
            Public IsHelpOrTsl As Boolean?
            Public TaxScale As String
            Public TaxScaleId As String
            Public HomeCountryCode As String
            Public IncomeStreamCodeId As String
            Public IsSfss As Boolean?
            Public MedicareIncrease As Double?
            Public MedicareIncreaseId As String
            Public IsMedicareAdjustment As Boolean?
            Public IsPaySummaryNotRequired As Boolean?
            Public NumberOfChildren As Object
            Public VoluntaryFlatRate As Double?
            Public IsStatutoryRate As Boolean?
            Public LodgeTFNDeclarationViaSTP As Boolean?
            ''' <summary>
            ''' A date kept as a String, like JoinDate and LeaveStartDate. Any ordering or
            ''' comparison is done on the text unless the caller parses it.
            ''' </summary>
            Public TFNDeclarationSignedDate As String
            Public IsWithCommissionersInstalmentRate As Boolean?
        End Class

        Public Class SuperAccount
            Public Id As String
            Public PayItemsSupersId As String
            Public PayItemName As String
            Public Rate As Double?
            Public SuperFundId As String
            Public SuperFund As String
            Public FundProductId As String
            Public FundProduct As String
            Public Reference As String
            Public IsStatutoryRate As Boolean?
            Public JoinDate As String
            Public Minimum As Double?
            Public IsRescEx As Boolean?
            Public IsStatRateRescEx As Boolean?
            Public IsPercentValue As Boolean?
            Public Limit As Double?
            ''' <summary>
            ''' The only auto-implemented property in the module; every other member is a field.
            ''' Reflection over fields alone (GetFields) misses it, and reflection over properties
            ''' alone (GetProperties) finds only it.
            ''' </summary>
            Public Property HasExceededLimit As Boolean?
        End Class

        Public Class Supers
            Public IsSsReduceCc As Boolean?
            Public IsSsCountTowardsEmployerSuperContribution As Boolean?
            ''' <summary>
            ''' Not initialised, so callers must assign a list before adding accounts. IsSsReduceCc
            ''' and the other flag above are separate from the list and can be set even when it is
            ''' Nothing.
            ''' </summary>
            Public SuperAccounts As List(Of SuperAccount)
        End Class

        Public Class Leaf
            Public Id As String
            Public EmployeeId As String
            Public PayItemsLeavesId As String
            Public LeaveName As String
            Public PayItemTypeId As Integer?
            Public AnnualEntitlement As Double?
            Public AccumulationRate As Double?
            Public LeaveStartDate As String
            Public AccrualPeriod As Integer?
            ''' <summary>
            ''' Object, like LeaveCats.Maximum, while AnnualEntitlement and Loading are Double?.
            ''' Comparing a balance against this maximum requires converting it first.
            ''' </summary>
            Public Maximum As Object
            Public Loading As Double?
            Public IsPayOnTermination As Boolean?
        End Class

        Public Class Earning
            Public Id As String
            Public PayItemsEarningsId As String
            ''' <summary>
            ''' Stored as Double? here, whereas Allowance and Deduction use Calcbasis and CalcBasis
            ''' for what they hold, so code that handles all three must map each name separately.
            ''' </summary>
            Public RateBasis As Double?
            Public CustomerId As String
            Public ProjectId As String
            Public Customer As String
            Public Project As String
            Public IsBaseRate As Boolean?
            Public PayItemName As String
            Public Qty As Double?
            Public Rate As Double?
        End Class

        Public Class Allowance
            Public Id As String
            Public PayItemsAllowancesId As String
            Public Calcbasis As Double?
            Public Limit As Double?
            ''' <summary>
            ''' Customer, Project and their IDs are Object in Allowance but String in Earning.
            ''' Shared code for both classes cannot assume a string.
            ''' </summary>
            Public Customer As Object
            Public Project As Object
            Public CustomerId As Object
            Public ProjectId As Object
            Public PayItemName As String
            Public Qty As Double?
            Public Rate As Double?
        End Class

        Public Class Deduction
            Public Id As String
            Public PayItemsDeductionsId As String
            Public CalcBasis As Double?
            Public Limit As Object
            Public Payee As Object
            Public OnGrossOrNet As String
            Public IsPercentValue As Boolean?
            Public PayeeId As String
            Public ProjectId As String
            ''' <summary>
            ''' The only non-nullable number among these classes. An unset value reads as 0, so "not
            ''' given" cannot be told apart from an explicit 0.
            ''' </summary>
            Public RateType As Integer
            Public PayItemName As String
            Public Qty As Double?
            ''' <summary>
            ''' Qty and Rate are nullable like those in Earning and Allowance, so code that
            ''' multiplies them must handle Nothing. In VB, an arithmetic result that involves
            ''' Nothing is Nothing.
            ''' </summary>
            Public Rate As Double?
        End Class


    End Module
End Namespace
