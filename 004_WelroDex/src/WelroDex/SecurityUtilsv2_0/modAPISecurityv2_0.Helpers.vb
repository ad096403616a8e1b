Namespace WelroDex.SecurityUtilsv2_0
    Partial Public Module modAPISecurityv2_0
        ''' <summary>The caller's address as the web server passes it through.</summary>
        Friend Function GetPassThroughIp(ByVal api As ObsaTo.Core) As Object
            Return api.PassThroughIPFromWebServer
        End Function
    End Module
End Namespace
