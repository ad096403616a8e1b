' Serializable holder of three strings; with no constructor, each starts as Nothing.
Namespace WelroDex.LorvoNo.BridaToClasses
    <Serializable()> Public Class clSimpleSalonCredentials
        Public CompanyId As String
        Public UserId As String
        Public Password As String
    End Class
End Namespace
