Imports System.IO
Imports System.Web
Imports System.Web.Script.Serialization
Imports WelroDex
Namespace WelroDex.Reckon_One
Partial Public Module modReckon_One
    ''' <summary>
    ''' Class used to represent an employee setup
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class EmployeeDataUpdate

        ''' <summary>
        ''' All the pay information
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Payments As List(Of PaymentUpdate)
            Get
                ' This returns the stored list, not a copy, so adding to Payments directly changes
                ' this update once a list has been assigned.
                Return _paymentList
            End Get
            Set(value As List(Of PaymentUpdate))
                ' The caller's list itself is kept, not a copy. Items added or removed through
                ' either reference later show up in this update. Assigning Nothing is accepted and
                ' clears the payments.
                _paymentList = value
            End Set
        End Property
        ''' <summary>
        ''' Tax Information
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Tax As EmployeeTaxUpdateData
            Get
                Return _employeeTaxData
            End Get
            Set(value As EmployeeTaxUpdateData)
                ' The caller's tax object is kept by reference, so changing its fields after
                ' assignment also changes this update.
                _employeeTaxData = value
            End Set
        End Property
        ''' <summary>
        ''' Employees leaves
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Leaves As List(Of Leaf)
            Get
                Return _leaveList
            End Get
            Set(value As List(Of Leaf))
                ' As with Payments, the caller's list is shared rather than copied, and Nothing is
                ' accepted.
                _leaveList = value
            End Set
        End Property
        ''' <summary>
        ''' All employee pay setup information
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PaySetup As PaySetupUpdate
            Get
                Return _paySetup
            End Get
            Set(value As PaySetupUpdate)
                ' There is no check here: Nothing is stored as given, and the pay setup object is
                ' shared with the caller rather than copied.
                _paySetup = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Employee Personal Details
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PersonalDetailUpdate

        ''' <summary>
        ''' Date of birth
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DateOfBirth As String
        ''' <summary>
        ''' Gender ID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property GenderId As Integer
        ''' <summary>
        ''' Payroll Email
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PayrollEmail As String
        ''' <summary>
        ''' The employees emergency contacts
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EmergencyContacts As List(Of EmergencyContactUpdate)
    End Class

    ''' <summary>
    ''' The main class which is used to create or update Reckon employees.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class UpdateEmployee
        ''' <summary>
        ''' USed to populate the description tag of an employee along with the firstname,middle name and last name
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Description As String
        ''' <summary>
        ''' The first name. Also used for branches in the Branches Name field.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FirstNameBranchName As String
        ''' <summary>
        ''' The surname of a person otherwise used in the Business Name field for non-personal employees
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SurnameBusinessName As String 'Organisation Name or Last
        ''' <summary>
        ''' Indicates whether the employee is also a customer
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsCustomer As Boolean
        ''' <summary>
        ''' Indicates whether the employee is a supplier
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsSupplier As Boolean
        ''' <summary>
        ''' Is the employee active?
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsActive As Boolean
        ''' <summary>
        ''' Employee is a person or Branch/Business
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsPerson As Boolean
        ''' <summary>
        ''' Email Address
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Email As String

        ''' <summary>
        ''' Employee Mobile Number
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MobileNumber As String
        ''' <summary>
        ''' Indicates if the employee has a registered business address
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsBusinessAddressDifferent As Boolean
        ''' <summary>
        ''' Is the employee indeed an employee
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsEmployee As Boolean
        ''' <summary>
        ''' Person Addresses
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Addresses As List(Of Address)
        ''' <summary>
        ''' Additional employee data which is specific to the Payroll and pay information
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EmployeeData As EmployeeDataUpdate
    End Class

    ''' <summary>
    ''' Specifies an update for an employees taxation information
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class EmployeeTaxUpdateData
        Private _residency As Integer
        Private _taxNoteText As String
        Private _exemptFlag As Boolean
        Private _isSfss As Boolean
        Private _foreignFlag As Boolean
        ''' <summary>
        ''' The count is held as text rather than a number, so nothing here checks that it is a
        ''' whole, non-negative value.
        ''' </summary>
        Private _numberOfChildren As String
        Private _isStaturotyRate As Boolean

        ''' <summary>
        ''' The Tax File Number (TFN)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Tfn As String

    End Class
    ''' <summary>
    ''' Employee Total Super Accounts
    ''' </summary>
    ''' <remarks></remarks>
    Public Class EmployeeSupersUpdate
        ''' <summary>
        ''' Employees super accounts
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SuperAccounts As List(Of EmployeeSuperAccountUpdateData)
    End Class

    ''' <summary>
    ''' Key Reckon design class which displays all employee pay setup information
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PaySetupUpdate
        ''' <summary>
        ''' Employees total earnings
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Earnings As List(Of Earning)
        ''' <summary>
        ''' Employees total allowances
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Allowances As List(Of Allowance)
        ''' <summary>
        ''' Employees total deductions
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Deductions As List(Of Deduction)
        ''' <summary>
        ''' Employees total contributions
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CompanyContributions As List(Of CompanyContribution)
        ''' <summary>
        ''' All super accounts
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Supers As EmployeeSupersUpdate
    End Class
    ''' <summary>
    ''' Indicates account information
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PaymentUpdate
        ''' <summary>
        ''' Account name
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AccountName As String
        ''' <summary>
        ''' Account BSB or SWIFT Code
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Bsb As String
        ''' <summary>
        ''' Account holders account number
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AccountNumber As String

    End Class

    ''' <summary>
    ''' Shows super account contribution update data
    ''' </summary>
    ''' <remarks></remarks>
    Public Class EmployeeSuperAccountUpdateData
        ''' <summary>
        ''' Identifier of the super fund
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SuperFund As String
    End Class
End Module
End Namespace
