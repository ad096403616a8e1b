' These nested classes define the XML shapes that clDB_Reckon_Hosted exchanges with the Reckon
' Hosted web service for customer status and time tracking. XmlSerializer matches each property to
' an element or attribute by the name given in its attribute, so those names must match the
' service's XML exactly. An outgoing entry is a TimeTrackingAdd wrapped in a TimeTrackingAddRq
' that adds a requestID attribute. TimeTrackingRet repeats the same fields and adds TxnID,
' TimeCreated, TimeModified, EditSequence, TxnNumber and IsBilled.
Imports System.Xml.Serialization

Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted
    Implements PayrollExporter.IAppInfo

#Region " Web Service XML Objects "

#Region " Customer Objects "
    Partial Public Class CustomerQueryRs
        ''' <summary>
        ''' These three values are read from attributes on the response element, not from child
        ''' elements. Any attribute that is absent is left as Nothing.
        ''' </summary>
        <XmlAttribute(AttributeName:="statusCode")> Public Property StatusCode As String
        <XmlAttribute(AttributeName:="statusSeverity")> Public Property StatusSeverity As String
        <XmlAttribute(AttributeName:="statusMessage")> Public Property StatusMessage As String
    End Class
#End Region
#Region " Time Tracking Objects "
    ''' <summary>
    ''' EntityRef names its entity by ListID, while CustomerRef and ClassRef name theirs by
    ''' FullName.
    ''' </summary>
    <XmlRoot(ElementName:="EntityRef")> Public Class EntityRef
        <XmlElement(ElementName:="ListID")> Public Property ListID As String
        'ListID
    End Class

    ''' <summary>
    ''' XmlSerializer leaves out any element whose reference property is Nothing, so the caller
    ''' decides which optional elements are sent by setting them or leaving them unset.
    ''' </summary>
    <XmlRoot(ElementName:="TimeTrackingAdd")> Public Class TimeTrackingAdd
        <XmlElement(ElementName:="TxnDate")> Public Property TxnDate As String
        <XmlElement(ElementName:="EntityRef")> Public Property EntityRef As EntityRef
        'EntityFullName
        <XmlElement(ElementName:="Duration")> Public Property Duration As String 'xs:duration 
        <XmlElement(ElementName:="PayrollItemWageRef")> Public Property PayrollItemWageRef As PayrollItemWageRef
        'PayrollItemFullName
        <XmlElement(ElementName:="Notes")> Public Property Notes As String
        ''' <summary>
        ''' A String is used instead of Boolean, so the text is sent exactly as the caller sets it.
        ''' </summary>
        <XmlElement(ElementName:="IsBillable")> Public Property IsBillable As String
        ' True/False
        <XmlElement(ElementName:="ClassRef")> Public Property ClassRef As ClassRef
        'ClassFullName
        <XmlElement(ElementName:="CustomerRef")> Public Property CustomerRef As CustomerRef
        'CustomerFullName
    End Class

    <XmlRoot(ElementName:="CustomerRef")> Public Class CustomerRef
        <XmlElement(ElementName:="FullName")> Public Property FullName As String
    End Class
    <XmlRoot(ElementName:="ClassRef")> Public Class ClassRef
        <XmlElement(ElementName:="FullName")> Public Property FullName As String
        ' Job:Suboeprations
    End Class

    <XmlRoot(ElementName:="TimeTrackingAddRq")> Public Class TimeTrackingAddRq
        <XmlElement(ElementName:="TimeTrackingAdd")> Public Property TimeTrackingAdd As TimeTrackingAdd
        <XmlAttribute(AttributeName:="requestID")> Public Property RequestID As String
    End Class
    'Reckon Hosted API Note: Use requestID attribute to align response with request (Ex: use value of BridaTo batchID)
    <XmlRoot(ElementName:="TimeTrackingRet")> Partial Public Class TimeTrackingRet
        ''' <summary>
        ''' Every property is a String, so dates, durations and flags are stored as the raw text and
        ''' no value is parsed when the XML is read.
        ''' </summary>
        <XmlElement(ElementName:="TxnID")> Public Property TxnID As String
        <XmlElement(ElementName:="TimeCreated")> Public Property TimeCreated As String
        <XmlElement(ElementName:="TimeModified")> Public Property TimeModified As String
        <XmlElement(ElementName:="EditSequence")> Public Property EditSequence As String
        <XmlElement(ElementName:="TxnNumber")> Public Property TxnNumber As String
        <XmlElement(ElementName:="TxnDate")> Public Property TxnDate As String
        <XmlElement(ElementName:="EntityRef")> Public Property EntityRef As EntityRef
        <XmlElement(ElementName:="Duration")> Public Property Duration As String
        <XmlElement(ElementName:="PayrollItemWageRef")> Public Property PayrollItemWageRef As PayrollItemWageRef
        <XmlElement(ElementName:="Notes")> Public Property Notes As String
        <XmlElement(ElementName:="IsBillable")> Public Property IsBillable As String
        <XmlElement(ElementName:="IsBilled")> Public Property IsBilled As String
        <XmlElement(ElementName:="ClassRef")> Public Property ClassRef As ClassRef

        <XmlElement(ElementName:="CustomerRef")> Public Property CustomerRef As CustomerRef
    End Class
#End Region

#End Region

End Class
End Namespace
