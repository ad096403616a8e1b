' Text helpers as String extension methods: one reversible pair Deflate-compresses text to Base64
' and back, another AES-encrypts text under a password to Base64 and back, and the rest strip
' characters the file system rejects or strip markup tags. The compression pair uses UTF-8 and the
' encryption pair uses UTF-16, so the output of one pair can't be fed to the other. Encrypt and
' Decrypt stay compatible only while both use the same salt and derive key material in the same
' order.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.IO
Imports System.IO.Compression

Namespace WelroDex.StringUtility
Public Module StringExtensions
    <Extension()>
    Public Function CompressStringtoString(uncompressedString As String) As String
        Dim stream1 As MemoryStream = New MemoryStream()
        Dim stream2 As MemoryStream = New MemoryStream(Encoding.UTF8.GetBytes(uncompressedString))
        ' The third argument leaves stream1 open, so disposing the DeflateStream at End Using
        ' flushes the last compressed block into stream1, which ToArray can still read afterwards.
        Using stream3 = New System.IO.Compression.DeflateStream(stream1, System.IO.Compression.CompressionMode.Compress, True)
            stream2.CopyTo(stream3)
        End Using
        Return Convert.ToBase64String(stream1.ToArray())
    End Function
    <Extension()>
    Public Function DeCompressStringtoString(compressedString As String) As String
        Dim stream1 As MemoryStream = New MemoryStream()
        ' Input must be Base64 of raw Deflate data as made by CompressStringtoString; invalid
        ' Base64 throws FormatException here.
        Dim stream2 As MemoryStream = New MemoryStream(Convert.FromBase64String(compressedString))
        Using stream3 As DeflateStream = New DeflateStream(stream2, CompressionMode.Decompress)
            stream3.CopyTo(stream1)
        End Using
        Return Text.Encoding.UTF8.GetString(stream1.ToArray())
    End Function
    <Extension()>
    Public Function Encrypt(ByVal Item As String, ByVal Key As String) As String
        Dim stringToEncrypt As String = Key
        Dim clearBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(Item)
        Encrypt = ""

        Using encryptor As Aes = Aes.Create()
            Dim pdb As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(stringToEncrypt, New Byte() {&H53, &H41, &H4C, &H54, &H50, &H4C, _
                &H41, &H43, &H45, &H48, &H4F, &H4C, &H44})
            ' The key takes the first 32 derived bytes and the IV the next 16 from the same
            ' derivation; Decrypt draws them in this order, so swapping these lines breaks round
            ' trips.
            encryptor.Key = pdb.GetBytes(32)
            encryptor.IV = pdb.GetBytes(16)
            Using ms As MemoryStream = New MemoryStream()
                Using cs As CryptoStream = New CryptoStream(ms, encryptor.CreateEncryptor(), CryptoStreamMode.Write)
                    cs.Write(clearBytes, 0, clearBytes.Length)
                    ' Closing the CryptoStream writes the final padded block into ms; reading ms
                    ' before this would lose the tail of the ciphertext.
                    cs.Close()
                End Using
                Encrypt = Convert.ToBase64String(ms.ToArray())
            End Using
        End Using
    End Function
    <Extension()>
    Public Function RemoveInvalidFileNameChars(UserInput As String, Optional ReplaceChar As String = "") As String
        Dim InvalidChars As Char() = System.IO.Path.GetInvalidFileNameChars()
        Dim i As Integer = 0
        Do While i < InvalidChars.Length
            Dim c As Char = InvalidChars(i)
            ' Each invalid character is replaced by the whole ReplaceChar string, and with the
            ' empty default it is deleted, so "a/b" becomes "ab".
            UserInput = UserInput.Replace(c, ReplaceChar)
            i += 1
        Loop
        Return UserInput
    End Function
    <Extension()>
    Public Function RemoveInvalidPathNameChars(UserInput As String, Optional ReplaceChar As String = "") As String
        ' Path separators aren't in this set, so directory parts of a path survive.
        Dim InvalidChars As Char() = System.IO.Path.GetInvalidPathChars()
        Dim i As Integer = 0
        Do While i < InvalidChars.Length
            Dim c As Char = InvalidChars(i)
            UserInput = UserInput.Replace(c, ReplaceChar)
            i += 1
        Loop
        Return UserInput
    End Function
    <Extension()>
    Public Function StripBracketsandContents(ByRef Item As String) As String
        If String.IsNullOrEmpty(Item) Then
            Return ""
        End If
        ' The lazy pattern removes each tag on its own: "<i>Hi</i> [b]x[/b] " becomes "Hi [b]x[/b]
        ' ", then "Hi x " once both bold markers go, and "Hi x" is returned.
        Item = Regex.Replace(Item, "<.*?>", "")
        Item = Regex.Replace(Item, "\[/b\]", "")
        Item = Item.Replace("[b]", "")
        Return Item.Trim()

    End Function
    ''' <summary>
    ''' Undoes Encrypt: the Base64 text is decrypted with the AES key and IV derived from Key and
    ''' the same salt, and read back as UTF-16 text. A wrong key throws CryptographicException.
    ''' </summary>
    <Extension()>
    Public Function Decrypt(ByVal Item As String, ByVal Key As String) As String
        Dim cipherBytes As Byte() = Convert.FromBase64String(Item)
        Decrypt = ""

        Using decryptor As Aes = Aes.Create()
            Dim pdb As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(Key, New Byte() {&H53, &H41, &H4C, &H54, &H50, &H4C, _
                &H41, &H43, &H45, &H48, &H4F, &H4C, &H44})
            decryptor.Key = pdb.GetBytes(32)
            decryptor.IV = pdb.GetBytes(16)
            Using ms As MemoryStream = New MemoryStream()
                Using cs As CryptoStream = New CryptoStream(ms, decryptor.CreateDecryptor(), CryptoStreamMode.Write)
                    cs.Write(cipherBytes, 0, cipherBytes.Length)
                    cs.Close()
                End Using
                Decrypt = System.Text.Encoding.Unicode.GetString(ms.ToArray())
            End Using
        End Using
    End Function
End Module
End Namespace
