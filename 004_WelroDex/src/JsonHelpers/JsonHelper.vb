' Wraps JavaScriptSerializer to turn objects into JSON text and back, catching every exception so
' failures return an empty string or the target type's default.
Imports System.Web.Script.Serialization

Namespace JsonHelpers
Module JsonHelper

    Function JS(ByVal objThing) As String

        Try

            Return (New JavaScriptSerializer).Serialize(objThing)

        Catch ex As Exception

            Return ""

        End Try

    End Function

    Public Function FROMJS(Of T)(ByVal Json As String) As T

        Try

            Dim serializer As New JavaScriptSerializer()

            Return CType(serializer.Deserialize(Json, GetType(T)), T)

        Catch ex As Exception

            ' For a value type T this gives its default value, such as 0 for Integer, rather than
            ' a null reference.
            Return Nothing

        End Try

    End Function

End Module
End Namespace
