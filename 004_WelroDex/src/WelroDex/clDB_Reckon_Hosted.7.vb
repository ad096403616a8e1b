' Nested classes that XmlSerializer maps onto response XML for wage payroll items and employee
' details. PayrollItemWageQueryRs is the document root: it carries status attributes and a list of
' PayrollItemWageRet entries. The other types attach through properties: Earnings points to a
' PayrollItemWageRef, and EmployeeTaxInfo holds a list of EmployeeTax entries. Every leaf value is
' kept as a string, so callers must parse numbers and flags themselves.
Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted
    Implements PayrollExporter.IAppInfo

#Region "XmlRoot Objects for XMLDerialization"

#Region "PayrollItemWageRet elements"
    Partial Public Class PayrollItemWageRet
    End Class

    ''' <summary>
    ''' The XmlRoot name applies only when this type is deserialized as the document root. If the
    ''' root element's name differs (the match is case-sensitive), XmlSerializer throws
    ''' InvalidOperationException.
    ''' </summary>
    <Xml.Serialization.XmlRoot(ElementName:="PayrollItemWageQueryRs")> _
    Public Class PayrollItemWageQueryRs
        ''' <summary>
        ''' XmlElement on a List, without an XmlArray wrapper, means repeated PayrollItemWageRet
        ''' elements sit directly under the root, so three sibling elements become a three-item list
        ''' in document order.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="PayrollItemWageRet")> _
        Public Property PayrollItemWageRet As Generic.List(Of PayrollItemWageRet)
        ''' <summary>
        ''' The four status values come from attributes on the root element itself, not from child
        ''' elements. An attribute such as statusCode="0" arrives as the string "0", not as an
        ''' integer.
        ''' </summary>
        <Xml.Serialization.XmlAttribute(AttributeName:="requestID")> _
        Public Property RequestID As String
        <Xml.Serialization.XmlAttribute(AttributeName:="statusCode")> _
        Public Property StatusCode As String
        <Xml.Serialization.XmlAttribute(AttributeName:="statusSeverity")> _
        Public Property StatusSeverity As String
        <Xml.Serialization.XmlAttribute(AttributeName:="statusMessage")> _
        Public Property StatusMessage As String
    End Class

    ''' <summary>
    ''' When this type is nested, the parent property's XmlElement name takes precedence over this
    ''' XmlRoot. Only State is mapped, and XmlSerializer skips any other child elements by default.
    ''' </summary>
    <Xml.Serialization.XmlRoot(ElementName:="EmployeeAddress")> _
    Public Class EmployeeAddress
        <Xml.Serialization.XmlElement(ElementName:="State")> _
        Public Property State As String
    End Class

    <Xml.Serialization.XmlRoot(ElementName:="PayrollItemWageRef")> _
    Public Class PayrollItemWageRef
        <Xml.Serialization.XmlElement(ElementName:="ListID")> _
        Public Property ListID As String
        <Xml.Serialization.XmlElement(ElementName:="FullName")> _
        Public Property FullName As String
    End Class

    <Xml.Serialization.XmlRoot(ElementName:="Earnings")> _
    Public Class Earnings
        <Xml.Serialization.XmlElement(ElementName:="PayrollItemWageRef")> _
        Public Property PayrollItemWageRef As PayrollItemWageRef
        ''' <summary>
        ''' Rate stays text, so a value like "25.50" must be parsed by the caller, preferably with
        ''' the invariant culture.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="Rate")> _
        Public Property Rate As String
    End Class

    <Xml.Serialization.XmlRoot(ElementName:="SickHours")> _
    Public Class SickHours
        <Xml.Serialization.XmlElement(ElementName:="HoursAvailable")> _
        Public Property HoursAvailable As String
        <Xml.Serialization.XmlElement(ElementName:="AccrualPeriod")> _
        Public Property AccrualPeriod As String
        <Xml.Serialization.XmlElement(ElementName:="HoursAccrued")> _
        Public Property HoursAccrued As String
        <Xml.Serialization.XmlElement(ElementName:="MaximumHours")> _
        Public Property MaximumHours As String
        ''' <summary>
        ''' This flag is a string, so a value such as "true" must be compared as text rather than
        ''' read as a Boolean.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="IsResettingHoursEachNewYear")> _
        Public Property IsResettingHoursEachNewYear As String
    End Class

    <Xml.Serialization.XmlRoot(ElementName:="VacationHours")> _
    Public Class VacationHours
        <Xml.Serialization.XmlElement(ElementName:="HoursAvailable")> _
        Public Property HoursAvailable As String
        <Xml.Serialization.XmlElement(ElementName:="AccrualPeriod")> _
        Public Property AccrualPeriod As String
        <Xml.Serialization.XmlElement(ElementName:="HoursAccrued")> _
        Public Property HoursAccrued As String
        <Xml.Serialization.XmlElement(ElementName:="MaximumHours")> _
        Public Property MaximumHours As String
        ''' <summary>
        ''' VacationHours has the same shape as SickHours, but the two are separate types bound to
        ''' different element names.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="IsResettingHoursEachNewYear")> _
        Public Property IsResettingHoursEachNewYear As String
    End Class

    <Xml.Serialization.XmlRoot(ElementName:="EmployeeTax")> _
    Public Class EmployeeTax
        <Xml.Serialization.XmlElement(ElementName:="IsSubjectToTax")> _
        Public Property IsSubjectToTax As String
        ''' <summary>
        ''' Each EmployeeTax pairs the subject-to-tax flag with a reference to a tax payroll item.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="PayrollItemTaxRef")> _
        Public Property PayrollItemTaxRef As PayrollItemTaxRef
    End Class

    <Xml.Serialization.XmlRoot(ElementName:="EmployeeTaxInfo")> _
    Partial Public Class EmployeeTaxInfo
        ''' <summary>
        ''' StateLived and StateWorked are mapped separately, so a record can hold two different
        ''' states.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="StateLived")> _
        Public Property StateLived As String
        <Xml.Serialization.XmlElement(ElementName:="StateWorked")> _
        Public Property StateWorked As String

        <Xml.Serialization.XmlElement(ElementName:="IsStandardTaxationRequired")> _
        Public Property IsStandardTaxationRequired As String
        ''' <summary>
        ''' Repeated EmployeeTax elements appear unwrapped under EmployeeTaxInfo, and the list keeps
        ''' their order.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="EmployeeTax")> _
        Public Property EmployeeTax As Generic.List(Of EmployeeTax)
    End Class

#End Region

#End Region

End Class
End Namespace
