Imports System.Web
Imports System.Security.Cryptography
Imports ObsaTo.Core
Imports System.ServiceModel
Imports ObsaTo
Imports System.Web.Script.Serialization
Imports WelroDex.WebServiceReference
Imports WelroDex.MessageBox.modMessageBox
Imports WelroDex.XeroImprovedJSON.XeroImprovedJSON

Namespace WelroDex.XeroJSON
Partial Module modXero


    Public Class BusinessAddress
        'Handles all Addresses. REMEMBER to specify if type is STREET or POBOX
        Public AddressType As String
        Public AddressLine1 As String
        Public City As String
        Public Region As String
        Public PostalCode As String
        Public Country As String
        Public AttentionTo As String

    End Class

    Public Class Phone
        'Handles all phone numbers. Remember to specify type DEFAULT, DDI, MOBILE, FAX
        Public PhoneType As String
        Public PhoneNumber As String
        Public PhoneCountryCode As String
    End Class

    Public Class ExternalLink
        'Handles all links.
        'Remember to specify type - Facebook, GooglePlus, LinkedIn, Twitter, Website.
        'Note: The Url need to be started with http://. It is required when entering values.
        Public LinkType As String
        Public Url As String
    End Class

    Public Class Sales
        ''' <summary>
        ''' An Integer field, so it reads 0 when never set; it is read together with Type.
        ''' </summary>
        Public Day As Integer
        Public Type As String
    End Class

    ''' <summary>
    ''' The payment terms for sales sit nested under Sales rather than directly on this class.
    ''' </summary>
    Public Class PaymentTerms
        ''' <summary>
        ''' Nothing until assigned, so a Sales instance must be set before Day or Type is read.
        ''' </summary>
        Public Sales As Sales
    End Class

End Module
End Namespace
