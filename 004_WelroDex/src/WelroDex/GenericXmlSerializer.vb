' Converts objects of any type T to and from XML text with XmlSerializer, using UTF-8 byte arrays
' to move between strings and the memory streams the serializer reads and writes. Both conversions
' catch every exception and return a default result instead of throwing.
Namespace WelroDex
Public Class GenericXmlSerializer

    Public Shared Function UTF8ByteArrayToString(ByVal characters() As Byte) As String
        Dim encoding As New System.Text.UTF8Encoding()
        Dim constructedString As String = encoding.GetString(characters)
        Return (constructedString)
    End Function
    Public Shared Function StringToUTF8ByteArray(ByVal pXmlString As String) As Byte()
        Dim encoding As New System.Text.UTF8Encoding()
        Dim byteArray() As Byte = encoding.GetBytes(pXmlString)
        Return byteArray
    End Function
    Public Shared Function SerializeObject(Of T)(ByVal obj As T) As String
        Dim xml As String
        Try
            Dim ms As IO.MemoryStream = New IO.MemoryStream
            Dim xs As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(T))
            ' UTF8Encoding(False) writes no byte-order mark, so the returned string does not begin
            ' with a BOM character.
            Dim xtw As New Xml.XmlTextWriter(ms, New System.Text.UTF8Encoding(False))
            xs.Serialize(xtw, obj)
            ms = CType(xtw.BaseStream, IO.MemoryStream)
            xml = GenericXmlSerializer.UTF8ByteArrayToString(ms.ToArray)
            ms.Dispose()
        Catch ex As Exception
            ' A failed serialization yields String.Empty rather than an exception.
            xml = String.Empty
        End Try
        Return xml
    End Function
    Public Shared Function DeserializeObject(Of T)(ByVal xml As String) As T
        Dim obj As T
        Try
            Dim xs As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(T))
            Dim ms As New IO.MemoryStream(GenericXmlSerializer.StringToUTF8ByteArray(xml))
            Dim xtw As New Xml.XmlTextWriter(ms, System.Text.Encoding.UTF8)
            Dim settings As New Xml.XmlReaderSettings()
            ' DTDs are rejected and no external resolver is set, so any document declaring a DTD
            ' fails and the method returns the default of T.
            settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            settings.XmlResolver = Nothing
            obj = CType(xs.Deserialize(System.Xml.XmlReader.Create(ms, settings)), T)
            ms.Dispose()
        Catch ex As Exception
            obj = Nothing
        End Try
        Return obj
    End Function
End Class
End Namespace
