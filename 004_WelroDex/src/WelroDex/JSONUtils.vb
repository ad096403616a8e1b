' Wraps JavaScriptSerializer to turn objects into JSON text and back, and formats dates as JSON
' text. Each function builds its own serializer, so calls share no state, and each catches
' exceptions and returns a fallback value.
Imports System.Web.Script.Serialization

Namespace WelroDex
    Public Module JSONUtils
        Public Function JSON_Serialise(item As Object) As String
            Dim result As String
            Dim serializer As JavaScriptSerializer = New JavaScriptSerializer()
            ' Lifts the serializer's default length limit so large payloads do not throw.
            serializer.MaxJsonLength = Int32.MaxValue
            Try
                result = serializer.Serialize(item)
            Catch ex As Exception
                ' A failed serialization gives an empty string instead of an exception.
                result = ""
            End Try
            serializer = Nothing
            Return result
        End Function

        Public Function JSON_Deserialise(Of T)(JSON As String) As T
            ' A parse failure returns Nothing for T, which is null or zero and looks the same as
            ' that value read from the JSON.
            Dim result As T = Nothing
            Dim serializer As JavaScriptSerializer = New JavaScriptSerializer()
            serializer.MaxJsonLength = Int32.MaxValue
            Try
                result = CType(serializer.Deserialize(JSON, GetType(T)), T)
            Catch ex As Exception
            End Try
            Return result
        End Function

        Public Function JSON_Deserialise(JSON As String, T As Type) As Object
            Dim result As Object = Nothing
            Dim serializer As JavaScriptSerializer = New JavaScriptSerializer()
            serializer.MaxJsonLength = Int32.MaxValue
            Try
                result = serializer.Deserialize(JSON, T)
            Catch ex As Exception
            End Try
            Return result
        End Function

        Public Function JSON_DeserialiseObject(JSStr As String) As Object
            Dim result As Object = Nothing
            Dim serializer As JavaScriptSerializer = New JavaScriptSerializer()
            serializer.MaxJsonLength = Int32.MaxValue
            Try
                ' With no target type, JSON objects come back as Dictionary(Of String, Object) and
                ' arrays as Object().
                result = serializer.DeserializeObject(JSStr)
            Catch ex As Exception
            End Try
            Return result
        End Function

        ''' <summary>
        ''' A date as JSON date text (ISO 8601 without zone), e.g. 2024-03-01T00:00:00.
        ''' </summary>
        Public Function JS_DateStr(ByVal Value As Date) As String
            ' The escaped T is a literal separator, and the invariant culture keeps the output the
            ' same under any thread culture.
            Return Value.ToString("yyyy-MM-dd\THH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Module
End Namespace
