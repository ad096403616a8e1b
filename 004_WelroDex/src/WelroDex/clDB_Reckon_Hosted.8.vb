' Defines the XML shapes for an employee query exchange: a response object with status attributes
' and a list of employee records, a class query request, and a class record. Each class is a plain
' property bag that XmlSerializer fills or writes by matching the element and attribute names on
' its properties. Data flows one way through nesting: EmployeeQueryRs holds EmployeeRet items,
' each EmployeeRet holds an EmployeeAddress and an EmployeePayrollInfo, and that payroll block
' holds Earnings, SickHours, VacationHours and EmployeeTaxInfo. No member parses, converts or
' validates a value.
Imports System.Math
Imports System.Web
Imports System.Xml.Serialization
Imports System.Xml

Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted : Implements PayrollExporter.IAppInfo

    Partial Public Class EmployeeTaxInfo
    End Class

    ''' <summary>
    ''' The root name only applies when this class is serialized on its own; nested inside
    ''' EmployeeRet, the element name comes from the EmployeeRet.EmployeePayrollInfo property's
    ''' attribute, which uses the same text.
    ''' </summary>
    <XmlRootAttribute("EmployeePayrollInfo")>
    Public Class EmployeePayrollInfo
        ''' <summary>
        ''' Flags, the pay period and other values are kept as raw strings, so text such as a yes/no
        ''' word passes through unparsed and unchecked.
        ''' </summary>
        Private _coveredByPensionPlan As String
        Private _payPeriod As String
        Private _earnings As List(Of clDB_Reckon_Hosted.Earnings)
        Private _usesTimeDataForPaychecks As String
        Private _sickHours As clDB_Reckon_Hosted.SickHours
        Private _vacationHours As clDB_Reckon_Hosted.VacationHours
        Private _taxInfo As clDB_Reckon_Hosted.EmployeeTaxInfo

        <XmlElementAttribute("IsCoveredByQualifiedPensionPlan")>
        Public Property IsCoveredByQualifiedPensionPlan As String
            Get
                Return _coveredByPensionPlan
            End Get
            Set(value As String)
                _coveredByPensionPlan = value
            End Set
        End Property

        <XmlElementAttribute("PayPeriod")>
        Public Property PayPeriod As String
            Get
                Return _payPeriod
            End Get
            Set(value As String)
                _payPeriod = value
            End Set
        End Property

        ''' <summary>
        ''' Because this list property uses XmlElementAttribute rather than XmlArrayAttribute, each
        ''' repeated &lt;Earnings&gt; child maps to one list item with no wrapping element. For
        ''' example, three sibling &lt;Earnings&gt; elements give a three-item list.
        ''' </summary>
        <XmlElementAttribute("Earnings")>
        Public Property Earnings As List(Of clDB_Reckon_Hosted.Earnings)
            Get
                Return _earnings
            End Get
            Set(value As List(Of clDB_Reckon_Hosted.Earnings))
                _earnings = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text like the other flags, so comparing it to a Boolean is up to the caller.
        ''' </summary>
        <XmlElementAttribute("IsUsingTimeDataToCreatePaychecks")>
        Public Property IsUsingTimeDataToCreatePaychecks As String
            Get
                Return _usesTimeDataForPaychecks
            End Get
            Set(value As String)
                _usesTimeDataForPaychecks = value
            End Set
        End Property

        <XmlElementAttribute("SickHours")>
        Public Property SickHours As clDB_Reckon_Hosted.SickHours
            Get
                Return _sickHours
            End Get
            Set(value As clDB_Reckon_Hosted.SickHours)
                _sickHours = value
            End Set
        End Property

        <XmlElementAttribute("VacationHours")>
        Public Property VacationHours As clDB_Reckon_Hosted.VacationHours
            Get
                Return _vacationHours
            End Get
            Set(value As clDB_Reckon_Hosted.VacationHours)
                _vacationHours = value
            End Set
        End Property

        <XmlElementAttribute("EmployeeTaxInfo")>
        Public Property EmployeeTaxInfo As clDB_Reckon_Hosted.EmployeeTaxInfo
            Get
                Return _taxInfo
            End Get
            Set(value As clDB_Reckon_Hosted.EmployeeTaxInfo)
                _taxInfo = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Each employee record in a query response maps to one instance of this class. Child elements
    ''' are matched by name, and elements with no matching property are skipped by the serializer
    ''' rather than stored.
    ''' </summary>
    <XmlRootAttribute("EmployeeRet")>
    Public Class EmployeeRet
        ''' <summary>
        ''' Each field backs exactly one property, and the getters and setters add no logic, so a
        ''' value read from XML is returned unchanged.
        ''' </summary>
        Private _listIdValue As String
        Private _timeCreatedValue As String
        Private _timeModifiedValue As String
        Private _editSequenceValue As String
        Private _nameValue As String
        Private _isActiveValue As String
        Private _firstNameValue As String
        Private _lastNameValue As String
        Private _addressValue As clDB_Reckon_Hosted.EmployeeAddress
        Private _printAsValue As String
        Private _emailValue As String
        Private _employeeTypeValue As String
        Private _hiredDateValue As String
        Private _accountNumberValue As String
        Private _payrollInfoValue As clDB_Reckon_Hosted.EmployeePayrollInfo
        Private _birthDateValue As String
        Private _genderValue As String

        ''' <summary>
        ''' The '[Required] marks on this and the following properties are not enforced here. A
        ''' response missing one of these elements still deserializes, and the property is simply
        ''' left as Nothing.
        ''' </summary>
        <XmlElementAttribute("ListID")>
        Public Property ListID As String '[Required]
            Get
                Return _listIdValue
            End Get
            Set(value As String)
                _listIdValue = value
            End Set
        End Property

        ''' <summary>
        ''' Times are held as the text from the XML, so no time zone or format handling happens in
        ''' this class.
        ''' </summary>
        <XmlElementAttribute("TimeCreated")>
        Public Property TimeCreated As String '[Required]
            Get
                Return _timeCreatedValue
            End Get
            Set(value As String)
                _timeCreatedValue = value
            End Set
        End Property

        <XmlElementAttribute("TimeModified")>
        Public Property TimeModified As String '[Required]
            Get
                Return _timeModifiedValue
            End Get
            Set(value As String)
                _timeModifiedValue = value
            End Set
        End Property

        ''' <summary>
        ''' Read and written as opaque text with no parsing or comparison.
        ''' </summary>
        <XmlElementAttribute("EditSequence")>
        Public Property EditSequence As String '[Required]
            Get
                Return _editSequenceValue
            End Get
            Set(value As String)
                _editSequenceValue = value
            End Set
        End Property

        <XmlElementAttribute("Name")>
        Public Property Name As String '[Required]
            Get
                Return _nameValue
            End Get
            Set(value As String)
                _nameValue = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a string, so a caller testing activity must compare text rather than a Boolean.
        ''' </summary>
        <XmlElementAttribute("IsActive")>
        Public Property IsActive As String '[Required]
            Get
                Return _isActiveValue
            End Get
            Set(value As String)
                _isActiveValue = value
            End Set
        End Property

        <XmlElementAttribute("FirstName")>
        Public Property FirstName As String '[Required]
            Get
                Return _firstNameValue
            End Get
            Set(value As String)
                _firstNameValue = value
            End Set
        End Property

        <XmlElementAttribute("LastName")>
        Public Property LastName As String '[Required]
            Get
                Return _lastNameValue
            End Get
            Set(value As String)
                _lastNameValue = value
            End Set
        End Property

        ''' <summary>
        ''' Nested object: when the &lt;EmployeeAddress&gt; element is absent, this reference stays
        ''' Nothing, so callers must check it before reading address fields.
        ''' </summary>
        <XmlElementAttribute("EmployeeAddress")>
        Public Property EmployeeAddress As clDB_Reckon_Hosted.EmployeeAddress
            Get
                Return _addressValue
            End Get
            Set(value As clDB_Reckon_Hosted.EmployeeAddress)
                _addressValue = value
            End Set
        End Property

        <XmlElementAttribute("PrintAs")>
        Public Property PrintAs As String
            Get
                Return _printAsValue
            End Get
            Set(value As String)
                _printAsValue = value
            End Set
        End Property

        <XmlElementAttribute("Email")>
        Public Property Email As String
            Get
                Return _emailValue
            End Get
            Set(value As String)
                _emailValue = value
            End Set
        End Property

        <XmlElementAttribute("EmployeeType")>
        Public Property EmployeeType As String
            Get
                Return _employeeTypeValue
            End Get
            Set(value As String)
                _employeeTypeValue = value
            End Set
        End Property

        ''' <summary>
        ''' As with the other dates, no format is imposed, so any text in the element is accepted.
        ''' </summary>
        <XmlElementAttribute("HiredDate")>
        Public Property HiredDate As String
            Get
                Return _hiredDateValue
            End Get
            Set(value As String)
                _hiredDateValue = value
            End Set
        End Property

        <XmlElementAttribute("AccountNumber")>
        Public Property AccountNumber As String
            Get
                Return _accountNumberValue
            End Get
            Set(value As String)
                _accountNumberValue = value
            End Set
        End Property

        ''' <summary>
        ''' Links the record to its payroll block. This is the only path from an employee record to
        ''' Earnings, sick hours, vacation hours and tax information.
        ''' </summary>
        <XmlElementAttribute("EmployeePayrollInfo")>
        Public Property EmployeePayrollInfo As clDB_Reckon_Hosted.EmployeePayrollInfo
            Get
                Return _payrollInfoValue
            End Get
            Set(value As clDB_Reckon_Hosted.EmployeePayrollInfo)
                _payrollInfoValue = value
            End Set
        End Property

        ''' <summary>
        ''' Birth date and gender are carried as plain strings with no validation or mapping.
        ''' </summary>
        <XmlElementAttribute("BirthDate")>
        Public Property BirthDate As String
            Get
                Return _birthDateValue
            End Get
            Set(value As String)
                _birthDateValue = value
            End Set
        End Property

        <XmlElementAttribute("Gender")>
        Public Property Gender As String
            Get
                Return _genderValue
            End Get
            Set(value As String)
                _genderValue = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Outer element of an employee query response. Status values are read from attributes on this
    ''' element, and records are read from its children. For example, &lt;EmployeeQueryRs
    ''' requestID="2" statusCode="0"&gt; with two &lt;EmployeeRet&gt; children gives RequestID "2",
    ''' StatusCode "0" and a two-item EmployeeRet list.
    ''' </summary>
    <XmlRootAttribute("EmployeeQueryRs")>
    Public Class EmployeeQueryRs
        Private _employeeRets As List(Of clDB_Reckon_Hosted.EmployeeRet)
        Private _requestIdValue As String
        Private _statusCodeValue As String
        Private _statusSeverityValue As String
        Private _statusMessageValue As String

        ''' <summary>
        ''' This is a flat repetition of &lt;EmployeeRet&gt; siblings with no wrapper element,
        ''' matching the pattern used for Earnings.
        ''' </summary>
        <XmlElementAttribute("EmployeeRet")>
        Public Property EmployeeRet As List(Of clDB_Reckon_Hosted.EmployeeRet)
            Get
                Return _employeeRets
            End Get
            Set(value As List(Of clDB_Reckon_Hosted.EmployeeRet))
                _employeeRets = value
            End Set
        End Property

        ''' <summary>
        ''' XmlAttribute maps this property to an attribute of the response element rather than a
        ''' child element, and the attribute name is case-sensitive.
        ''' </summary>
        <XmlAttribute(AttributeName:="requestID")>
        Public Property RequestID As String
            Get
                Return _requestIdValue
            End Get
            Set(value As String)
                _requestIdValue = value
            End Set
        End Property

        ''' <summary>
        ''' The status code, severity and message are stored exactly as received. Deciding whether
        ''' the query succeeded is left to code that reads them.
        ''' </summary>
        <XmlAttribute(AttributeName:="statusCode")>
        Public Property StatusCode As String
            Get
                Return _statusCodeValue
            End Get
            Set(value As String)
                _statusCodeValue = value
            End Set
        End Property

        <XmlAttribute(AttributeName:="statusSeverity")>
        Public Property StatusSeverity As String
            Get
                Return _statusSeverityValue
            End Get
            Set(value As String)
                _statusSeverityValue = value
            End Set
        End Property

        <XmlAttribute(AttributeName:="statusMessage")>
        Public Property StatusMessage As String
            Get
                Return _statusMessageValue
            End Get
            Set(value As String)
                _statusMessageValue = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A request object whose only serialized content is the requestID attribute, so serializing it
    ''' produces an empty &lt;ClassQueryRq&gt; element carrying that attribute.
    ''' </summary>
    <XmlRootAttribute("ClassQueryRq")>
    Public Class ClassQueryRq
        Private _requestIdValue As String

        <XmlAttribute(AttributeName:="requestID")>
        Public Property RequestID As String '[Required]
            Get
                Return _requestIdValue
            End Get
            Set(value As String)
                _requestIdValue = value
            End Set
        End Property
    End Class

    <XmlRootAttribute("ClassRet")>
    Partial Public Class ClassRet
        ''' <summary>
        ''' These fields are private and have no properties in this class body. XmlSerializer reads
        ''' and writes only public members, so these values enter or leave XML only through
        ''' properties that expose them.
        ''' </summary>
        Private _listId As String
        Private _timeCreated As String
        Private _timeModified As String
        Private _editSequence As String
        Private _name As String
        Private _fullName As String
        Private _isActive As String
        Private _sublevel As String
        ''' <summary>
        ''' Reference to the parent of this entry, held as the ParentRef type rather than a string,
        ''' unlike every other field here.
        ''' </summary>
        Private _parentRef As clDB_Reckon_Hosted.ParentRef
    End Class

End Class
End Namespace
