' Lists the user kinds as a serializable enum, numbered 0 to 6 in declared order.
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml.Serialization

Namespace WelroDex.SecurityUtilsv2_0

<System.Serializable()> _
    Public Enum UserType
    END_USER
    BRIDATO_INTERNAL
    API_INTEGRATOR
    DEMO_BRIDATO
    DEMO_CLIENT
    TESTING
    API_SANDBOX
    End Enum

End Namespace
