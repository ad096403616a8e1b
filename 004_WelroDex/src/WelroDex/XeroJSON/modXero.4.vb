' Signs and paces the Xero web requests and captures the OAuth verifier from the embedded browser.
' WaitForWebAuthorization spaces consecutive calls at least 1100 ms apart using the shared
' RequestTimer. ComputeSignature picks RSA-SHA1 with the certificate's private key for
' XERO_WEB_AUTH_ONCE and HMAC-SHA1 keyed by the secret otherwise. OnBrowserDocumentCompleted
' stores the verifier in CachedAccessToken.
Imports C1.C1Zip
Imports C1.C1Pdf
Imports System.Web.Script.Serialization
Imports System.Text
Imports Renci.SshNet
Imports WelroDex.BridaToWebService_1_0
Imports System.IO
Imports System.ServiceModel
Imports WelroDex.ObsaTo
Imports MemCompressor

Namespace WelroDex.XeroJSON
Partial Public Module modXero

    Private Sub WaitForWebAuthorization(format As modEnums.enmPayrollFormat)
        If format = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE Then Exit Sub

        ' The first call only starts the timer and returns at once, so no wait precedes the first
        ' request.
        If RequestTimer Is Nothing Then
            RequestTimer = New Stopwatch
            RequestTimer.Start()
        Else
            ' Busy-waits while pumping UI messages; if the last call was 300 ms ago, this loops
            ' about 800 ms.
            Do While RequestTimer.ElapsedMilliseconds < 1100
                Application.DoEvents()
            Loop
            RequestTimer.Restart()
        End If
    End Sub

    Private Function ComputeSignature(data As String, format As modEnums.enmPayrollFormat, secret As String) As String
        If format = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE Then
            Return CreateRsaSignature(data, secret)
        Else
            Dim signer As New System.Security.Cryptography.HMACSHA1
            ' ASCII encoding turns any non-ASCII secret character into '?', changing the key.
            signer.Key = System.Text.ASCIIEncoding.ASCII.GetBytes(secret)
            Dim hash As Byte() = System.Text.Encoding.ASCII.GetBytes(data)
            Return Convert.ToBase64String(signer.ComputeHash(hash))
        End If
    End Function

    Private Function CreateRsaSignature(data As String, secret As String) As String
        Dim sha1 As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim sDataBuffer() As Byte

        sDataBuffer = ASCIIEncoding.ASCII.GetBytes(data)

        Dim ms As New MemoryStream
        Try
            ' Hash the data so the formatter can sign the finalized hash.
            Using cs As New System.Security.Cryptography.CryptoStream(ms, sha1, System.Security.Cryptography.CryptoStreamMode.Write)
                cs.Write(sDataBuffer, 0, sDataBuffer.Length)
            End Using

            ' Create an RSAPKCS1SignatureFormatter object to sign the 
            ' PKCS#1 object.
            Dim f As New System.Security.Cryptography.RSAPKCS1SignatureFormatter(Certificate.PrivateKey)

            ' Sign the PKCS#1 object.
            f.SetHashAlgorithm("SHA1")
            ' Only valid after the CryptoStream above is disposed, which finalizes sha1.Hash that
            ' this call signs.
            Dim result As Byte() = f.CreateSignature(sha1)

            Return Convert.ToBase64String(result)

        Finally
            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function

    Private Sub OnBrowserDocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
        Dim oBrowser As WebBrowser = CType(sender, WebBrowser)

        ' Captures only once; later navigations are ignored while a value is held.
        If CachedAccessToken = "" Then
            If oBrowser.Url.ToString.Contains("?oauth_verifier=") Then
                ' 16 is the length of "?oauth_verifier=", so "...?oauth_verifier=abc&org=x" yields
                ' "abc"; a URL without "&org=" gives a negative length and throws.
                CachedAccessToken = oBrowser.Url.ToString.Substring(oBrowser.Url.ToString.IndexOf("?oauth_verifier=") + 16, oBrowser.Url.ToString.IndexOf("&org=") - oBrowser.Url.ToString.IndexOf("?oauth_verifier=") - 16)
            End If
        End If
    End Sub
End Module
End Namespace
