' Maps the XML of time-tracking and service-item query responses onto plain classes that
' XmlSerializer can fill. Each response class holds the response's request and status attributes
' and a list of its returned records. Record classes nest reference and price types that carry a
' list ID, a full name or a price with its account. Property names need not match the XML, because
' the attributes give every element and attribute name.
Imports System.Xml.Serialization

Namespace WelroDex
    Partial Public Class clDB_Reckon_Hosted
        Implements PayrollExporter.IAppInfo

        Partial Public Class TimeTrackingRet

        End Class

        ''' <summary>
        ''' XmlRoot applies only when this type is the document root; when it appears as a property,
        ''' that property's XmlElement name is used.
        ''' </summary>
        <XmlRoot(ElementName:="TimeTrackingQueryRs")> _
        Public Class TimeTrackingQueryRs
            ''' <summary>
            ''' XmlElement on a list collects each repeated TimeTrackingRet sibling directly, with
            ''' no wrapping element.
            ''' </summary>
            <XmlElement(ElementName:="TimeTrackingRet")> _
            Public Property TimeTrackingRet As List(Of TimeTrackingRet)
            ''' <summary>
            ''' These attributes are strings here, so any text is accepted, unlike the integer
            ''' attributes of ItemServiceQueryRs.
            ''' </summary>
            <XmlAttribute(AttributeName:="requestID")> _
            Public Property RequestID As String
            <XmlAttribute(AttributeName:="statusCode")> _
            Public Property StatusCode As String
            <XmlAttribute(AttributeName:="statusSeverity")> _
            Public Property StatusSeverity As String
            <XmlAttribute(AttributeName:="statusMessage")> _
            Public Property StatusMessage As String
        End Class

        <XmlRoot(ElementName:="SalesTaxCodeRef")> _
        Public Class SalesTaxCodeRef
            <XmlElement(ElementName:="ListID")> _
            Public Property ListID As String
            <XmlElement(ElementName:="FullName")> _
            Public Property FullName As String
        End Class

        <XmlRoot(ElementName:="AccountRef")> _
        Public Class AccountRef
            <XmlElement(ElementName:="ListID")> _
            Public Property ListID As String
            <XmlElement(ElementName:="FullName")> _
            Public Property FullName As String
        End Class

        <XmlRoot(ElementName:="SalesOrPurchase")> _
        Public Class SalesOrPurchase
            ''' <summary>
            ''' Price is parsed as an xsd double, and an absent element leaves it at 0.
            ''' </summary>
            <XmlElement(ElementName:="Price")> _
            Public Property Price As Double
            <XmlElement(ElementName:="AccountRef")> _
            Public Property AccountRef As AccountRef
            <XmlElement(ElementName:="Desc")> _
            Public Property Desc As String
        End Class

        <XmlRoot(ElementName:="ItemServiceRet")> _
        Public Class ItemServiceRet
            <XmlElement(ElementName:="ListID")> _
            Public Property ListID As String
            ''' <summary>
            ''' Times must be in xsd dateTime form; if the element is missing, DateTime.MinValue
            ''' stays.
            ''' </summary>
            <XmlElement(ElementName:="TimeCreated")> _
            Public Property TimeCreated As DateTime
            <XmlElement(ElementName:="TimeModified")> _
            Public Property TimeModified As DateTime
            <XmlElement(ElementName:="EditSequence")> _
            Public Property EditSequence As Integer
            <XmlElement(ElementName:="Name")> _
            Public Property Name As String
            <XmlElement(ElementName:="FullName")> _
            Public Property FullName As String
            ''' <summary>
            ''' Booleans accept only "true", "false", "1" or "0"; any other text fails
            ''' deserialization.
            ''' </summary>
            <XmlElement(ElementName:="IsActive")> _
            Public Property IsActive As Boolean
            <XmlElement(ElementName:="Sublevel")> _
            Public Property Sublevel As Integer
            <XmlElement(ElementName:="IsTaxIncluded")> _
            Public Property IsTaxIncluded As Boolean
            <XmlElement(ElementName:="SalesTaxCodeRef")> _
            Public Property SalesTaxCodeRef As SalesTaxCodeRef
            <XmlElement(ElementName:="SalesOrPurchase")> _
            Public Property SalesOrPurchase As SalesOrPurchase
            <XmlElement(ElementName:="ParentRef")> _
            Public Property ParentRef As ParentRef
        End Class

        <XmlRoot(ElementName:="ItemServiceQueryRs")> _
        Partial Public Class ItemServiceQueryRs
            <XmlElement(ElementName:="ItemServiceRet")> _
            Public Property ItemServiceRet As List(Of ItemServiceRet)
            ''' <summary>
            ''' These Integer attributes make deserialization throw if the response sends
            ''' non-numeric text.
            ''' </summary>
            <XmlAttribute(AttributeName:="requestID")> _
            Public Property RequestID As Integer
            <XmlAttribute(AttributeName:="statusCode")> _
            Public Property StatusCode As Integer
            <XmlAttribute(AttributeName:="statusSeverity")> _
            Public Property StatusSeverity As String
            <XmlAttribute(AttributeName:="statusMessage")> _
            Public Property StatusMessage As String
            ''' <summary>
            ''' Loose text directly inside the response element, outside the child elements, lands
            ''' here.
            ''' </summary>
            <XmlText()> _
            Public Property Text As String
        End Class

    End Class
End Namespace
