' Holds plain data classes whose public lower-camel-case fields mirror the keys of New Zealand
' payroll JSON payloads, so a JSON deserializer can fill them by name. The envelope classes at the
' end carry shared status fields plus lists of the entity classes above them. Nested types link
' the layers: an employee holds an address, a full timesheet holds its lines, leave holds its
' periods, and settings hold accounts. No class has behaviour, so nothing here depends on call
' order.
Namespace WelroDex.XeroJSON

  Partial Public Module modXero

#Region "Payroll NZ"

#Region "classes to pull json query into"

    Partial Public Class SalaryAndWageNZ
    End Class

    ''' <summary>
    ''' Every numeric field is nullable, so an instance can carry only some of the numbers, with the
    ''' rest left as Nothing rather than zero.
    ''' </summary>
    Public Class UpdateSalaryAndWageNZ
      Public earningsRateID As String
      Public numberOfUnitsPerWeek As Double?
      Public ratePerUnit As Double?
      Public numberOfUnitsPerDay As Double?
      Public effectiveFrom As String
      Public annualSalary As Double?
      Public daysPerWeek As Double?
      Public status As String
      Public paymentType As String
    End Class

    Public Class AddressNZ
      Public addressLine1 As String
      Public addressLine2 As String
      Public city As String
      Public suburb As String
      Public countryName As String
      Public postCode As String
    End Class

    Public Class EmployeeNZ
      Public employeeID As String
      Public firstName As String
      Public lastName As String
      ''' <summary>
      ''' Birth and audit dates become nullable Date values, while startDate stays as raw text and
      ''' is never parsed here.
      ''' </summary>
      Public dateOfBirth As Date?
      Public gender As String
      Public email As String
      Public phoneNumber As String
      Public startDate As String
      Public address As AddressNZ
      Public payrollCalendarID As String
      Public updatedDateUTC As Date?
      Public createdDateUTC As Date?
      Public endDate As Date?
    End Class

    Public Class PeriodNZ
      Public periodStartDate As String
      Public periodEndDate As String
      ''' <summary>
      ''' Unlike most numbers in this file, this is not nullable, so an absent value reads as zero
      ''' and looks the same as a real zero.
      ''' </summary>
      Public numberOfUnits As Double
      Public periodStatus As String
    End Class

    Public Class TimesheetNZ
      Public payrollCalendarID As String
      Public employeeID As String
      Public startDate As String
      Public endDate As String
    End Class

    Public Class TimesheetLinesNZ
      Public timesheetLineID As String
      ''' <summary>
      ''' The brackets let the reserved word Date serve as the field name, so it still matches the
      ''' JSON key date.
      ''' </summary>
      Public [date] As String
      Public earningsRateID As String
      Public numberOfUnits As Double?
      Public trackingItemID As String
    End Class


    Public Class FullTimeseetNZ
      Public timesheetID As String
      Public payrollCalendarID As String
      Public employeeID As String
      Public startDate As Date?
      Public endDate As Date?
      Public status As String
      ''' <summary>
      ''' totalHours is its own field, so nothing here checks it against the sum of the lines'
      ''' numberOfUnits.
      ''' </summary>
      Public totalHours As Double?
      Public updatedDateUTC As Date?
      Public timesheetLines As List(Of TimesheetLinesNZ)
    End Class

    Public Class LeaveNZ
      Public leaveID As String
      Public leaveTypeID As String
      Public description As String
      Public startDate As String
      Public endDate As String
      ''' <summary>
      ''' This is the only list field in the file that starts as an empty list, so an instance built
      ''' in code can be looped over without a Nothing check.
      ''' </summary>
      Public periods As New List(Of PeriodNZ)
      ''' <summary>
      ''' Not nullable, so a missing timestamp leaves the default Date value instead of Nothing.
      ''' </summary>
      Public updatedDateUTC As Date

    End Class

    Public Class LeaveBalanceNZ
      Public name As String
      Public leaveTypeID As String
      Public balance As Double?
      Public typeOfUnits As String
    End Class

    Public Class EmploymentNZ
      Public payrollCalendarID As String
      Public startDate As String


    End Class

    Public Class LeaveTypeNZ
      Public leaveTypeID As String
      Public name As String
      Public isPaidLeave As Boolean
      Public showOnPayslip As Boolean
      Public updatedDateUTC As Date
      Public isActive As Boolean

    End Class


    Public Class AccountNZ
      Public accountID As String
      Public type As String
      Public code As String
      Public name As String
    End Class

    Public Class EarningsRateNZ
      Public earningsRateID As String
      Public name As String
      Public earningsType As String
      Public rateType As String
      Public typeOfUnits As String
      Public currentRecord As Boolean
      Public expenseAccountID As String
      ''' <summary>
      ''' All three amounts are nullable, so one rate can carry any subset of fixed amount, per-unit
      ''' rate and multiple.
      ''' </summary>
      Public fixedAmount As Double?
      Public ratePerUnit As Double?
      Public multipleOfOrdinaryEarningsRate As Double?
    End Class

    Public Class DeductionNZ
      Public deductionId As String
      Public deductionName As String
      Public deductionCategory As String
      Public liabilityAccountId As String
      Public currentRecord As Boolean
      Public standardAmount As Double?
    End Class

    Public Class SettingsNZ
      Public accounts As List(Of AccountNZ)
    End Class

    Public Class TrackingCategoriesNZ
      Public employeeGroupsTrackingCategoryID As String
      Public timesheetTrackingCategoryID As String
    End Class


    Public Class PayRunCalendarNZ
      Public payrollCalendarID As String
      Public name As String
      Public calendarType As String
      Public periodStartDate As String
      Public periodEndDate As String
      Public paymentDate As String
      Public updatedDateUTC As Date
    End Class

    ''' <summary>
    ''' Each envelope repeats the same status fields; the list fields are not initialised, so
    ''' collections absent from a payload stay Nothing.
    ''' </summary>
    Public Class EmployeesNZ
      Public id As String
      Public providerName As String
      Public dateTimeUTC As Date
      Public httpStatusCode As String
      Public pagination As Pagination
      ''' <summary>
      ''' Typed as Object, so any error structure is kept as whatever the deserializer builds for
      ''' it.
      ''' </summary>
      Public problem As Object
      Public employees As List(Of EmployeeNZ)
      Public salaryAndWages As List(Of SalaryAndWageNZ)
      Public leaveBalances As List(Of LeaveBalanceNZ)
      Public leave As List(Of LeaveNZ)
    End Class

    Public Class LeaveRequestsNZ
      Public id As String
      Public providerName As String
      Public dateTimeUTC As Date
      Public httpStatusCode As String
      ''' <summary>
      ''' Object here rather than the Pagination type used by the other envelopes, so its contents
      ''' must be inspected at run time.
      ''' </summary>
      Public pagination As Object
      Public problem As Object
      Public leave As List(Of LeaveNZ)
    End Class

    Public Class PayItemsNZ
      Public id As String
      Public providerName As String
      Public dateTimeUTC As Date
      Public httpStatusCode As String
      Public pagination As Pagination
      Public problem As Object
      Public settings As SettingsNZ
      Public trackingCategories As TrackingCategoriesNZ
      Public leaveTypes As List(Of LeaveTypeNZ)
      Public earningsRates As List(Of EarningsRateNZ)
      Public deductions As List(Of DeductionNZ)
    End Class

#End Region

#End Region

  End Module

End Namespace
