Namespace WelroDex
''' <summary>
''' Encoding of the values put into the portal's CGI and method query strings.
''' </summary>
Public Module modSportalAPI_44

    ''' <summary>
    ''' The text percent-encoded for a query string value: letters, digits and - _ . ~ pass
    ''' through, everything else (spaces, &amp;, =, non-ASCII as UTF-8) becomes %XX. Nothing gives "".
    ''' </summary>
    Public Function URLEncode(ByVal Text As String) As String
        Return Uri.EscapeDataString(If(Text, ""))
    End Function

End Module
End Namespace
