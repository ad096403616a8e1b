' Maps QBXML request and response messages onto classes that XmlSerializer can read and write,
' nested inside the payroll exporter class. A response deserializes from the QBXML root into
' QBXMLMsgsRs, where each property holds one kind of query result, such as VendorQueryRs. Outgoing
' requests are built as a QBXMLMsgsRq object and then serialized. Wire names come from the Xml
' attributes, so a property name can differ from its element name without effect.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports System.Xml
Imports System.Web
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports ObsaTo.bridato_vb6

Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted
    Implements PayrollExporter.IAppInfo

#Region "---< QBXML responses >---"

    Partial Public Class VendorRet
        ''' <summary>
        ''' Reads the LastName child of each VendorRet element; if that element is absent, the
        ''' property stays Nothing.
        ''' </summary>
        <XmlElement(ElementName:="LastName")>
        Public Property LastName As String

        <XmlElement(ElementName:="Salutation")>
        Public Property Salutation As String
    End Class

    <XmlRoot(ElementName:="VendorQueryRs")>
    Public Class VendorQueryRs
        ''' <summary>
        ''' Repeated VendorRet elements are collected into this list. When a response has no
        ''' VendorRet element, the list stays Nothing, so check it before looping.
        ''' </summary>
        <XmlElement(ElementName:="VendorRet")>
        Public Property VendorRet As List(Of VendorRet)

        ''' <summary>
        ''' These four status values are attributes on the VendorQueryRs element itself, not child
        ''' elements. A statusCode that is not an integer makes deserialization fail.
        ''' </summary>
        <XmlAttribute(AttributeName:="requestID")>
        Public Property RequestID As Integer
        <XmlAttribute(AttributeName:="statusCode")>
        Public Property StatusCode As Integer
        <XmlAttribute(AttributeName:="statusSeverity")>
        Public Property StatusSeverity As String
        <XmlAttribute(AttributeName:="statusMessage")>
        Public Property StatusMessage As String
        ''' <summary>
        ''' Captures any text that sits directly inside VendorQueryRs, alongside its child elements.
        ''' </summary>
        <XmlText()>
        Public Property Text As String
    End Class

    ''' <summary>
    ''' Only the response types listed here are read. The serializer skips other elements inside
    ''' QBXMLMsgsRs, and any response that is absent leaves its property Nothing.
    ''' </summary>
    <XmlRoot(ElementName:="QBXMLMsgsRs")>
    Public Class QBXMLMsgsRs
        <XmlElement(ElementName:="PayrollItemWageQueryRs")>
        Public Property PayrollItemWageQueryRs As PayrollItemWageQueryRs

        <XmlElement(ElementName:="EmployeeQueryRs")>
        Public Property EmployeeQueryRs As EmployeeQueryRs

        <XmlElement(ElementName:="ClassQueryRs")>
        Public Property ClassQueryRs As ClassQueryRs

        <XmlElement(ElementName:="CustomerQueryRs")>
        Public Property CustomerQueryRs As CustomerQueryRs

        <XmlElement(ElementName:="TimeTrackingQueryRs")>
        Public Property TimeTrackingQueryRs As TimeTrackingQueryRs

        <XmlElement(ElementName:="ItemServiceQueryRs")>
        Public Property ItemServiceQueryRs As ItemServiceQueryRs

        <XmlElement(ElementName:="VendorQueryRs")>
        Public Property VendorQueryRs As VendorQueryRs
    End Class

    ''' <summary>
    ''' Deserialize a complete response with an XmlSerializer for this type; the messages sit one
    ''' level down, under QBXMLMsgsRs.
    ''' </summary>
    <XmlRoot(ElementName:="QBXML")>
    Public Class QBXML
        <XmlElement(ElementName:="QBXMLMsgsRs")>
        Public Property QBXMLMsgsRs As QBXMLMsgsRs
    End Class

#End Region
#Region "---< QBXML Requests >---"
    <XmlRoot(ElementName:="QBXMLMsgsRq")>
    Public Class QBXMLMsgsRq
        ''' <summary>
        ''' Each list is written as repeated sibling elements, so one message can carry several
        ''' employee changes or time entries. A list left as Nothing writes no element.
        ''' </summary>
        <XmlElement(ElementName:="EmployeeModRq")>
        Public Property EmployeeModRq As List(Of EmployeeModRq)

        <XmlElement(ElementName:="TimeTrackingAddRq")>
        Public Property TimeTrackingAddRq As List(Of TimeTrackingAddRq)

        <XmlElement(ElementName:="ClassQueryRq")>
        Public Property ClassQueryRq As ClassQueryRq

        <XmlElement(ElementName:="CustomerQueryRq")>
        Public Property CustomerQueryRq As CustomerQueryRq

        ''' <summary>
        ''' When this is Nothing, the onError attribute is left out of the output.
        ''' </summary>
        <XmlAttribute(AttributeName:="onError")>
        Public Property OnError As String

        ''' <summary>
        ''' XmlSerializer requires a public parameterless constructor; this one leaves every
        ''' property Nothing.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class

#End Region

    ''' <summary>
    ''' XmlRoot applies only when this class is serialized as the top element. As a property, the
    ''' property's own element name is used instead.
    ''' </summary>
    <XmlRoot(ElementName:="ParentRef")>
    Public Class ParentRef
        <XmlElement(ElementName:="ListID")>
        Public Property ListID As String

        <XmlElement(ElementName:="FullName")>
        Public Property FullName As String
    End Class

    <XmlRoot(ElementName:="PayrollItemTaxRef")>
    Public Class PayrollItemTaxRef
        <XmlElement(ElementName:="ListID")>
        Public Property ListID As String

        <XmlElement(ElementName:="FullName")>
        Public Property FullName As String
    End Class

    <XmlRoot(ElementName:="EmployeePayrollInfoMod")>
    Partial Public Class EmployeePayrollInfoMod
        ''' <summary>
        ''' Because this field is private and has no Xml attribute, XmlSerializer neither reads nor
        ''' writes it.
        ''' </summary>
        Private _isUsingTimeData As String

        ''' <summary>
        ''' Each Earnings child element becomes one list entry, in document order.
        ''' </summary>
        <XmlElement(ElementName:="Earnings")>
        Public Property Earnings As List(Of Earnings)

    End Class

End Class
End Namespace
