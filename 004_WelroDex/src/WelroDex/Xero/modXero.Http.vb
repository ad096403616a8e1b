Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Xml

Namespace WelroDex.Xero
Partial Public Module modXero

    ''' <summary>
    ''' Fetches page PageNumber of RequestURL (under the API base, with Parameters) and hands the
    ''' records back in outNodes: the children of the reply's ResponseNode element, else of the
    ''' element named after the endpoint, else of the reply's root. HasMorePages stays set while a
    ''' page comes back full. On a refused call outError holds the reply and WaitSeconds the wait
    ''' the service asked for, when it asked one under a minute.
    ''' </summary>
    Private Function SendAPIRequest(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef WaitSeconds As Integer,
                                    ByVal ResponseNode As String, ByRef outNodes As XmlNodeList, ByVal RequestURL As String,
                                    ByVal Parameters As String, ByVal ForceTokenRenewal As Boolean, ByRef outError As String,
                                    ByVal PageNumber As Integer, ByRef HasMorePages As Boolean) As Boolean
        Dim reply As String = ""
        Dim status As Integer
        Dim retryAfter As Integer

        outError = ""
        HasMorePages = False
        If (ForceTokenRenewal OrElse String.IsNullOrEmpty(AccessToken)) AndAlso Not EnsureXeroAuthorised(Form) Then
            outError = "The Xero sign-in did not complete."
            Return False
        End If

        Try
            Dim url As String = XeroHttp.AddQuery(XeroHttp.AddQuery(ApiUrl(RequestURL), Parameters), "page=" & PageNumber.ToString())
            Dim request As Net.HttpWebRequest = XeroHttp.CreateRequest("GET", url, WaitSeconds, "application/xml", AccessToken, RefreshToken, PendingResponseKey, "RSA-SHA1", AddressOf SignWithCertificate)
            If Not XeroHttp.Exchange(request, Nothing, Nothing, reply, status, retryAfter, outError) Then
                If retryAfter > 0 AndAlso retryAfter < 60 Then WaitSeconds = retryAfter
                Return False
            End If

            Dim document As New XmlDocument
            document.LoadXml(reply)
            Dim container As XmlNode = FindElement(document, ResponseNode)
            If container Is Nothing Then container = FindElement(document, EndpointName(RequestURL))
            If container Is Nothing Then container = document.DocumentElement
            outNodes = container.ChildNodes

            Dim records As Integer = 0
            For Each node As XmlNode In outNodes
                If node.NodeType = XmlNodeType.Element Then records += 1
            Next
            HasMorePages = (records >= XeroHttp.PAGE_SIZE)
            Return True
        Catch ex As Exception
            outError = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends ToPost (XML, or JSON when it starts with a brace) to PostURL: PUT when a new record
    ''' must be made, else POST. outResponse holds the reply; on a refused call outError holds it
    ''' and CallDurationInSeconds the wait the service asked for, when under a minute.
    ''' </summary>
    Private Function PostAPIMessageInternal(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef CallDurationInSeconds As Integer,
                                            ByVal PostURL As String, ByVal ToPost As String, ByVal ForceTokenRenewal As Boolean,
                                            ByRef outResponse As String, ByRef outError As String, ByVal ForceCreateNewRecord As Boolean) As Boolean
        Dim status As Integer
        Dim retryAfter As Integer

        outError = ""
        If (ForceTokenRenewal OrElse String.IsNullOrEmpty(AccessToken)) AndAlso Not EnsureXeroAuthorised(Form) Then
            outError = "The Xero sign-in did not complete."
            Return False
        End If

        Try
            Dim contentType As String = If(ToPost.TrimStart().StartsWith("{") OrElse ToPost.TrimStart().StartsWith("["), "application/json", "application/xml")
            Dim request As Net.HttpWebRequest = XeroHttp.CreateRequest(If(ForceCreateNewRecord, "PUT", "POST"), ApiUrl(PostURL), CallDurationInSeconds, contentType, AccessToken, RefreshToken, PendingResponseKey, "RSA-SHA1", AddressOf SignWithCertificate)
            If XeroHttp.Exchange(request, ToPost, contentType, outResponse, status, retryAfter, outError) Then Return True
            If retryAfter > 0 AndAlso retryAfter < 60 Then CallDurationInSeconds = retryAfter
            Return False
        Catch ex As Exception
            outError = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>An endpoint under the API base the sign-in settings chose (an absolute URL as it stands).</summary>
    Private Function ApiUrl(ByVal endpoint As String) As String
        If endpoint.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then Return endpoint
        Return If(PrimaryLoginUrl, "").TrimEnd("/"c) & "/" & endpoint.TrimStart("/"c)
    End Function

    ''' <summary>The endpoint's last path part, e.g. "Timesheets" for "payroll/Timesheets?x=1".</summary>
    Private Function EndpointName(ByVal endpoint As String) As String
        Dim path As String = endpoint.Split("?"c)(0).TrimEnd("/"c)
        Return path.Substring(path.LastIndexOf("/"c) + 1)
    End Function

    Private Function FindElement(ByVal document As XmlDocument, ByVal name As String) As XmlNode
        If String.IsNullOrEmpty(name) Then Return Nothing
        Dim found As XmlNodeList = document.GetElementsByTagName(name)
        If found.Count = 0 Then Return Nothing
        Return found(0)
    End Function

    ''' <summary>The RSA-SHA1 signature of the text with the client certificate's private key.</summary>
    Private Function SignWithCertificate(ByVal baseString As String, ByVal tokenSecret As String) As String
        If _clientCertificate Is Nothing Then _clientCertificate = GetInstance()
        If _clientCertificate Is Nothing OrElse Not _clientCertificate.HasPrivateKey Then
            Throw New InvalidOperationException("There is no client certificate to sign the Xero request with.")
        End If
        Dim key As RSA = _clientCertificate.GetRSAPrivateKey()
        Return Convert.ToBase64String(key.SignData(Encoding.ASCII.GetBytes(baseString), HashAlgorithmName.SHA1, RSASignaturePadding.Pkcs1))
    End Function

End Module
End Namespace
