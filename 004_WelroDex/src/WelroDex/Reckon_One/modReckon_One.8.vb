' Data-only classes describing employees: pay-detail lines for earnings, allowances and
' deductions, timesheet leave lines, the shape of a new employee with its addresses, phone numbers
' and electronic addresses, the id returned for an employee, and update shapes for earnings,
' emergency contacts and employee details. Almost every member is a public field or a pass-through
' property with no checks. The only behaviour is the CustomEmployeeData constructor, which creates
' its three pay-detail lists.
Imports Microsoft.VisualBasic
Imports System
Imports System.Security
Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceModel.Security
Imports System.Net.Security
Imports WelroDex.Xero
Namespace WelroDex.Reckon_One
Partial Public Module modReckon_One
    Partial Public Class CustomEmployeeData

        ''' <summary>
        ''' Creates all three lists empty, so callers can Add lines straight away instead of
        ''' checking each list for Nothing first.
        ''' </summary>
        Public Sub New()

            PayDetailEarnings = New List(Of Reckon_One.modReckon_One.EarningsDetails)
            PayDetailAllowances = New List(Of Reckon_One.modReckon_One.AllowanceDetails)
            PayDetailDeductions = New List(Of Reckon_One.modReckon_One.DeductionDetails)

        End Sub

    End Class
    ''' <summary>
    ''' Qty is text while Rate is a Double, so any arithmetic on a line must first convert Qty to a
    ''' number.
    ''' </summary>
    Public Class EarningsDetails
        Public PayItemEarningId As String
        Public Qty As String
        Public Rate As Double
        Public CustomerId As String
    End Class

    Public Class AllowanceDetails
        Public PayItemAllowanceId As String
        Public Qty As String
        Public Rate As Double
        Public CustomerId As String
    End Class

    ''' <summary>
    ''' Unlike earnings and allowances, a deduction line refers to a payee rather than a customer.
    ''' </summary>
    Public Class DeductionDetails
        Public PayItemDeductionId As String
        Public Qty As String
        Public Rate As Double
        Public PayeeId As String
    End Class

    ''' <summary>
    ''' Every numeric and boolean field is nullable, so "not supplied" (Nothing) stays distinct from
    ''' zero or False. BaseRate is a Single while the other amounts are Doubles.
    ''' </summary>
    Public Class TimesheetLeaveDetail
        Public PayItemId As String
        Public Qty As System.Nullable(Of Double)
        Public BaseRate As System.Nullable(Of Single)
        Public CustomerId As String
        Public ProjectId As String
        Public LoadingRate As System.Nullable(Of Double)
        Public IsCashout As System.Nullable(Of Boolean)
        Public LumpSumTaxOverrideAmount As System.Nullable(Of Double)
    End Class

    Public Class CreateEmployeeAddress

        Public line1 As String
        Public line2 As String
        Public line3 As String
        Public suburb As String
        Public town As String
        Public state As String
        Public postcode As String
        Public country As String
        Public type As String

    End Class
    Public Class ElectronicAddress

        Public type As String
        Public address As String

    End Class
    Public Class PhoneNumber

        Public number As String
        Public type As String

    End Class
    Public Class ReturnedEmployeeID


        Public id As String

    End Class
    ''' <summary>
    ''' Each of the three lists starts as Nothing until the caller assigns one.
    ''' </summary>
    Public Class CreateEmployeeClassv2API

        Public name As String
        Public firstName As String
        Public surname As String
        Public status As String
        Public addresses As List(Of CreateEmployeeAddress)
        Public phoneNumbers As List(Of PhoneNumber)
        Public electronicAddresses As List(Of ElectronicAddress)

    End Class
    Public Class EarningUpdate
        Public Property Id As String
        Public Property PayItemsEarningsId As String
        Public Property RateBasis As Integer
        ''' <summary>
        ''' CustomerId and ProjectId have no As clause, so they are typed Object and accept a value
        ''' of any type.
        ''' </summary>
        Public Property CustomerId
        Public Property ProjectId
        Public Property IsBaseRate As Boolean
        ''' <summary>
        ''' Qty and Rate are Integers, so a fractional value loses its fraction when assigned. For
        ''' example, 7.5 converts to 8 and 2.5 to 2.
        ''' </summary>
        Public Property Qty As Integer
        Public Property Rate As Integer
    End Class
    Public Class EmergencyContactUpdate
        Public Property Name As String
        Public Property Relationship As String
        Public Property AreaCode As String
        Public Property PhoneNumber As String
        Public Property IsPrimary As Boolean
    End Class
    Partial Public Class EmployeeDataUpdate
        ''' <summary>
        ''' Backing fields for the properties below. Each property reads and writes its field
        ''' unchanged, with no validation.
        ''' </summary>
        Private _baseRateAmount As Double
        Private _baseRateAmountType As Integer
        Private _hireDate As String
        Private _personalDetail As PersonalDetailUpdate
        Private _paymentList As List(Of PaymentUpdate)
        Private _employeeTaxData As EmployeeTaxUpdateData
        Private _leaveList As List(Of Leaf)
        Private _paySetup As PaySetupUpdate

        Public Property BaseRateAmount As Double
            Get
                Return _baseRateAmount
            End Get
            Set(value As Double)
                _baseRateAmount = value
            End Set
        End Property

        Public Property BaseRateAmountType As Integer
            Get
                Return _baseRateAmountType
            End Get
            Set(value As Integer)
                _baseRateAmountType = value
            End Set
        End Property

        ''' <summary>
        ''' The hire date is held as a string, so its format is whatever the caller supplies.
        ''' </summary>
        Public Property HireDate As String
            Get
                Return _hireDate
            End Get
            Set(value As String)
                _hireDate = value
            End Set
        End Property

        Public Property PersonalDetail As PersonalDetailUpdate
            Get
                Return _personalDetail
            End Get
            Set(value As PersonalDetailUpdate)
                _personalDetail = value
            End Set
        End Property
    End Class
End Module
End Namespace
