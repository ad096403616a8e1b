' Declares the XML shapes that XmlSerializer maps Reckon Hosted class and customer query messages
' onto: a customer query request, and responses that carry lists of class and customer records.
' Each response root exposes its repeated record elements as a List alongside attributes such as
' requestID. Records nest reference objects, for example JobTypeRef with its own ListID and
' FullName. Every scalar is kept as the raw element text, so any parsing of dates, flags or
' amounts is left to callers.
Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted
Implements PayrollExporter.IAppInfo

    Partial Public Class ClassRet

        ''' <summary>
        ''' Each property only passes the value to or from its backing field. XmlSerializer reads
        ''' and writes it as a child element named after the property.
        ''' </summary>
        <Xml.Serialization.XmlElement()> Public Property ListID As String
            Get
                Return _listId
            End Get
            Set(value As String)
                _listId = value
            End Set
        End Property

        ''' <summary>
        ''' Timestamps stay as the text in the XML and are not converted to dates, so comparing or
        ''' sorting them requires parsing them first.
        ''' </summary>
        <Xml.Serialization.XmlElement()> Public Property TimeCreated As String
            Get
                Return _timeCreated
            End Get
            Set(value As String)
                _timeCreated = value
            End Set
        End Property

        <Xml.Serialization.XmlElement()> Public Property TimeModified As String
            Get
                Return _timeModified
            End Get
            Set(value As String)
                _timeModified = value
            End Set
        End Property

        ''' <summary>
        ''' EditSequence is held as an opaque string and passed through unchanged.
        ''' </summary>
        <Xml.Serialization.XmlElement()> Public Property EditSequence As String
            Get
                Return _editSequence
            End Get
            Set(value As String)
                _editSequence = value
            End Set
        End Property

        <Xml.Serialization.XmlElement()> Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        <Xml.Serialization.XmlElement()> Public Property FullName As String
            Get
                Return _fullName
            End Get
            Set(value As String)
                _fullName = value
            End Set
        End Property

        ''' <summary>
        ''' IsActive is text rather than a Boolean, so callers compare the literal element value.
        ''' </summary>
        <Xml.Serialization.XmlElement()> Public Property IsActive As String
            Get
                Return _isActive
            End Get
            Set(value As String)
                _isActive = value
            End Set
        End Property

        ''' <summary>
        ''' Sublevel is also kept as text, so numeric use requires parsing.
        ''' </summary>
        <Xml.Serialization.XmlElement()> Public Property Sublevel As String
            Get
                Return _sublevel
            End Get
            Set(value As String)
                _sublevel = value
            End Set
        End Property

        ''' <summary>
        ''' The type is fully qualified with the outer class name so that it resolves to the nested
        ''' type, not to this property of the same name.
        ''' </summary>
        <Xml.Serialization.XmlElement()> Public Property ParentRef As clDB_Reckon_Hosted.ParentRef
            Get
                Return _parentRef
            End Get
            Set(value As clDB_Reckon_Hosted.ParentRef)
                _parentRef = value
            End Set
        End Property
    End Class

#Region "Class Query Response"

    ''' <summary>
    ''' ElementName on XmlRoot applies only when this class is the document root being serialized.
    ''' </summary>
    <Xml.Serialization.XmlRoot(ElementName:="ClassQueryRs")> Public Class ClassQueryRs
        ''' <summary>
        ''' A List marked XmlElement maps to repeated ClassRet elements directly under the root,
        ''' with no wrapper element. Callers should check it for Nothing before iterating.
        ''' </summary>
        <Xml.Serialization.XmlElement> Public Property [ClassRet] As System.Collections.Generic.List(Of clDB_Reckon_Hosted.ClassRet)
        <Xml.Serialization.XmlAttribute(AttributeName:="requestID")> Public Property RequestID As String
        ''' <summary>
        ''' The status values are kept as raw attribute text, so callers must read statusCode and
        ''' statusSeverity to tell success from failure.
        ''' </summary>
        <Xml.Serialization.XmlAttribute(AttributeName:="statusCode")> Public Property StatusCode As String
        <Xml.Serialization.XmlAttribute(AttributeName:="statusSeverity")> Public Property StatusSeverity As String
        <Xml.Serialization.XmlAttribute(AttributeName:="statusMessage")> Public Property StatusMessage As String
    End Class

#End Region

#Region "Customer Query Request"

    ''' <summary>
    ''' The request carries no filter elements, so it serializes to a bare CustomerQueryRq element
    ''' with only a requestID attribute.
    ''' </summary>
    <Xml.Serialization.XmlRoot(ElementName:="CustomerQueryRq")> Public Class CustomerQueryRq
        <Xml.Serialization.XmlAttribute(AttributeName:="requestID")> Public Property RequestID As String
    End Class

#End Region

#Region "Customer Query Response"

    <Xml.Serialization.XmlRoot(ElementName:="JobTypeRef")> Public Class JobTypeRef
        <Xml.Serialization.XmlElement()> Public Property ListID As String
        <Xml.Serialization.XmlElement()> Public Property FullName As String
    End Class

    ''' <summary>
    ''' A CustomerRet object holds both plain customer fields and job fields, such as JobStatus and
    ''' JobTypeRef, in one flat shape.
    ''' </summary>
    <Xml.Serialization.XmlRoot(ElementName:="CustomerRet")> Public Class CustomerRet
        <Xml.Serialization.XmlElement()> Public Property ListID As String
        <Xml.Serialization.XmlElement()> Public Property TimeCreated As String
        <Xml.Serialization.XmlElement()> Public Property TimeModified As String
        <Xml.Serialization.XmlElement()> Public Property EditSequence As String
        <Xml.Serialization.XmlElement()> Public Property Name As String
        <Xml.Serialization.XmlElement()> Public Property FullName As String
        <Xml.Serialization.XmlElement()> Public Property IsActive As String
        <Xml.Serialization.XmlElement()> Public Property Sublevel As String
        ''' <summary>
        ''' Balance and TotalBalance are kept as text, so arithmetic on them requires parsing first.
        ''' </summary>
        <Xml.Serialization.XmlElement()> Public Property Balance As String
        <Xml.Serialization.XmlElement()> Public Property TotalBalance As String
        <Xml.Serialization.XmlElement()> Public Property JobStatus As String
        <Xml.Serialization.XmlElement()> Public Property JobTypeRef As clDB_Reckon_Hosted.JobTypeRef
        <Xml.Serialization.XmlElement> Public Property ParentRef As clDB_Reckon_Hosted.ParentRef
        <Xml.Serialization.XmlElement()> Public Property JobDesc As String
    End Class

    <Xml.Serialization.XmlRoot(ElementName:="CustomerQueryRs")> Partial Public Class CustomerQueryRs
        Private _customerRecords As System.Collections.Generic.List(Of clDB_Reckon_Hosted.CustomerRet)
        Private _requestId As String

        ''' <summary>
        ''' The bracketed name matches the element name, and the element type is fully qualified so
        ''' that it is not confused with this property.
        ''' </summary>
        <Xml.Serialization.XmlElement> Public Property [CustomerRet] As System.Collections.Generic.List(Of clDB_Reckon_Hosted.CustomerRet)
            Get
                Return _customerRecords
            End Get
            Set(value As System.Collections.Generic.List(Of clDB_Reckon_Hosted.CustomerRet))
                _customerRecords = value
            End Set
        End Property

        ''' <summary>
        ''' The requestID attribute lets a caller match this response to the CustomerQueryRq that
        ''' sent the same value.
        ''' </summary>
        <Xml.Serialization.XmlAttribute(AttributeName:="requestID")> Public Property RequestID As String
            Get
                Return _requestId
            End Get
            Set(value As String)
                _requestId = value
            End Set
        End Property
    End Class

#End Region

End Class
End Namespace
