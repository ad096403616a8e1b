' Extends the framework WebClient so that each request it creates gets a timeout in milliseconds
' chosen by the caller. A value of zero is the default from the parameterless constructor, and it
' leaves the framework's own request timeout unchanged.
Imports System.Net
Namespace WelroDex.SportalUtils
Public Class WebClient : Inherits System.Net.WebClient
    Private _Timeout As Integer
    Public Sub New()
        _Timeout = 0
    End Sub
    Public Sub New(TimeoutMS As Integer)
        _Timeout = TimeoutMS
    End Sub
    ''' <summary>
    ''' GetWebRequest reads the field on every call, so a new value applies to requests created
    ''' after it is set.
    ''' </summary>
    Public WriteOnly Property setTimeout As Integer
        Set(value As Integer)
            _Timeout = value
        End Set
    End Property
    Protected Overrides Function GetWebRequest(ByVal address As System.Uri) As System.Net.WebRequest
        Dim w = MyBase.GetWebRequest(address)
        If _Timeout <> 0 Then
            w.Timeout = _Timeout
        End If
        Return w
    End Function
End Class
End Namespace
