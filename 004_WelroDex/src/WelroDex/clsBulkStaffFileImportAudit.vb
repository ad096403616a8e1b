' Packages an imported staff file and a JSON record of the import into a password-protected zip in
' the temp folder, then uploads it to two S3 targets. UpLoadFile drives the flow: ZipFileName and
' TempZipPath choose the local file, MakeAWSZipandPath builds the object key, and UploadObject
' sends it. Uploads are hand-built S3 REST calls signed with AWS Signature Version 4, sent as a
' multipart upload in 5 MiB parts. Request failures come back through a ByRef error string rather
' than exceptions, so callers test that string after every request.
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports System.Xml

Namespace WelroDex
''' <summary>
''' Holds the context of one import: create it when the import begins, set ProcessFinished when it
''' ends, then call UpLoadFile.
''' </summary>
Public Class clsBulkStaffFileImportAudit

    ''' <summary>
    ''' Upload target whose result decides whether UpLoadFile succeeds; the instance is shared by
    ''' every object of this class.
    ''' </summary>
    Private Shared S3Storage As AWS.IAwsIamUser = New AWS.VALLANIXProdS3FullAccessDataStorageClientApps
    ''' <summary>
    ''' Second upload target, written first on a best-effort basis; UpLoadFile discards its errors.
    ''' </summary>
    Private Shared OldS3Storage As AWS.IAwsIamUser = New AWS.S3FullAccessWLStorage


    ''' <summary>
    ''' Becomes the folder under StaffFiles in the object key, so uploads from different sites land
    ''' in separate folders.
    ''' </summary>
    Public LoggedInSiteCode As String = ""
    Public User As clAccess
    ''' <summary>
    ''' Full local path of the imported file; the file is added to the zip and its last path segment
    ''' goes into the zip name.
    ''' </summary>
    Public Filename As String = ""

    ''' <summary>
    ''' Both times are written into the JSON record; ProcessFinished keeps DateTime's default
    ''' minimum value unless the caller sets it before uploading.
    ''' </summary>
    Public ProcessStarted As DateTime
    Public ProcessFinished As DateTime


    Public Sub New(ByVal LoggedInSiteCode As String, ByVal user As clAccess, ByVal FileName As String)
        Me.LoggedInSiteCode = LoggedInSiteCode
        Me.User = user
        Me.Filename = FileName

        ' The recorded start time is the moment of construction, not the moment of upload.
        Me.ProcessStarted = Now
        Me.ProcessFinished = Nothing

    End Sub


    ''' <summary>
    ''' Builds the S3 object key; site "ABC" and name "x.zip" give "/StaffFiles/ABC/x.zip". The
    ''' leading slash gives EncodeObjectPath an empty first segment.
    ''' </summary>
    Public Function MakeAWSZipandPath(ByVal IncludefileName As String) As String
        Return "/StaffFiles/" & LoggedInSiteCode & "/" & IncludefileName
    End Function


#Region "Functions_Dir_File_Names"

    Public Function getUserName() As String
        Dim u As clAccess = Me.User
        ' A negative LoggedInUserIndex means no one is logged in, so a fixed label is returned
        ' instead of indexing Users.
        Return If(u.LoggedInUserIndex >= 0, u.Users(u.LoggedInUserIndex).Username, "Not_Logged_In")

    End Function

    ''' <summary>
    ''' Name is unique per second per user: timestamp, TEST or LIVE, user name, then source file
    ''' name. User "admin" importing "C:\in\staff.csv" in live mode gives
    ''' "&lt;yyyyMMddTHHmmss&gt;-LIVE-admin-staff.csv.zip".
    ''' </summary>
    Public Function ZipFileName() As String
        Dim ZStr As String
        ZStr = Format(Now(), "yyyyMMddTHHmmss")

        Dim s As String = Me.Filename

        ' TEST marks runs where changes to server data are disabled, so test archives can be told
        ' apart from live ones by name.
        If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer Then
            ZStr = ZStr & "-TEST"
        Else
            ZStr = ZStr & "-LIVE"
        End If

        Try
            ' InStrRev returns 0 when there is no backslash, so the whole Filename is kept. A path
            ' ending in a backslash yields an empty name, and that part is left out below.
            s = Mid(Me.Filename, InStrRev(Me.Filename, "\") + 1, 999)
        Catch ex As Exception
            s = ""
        End Try

        ZStr = ZStr & "-" & getUserName()
        If s <> "" Then
            ZStr = ZStr & "-" & s
        End If
        ZStr = ZStr & ".zip"

        Return ZStr
    End Function

    ''' <summary>
    ''' Returns the temp folder, or a file path inside it; EnsureDir runs first so the folder exists
    ''' before the zip is written there.
    ''' </summary>
    Public Function TempZipPath(Optional ByVal IncludefileName As String = "") As String
        Dim s As String = System.IO.Path.GetTempPath()
        Dim u As New Utils

        u.EnsureDir(s, True)
        If IncludefileName <> "" Then
            s = s & "\" & IncludefileName
        End If
        Return s
    End Function

    ''' <summary>
    ''' The zip goes to the older storage first, and any failure there is ignored. Only the second
    ''' upload decides the result. An exception, or an error reported by the second upload, returns
    ''' False.
    ''' </summary>
    Public Function UpLoadFile() As Boolean
        ' Anything thrown inside this Try, including while building the zip, ends in the single
        ' False result below.
        Try
            Dim ErrorText As String = ""
            Dim UniqueFileName As String = ZipFileName()
            Dim filepath As String = TempZipPath(UniqueFileName)

            ' zip the imported file together with the details of this import
            Dim zip As New C1.C1Zip.C1ZipFile(filepath)
            ' Anonymous object serialised as the JSON audit record; updatingData is the inverse of
            ' the test-mode flag, so it is True for live runs.
            Dim m = New With {.updatingData = Not WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer,
                              .IsBridato = _comodFiles.Access.IsSystemEngineer,
                              .UserName = _comodFiles.Access.UserName,
                              .StartedDate = ProcessStarted.ToString("yyyy-MM-dd HH:mm:ss"),
                              .FinishedDate = ProcessFinished.ToString("yyyy-MM-dd HH:mm:ss"),
                              .access = _comodFiles.Access}
            ' The archive is password protected; the password is assigned before either entry is
            ' added.
            zip.Password = "<ZIP_PASSWORD>"

            ' Add the imported file
            zip.Entries.Add(Me.Filename)

            ' Now add the audit details as json
            Dim mstr As New MemoryStream(New System.Text.UTF8Encoding().GetBytes(JSONUtils.JSON_Serialise(m)))
            ' The JSON is added straight from memory under a fixed entry name, so no second temp
            ' file is written.
            zip.Entries.Add(mstr, "BulkStaffImport-StaffDataLoadMode.json")

            ' Close finalises the archive on disk, and it must run before the upload opens the
            ' file for reading.
            zip.Close()

            ' upload the file to AWS
            Dim ObjectName As String = MakeAWSZipandPath(UniqueFileName)
            Try
                ' Best-effort copy: the error string is thrown away and exceptions are swallowed,
                ' so this target never changes the return value.
                UploadObject(OldS3Storage, filepath, ObjectName, False, "", "")
            Catch ex As Exception
                ' ignore errors
            End Try

            ' ErrorText starts empty, as UploadObject requires, because failure is detected by the
            ' error string becoming non-empty.
            If UploadObject(S3Storage, filepath, ObjectName, False, ErrorText, "") Then
                Try
                    ' The temp zip is deleted only after a successful upload; on failure it stays
                    ' in the temp folder.
                    Kill(filepath)
                Catch ex As Exception
                    ' ignore errors
                End Try
            Else
                ' Shows the user either S3's error body or the exception message from the failed
                ' request.
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, ErrorText, MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If

        Catch ex As Exception
            ' any failure while building or uploading the zip fails the call
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Strips invalid file name characters from the last backslash-separated segment; for
    ''' "C:\t\a?b.txt" the segment "a?b.txt" becomes "ab.txt". With no backslash, LastIndexOf
    ''' returns -1 and the whole string is treated as the name. The cleaned name is put back with
    ''' Replace on the full path, which replaces every occurrence of the old name text.
    ''' </summary>
    Public Function RemoveInvalidCharacters(ByVal FullPathToFile As String) As String
        ' Removes invalid characters from the filename of FullPathToFile
        Dim LastSlashPosn As Integer = FullPathToFile.LastIndexOf("\")
        Dim oldfname As String = FullPathToFile.Substring(LastSlashPosn + 1, (FullPathToFile.Length - 1) - LastSlashPosn)
        Dim newfname As String = FullPathToFile.Substring(LastSlashPosn + 1, (FullPathToFile.Length - 1) - LastSlashPosn)

        Dim c() As Char = IO.Path.GetInvalidFileNameChars
        Dim i As Integer = 0
        While i < c.Length
            newfname = newfname.Replace(c(i), "")
            i += 1
        End While
        Return FullPathToFile.Replace(oldfname, newfname)

    End Function
#End Region

#Region "AWS zip file and upload"


    ''' <summary>
    ''' Opens the file and sends it through the stream overload, using the key, secret and bucket
    ''' from the IAM user object. With sharing limited to Read, other processes cannot write or
    ''' delete the file during the upload. When AllowFileModifyOrDeleteDuringUpload is True, writes
    ''' are allowed instead. A timestamp taken before and after the upload then detects a change,
    ''' and a difference turns a successful upload into a failure with outError set.
    ''' </summary>
    Public Function UploadObject(ByVal iAwsIamUser As AWS.IAwsIamUser, ByVal FullPathToFile As String, ByVal ObjectName As String, ByVal AllowFileModifyOrDeleteDuringUpload As Boolean, ByRef outError As String, Optional ByVal Metadata As String = "") As Boolean

        ' Upload an object from a file at FullPathToFile to ObjectName

        Dim OriginalLastModifiedDate As DateTime
        Dim CurrentLastModifiedDate As DateTime
        Dim FileShareLevel As IO.FileShare
        Dim S3File As IO.FileStream                         ' The file we will copy to S3

        FileShareLevel = IO.FileShare.Read

        If AllowFileModifyOrDeleteDuringUpload Then
            ' Allow others to write to or delete the file while it is being uploaded
            FileShareLevel = IO.FileShare.Read Or IO.FileShare.Write Or IO.FileShare.Delete
            ' On Windows version 6.2 the last write time is compared; on other versions the last
            ' access time is used. The same choice is made after the upload, so the two values are
            ' comparable.
            If Environment.OSVersion.Version.Major = 6 AndAlso Environment.OSVersion.Version.Minor = 2 Then
                OriginalLastModifiedDate = My.Computer.FileSystem.GetFileInfo(FullPathToFile).LastWriteTimeUtc
            Else
                OriginalLastModifiedDate = My.Computer.FileSystem.GetFileInfo(FullPathToFile).LastAccessTimeUtc
            End If
        End If

        ' The file is opened outside the Try, so a missing or locked file throws to the caller
        ' instead of setting outError.
        S3File = New IO.FileStream(FullPathToFile, IO.FileMode.Open, IO.FileAccess.Read, FileShareLevel)

        Try
            If Not UploadObject(iAwsIamUser.AccessKeyID(), iAwsIamUser.AccessKey(), iAwsIamUser.Bucket(), S3File, ObjectName, Metadata, outError) Then
                Return False    ' Error
            End If
        Finally
            If S3File IsNot Nothing Then
                ' The stream overload closes the stream after its last part; disposing here also
                ' covers the paths where it returns early or throws.
                S3File.Dispose()
            End If
        End Try

        If AllowFileModifyOrDeleteDuringUpload Then
            ' Was the file changed while it was being uploaded?
            If Environment.OSVersion.Version.Major = 6 AndAlso Environment.OSVersion.Version.Minor = 2 Then
                CurrentLastModifiedDate = My.Computer.FileSystem.GetFileInfo(FullPathToFile).LastWriteTimeUtc
            Else
                CurrentLastModifiedDate = My.Computer.FileSystem.GetFileInfo(FullPathToFile).LastAccessTimeUtc
            End If
            ' The check runs only after a successful upload, so an upload error is reported before
            ' any change is.
            If CurrentLastModifiedDate <> OriginalLastModifiedDate Then
                outError = "The file was modified while it was being uploaded."
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same as the overload above, but takes the credentials and bucket directly instead of from an
    ''' IAM user object.
    ''' </summary>
    Public Function UploadObject(ByVal AccessKeyId As String, ByVal AccessKey As String, ByVal Bucket As String, ByVal FullPathToFile As String, ByVal ObjectName As String, ByVal AllowFileModifyOrDeleteDuringUpload As Boolean, ByRef outError As String, Optional ByVal Metadata As String = "") As Boolean

        ' Upload an object from a file at FullPathToFile to ObjectName

        Dim OriginalLastModifiedDate As DateTime
        Dim CurrentLastModifiedDate As DateTime
        Dim FileShareLevel As IO.FileShare
        Dim S3File As IO.FileStream                         ' The file we will copy to S3

        FileShareLevel = IO.FileShare.Read

        If AllowFileModifyOrDeleteDuringUpload Then
            ' Allow others to write to or delete the file while it is being uploaded
            FileShareLevel = IO.FileShare.Read Or IO.FileShare.Write Or IO.FileShare.Delete
            If Environment.OSVersion.Version.Major = 6 AndAlso Environment.OSVersion.Version.Minor = 2 Then
                OriginalLastModifiedDate = My.Computer.FileSystem.GetFileInfo(FullPathToFile).LastWriteTimeUtc
            Else
                OriginalLastModifiedDate = My.Computer.FileSystem.GetFileInfo(FullPathToFile).LastAccessTimeUtc
            End If
        End If

        S3File = New IO.FileStream(FullPathToFile, IO.FileMode.Open, IO.FileAccess.Read, FileShareLevel)

        Try
            If Not UploadObject(AccessKeyId, AccessKey, Bucket, S3File, ObjectName, Metadata, outError) Then
                Return False    ' Error
            End If
        Finally
            If S3File IsNot Nothing Then
                S3File.Dispose()
            End If
        End Try

        If AllowFileModifyOrDeleteDuringUpload Then
            ' Was the file changed while it was being uploaded?
            If Environment.OSVersion.Version.Major = 6 AndAlso Environment.OSVersion.Version.Minor = 2 Then
                CurrentLastModifiedDate = My.Computer.FileSystem.GetFileInfo(FullPathToFile).LastWriteTimeUtc
            Else
                CurrentLastModifiedDate = My.Computer.FileSystem.GetFileInfo(FullPathToFile).LastAccessTimeUtc
            End If
            If CurrentLastModifiedDate <> OriginalLastModifiedDate Then
                outError = "The file was modified while it was being uploaded."
                Return False
            End If
        End If

        Return True

    End Function

#End Region

#Region "Rest API"

    ''' <summary>
    ''' Builds the Signature Version 4 Authorization value, with the region fixed to ap-southeast-2
    ''' and the service to s3. The canonical request joins verb, encoded path, sorted query, sorted
    ''' headers, signed header names and payload hash with line feeds. Its SHA-256 hex goes into the
    ''' string to sign, which is signed with the derived key. NowUTC must be the same instant sent
    ''' in x-amz-date, or the signature will not match.
    ''' </summary>
    Private Function GetAuthorizationHeader(ByVal AccessKeyId As String, ByVal AccessKey As String, ByVal bucket As String, ByVal VERB As enumRequestType,
                                            ByVal fileName As String, ByVal Parameters As List(Of NameValuePair), ByVal ExtensionHeaders As List(Of NameValuePair),
                                            ByVal FileData() As Byte, ByVal NowUTC As Date) As String
        ' AWS signature version 4
        Dim DateStamp As String = Format(NowUTC, "yyyyMMdd")
        Dim AmzDate As String = DateStamp & "T" & Format(NowUTC, "HHmmss") & "Z"

        Dim CanonicalUri As String = EncodeObjectPath(fileName)
        Dim CanonicalQuery As String = GetCanonicalQueryString(Parameters)
        Dim CanonicalHeaders As String = GetCanonicalHeaders(bucket, ExtensionHeaders, FileData, AmzDate)
        Dim SignedHeaders As String = GetSignedHeaders(ExtensionHeaders)
        ' Hash of the body bytes; the initiate request sends an empty body, so the hash of the
        ' zero-length array is used there.
        Dim PayloadHash As String = ToHexString(Sha256OfBytes(FileData))

        ' CanonicalHeaders already ends with a line feed, so the separator added here leaves the
        ' empty line SigV4 expects before the signed header list.
        Dim CanonicalRequest As String = VERB.ToString() & vbLf & CanonicalUri & vbLf & CanonicalQuery & vbLf & CanonicalHeaders & vbLf & SignedHeaders & vbLf & PayloadHash
        ' This region must match the one in GetSigningKey and the one in the returned Credential
        ' field.
        Dim CredentialScope As String = DateStamp & "/ap-southeast-2/s3/aws4_request"
        Dim StringToSign As String = "AWS4-HMAC-SHA256" & vbLf & AmzDate & vbLf & CredentialScope & vbLf & ToHexString(Sha256OfText(CanonicalRequest))

        Dim SigningKey As Byte() = GetSigningKey(AccessKey, DateStamp)
        Dim signature As String = ToHexString(HmacSha256(StringToSign, SigningKey))

        Return "AWS4-HMAC-SHA256 Credential=" & AccessKeyId & "/" & DateStamp & "/ap-southeast-2/s3/aws4_request, SignedHeaders=" & SignedHeaders & ", Signature=" & signature

    End Function

    ''' <summary>
    ''' Derives the signing key by chaining HMAC-SHA256: the secret prefixed with "AWS4" keys the
    ''' date, that result keys the region, then the service, then "aws4_request". Each UTC day gives
    ''' a different key.
    ''' </summary>
    Private Function GetSigningKey(ByVal key As String, ByVal dateStamp As String) As Byte()
        Dim kSecret As Byte() = Encoding.UTF8.GetBytes("AWS4" & key)
        Dim kDate As Byte() = HmacSha256(dateStamp, kSecret)
        Dim kRegion As Byte() = HmacSha256("ap-southeast-2", kDate)
        Dim kService As Byte() = HmacSha256("s3", kRegion)
        Return HmacSha256("aws4_request", kService)
    End Function

    ''' <summary>
    ''' The text is UTF-8 encoded before hashing, so non-ASCII input is signed as its UTF-8 bytes.
    ''' </summary>
    Private Function HmacSha256(ByVal strString As String, ByVal HashKey As Byte()) As Byte()

        Using hmac As New HMACSHA256(HashKey)
            Dim rawData As Byte() = Encoding.UTF8.GetBytes(strString) ' Converts to UTF8 bytes for hash
            Return hmac.ComputeHash(rawData)
        End Using

    End Function

    ''' <summary>
    ''' Parameters are appended in the order given and are not escaped, except that "+" becomes
    ''' "%20"; the initiate call with ("uploads","") yields "?uploads=". The host
    ''' bucket.s3.amazonaws.com must match the host line in GetCanonicalHeaders.
    ''' </summary>
    Private Function GetRequestUrl(ByVal bucket As String, ByVal FullObjectName As String, ByVal parameters As List(Of NameValuePair)) As String
        Dim paramstring As String = ""
        If parameters.Count > 0 Then
            paramstring = "?" & parameters(0).Name & "=" & parameters(0).Value
            For i = 1 To parameters.Count - 1
                paramstring = paramstring & "&" & parameters(i).Name & "=" & parameters(i).Value
            Next
        End If

        Return "https://" & bucket & ".s3.amazonaws.com" &
            EncodeObjectPath(FullObjectName) & paramstring.Replace("+", "%20")

    End Function


    ''' <summary>
    ''' Escapes each slash-separated segment and joins them with slashes, so slashes stay literal
    ''' while spaces are percent-encoded: "a b/c" becomes "/a%20b/c". Each segment gets a slash
    ''' prefix, so a key that already starts with "/" yields a path starting with "//". The URL path
    ''' and the canonical URI both come from this function, which keeps them identical.
    ''' </summary>
    Private Function EncodeObjectPath(ByVal fullObjectName As String) As String
        'Split the filename into parts
        'For each part, encode the parts using Escape Data...
        'put it all back together again

        Dim namesplitter() As String = fullObjectName.Split("/"c)
        Dim a As Integer
        Dim b As Integer
        Dim retVal As String = ""
        b = namesplitter.Count - 1
        For a = 0 To b
            retVal = retVal & "/" & Uri.EscapeDataString(namesplitter(a))
        Next
        Return retVal

    End Function

    ''' <summary>
    ''' Escapes each name and value, sorts the pairs and joins them with "&amp;"; a part upload
    ''' gives "partNumber=1&amp;uploadId=&lt;id&gt;". An empty list returns "", the canonical query
    ''' for a request without parameters.
    ''' </summary>
    Private Function GetCanonicalQueryString(ByVal parameters As List(Of NameValuePair)) As String
        'Build a list of "http encoded key + "=" + http encoded value"
        'Sort the list and then put it together with '&'s
        Dim rval As New List(Of String)
        Dim a As Integer
        For a = 0 To parameters.Count - 1
            Dim guffData As String = Uri.EscapeDataString(parameters(a).Name) & "=" & Uri.EscapeDataString(parameters(a).Value)
            rval.Add(guffData)
        Next
        rval.Sort()

        Dim retVal As String = ""

        For b = 0 To rval.Count - 1
            retVal = retVal & If(retVal = "", "", "&") & rval(b)
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' Each header becomes lowercase-name:trimmed-value followed by a line feed, including the last
    ''' one. Host, content hash and date are always added, matching the names that GetSignedHeaders
    ''' lists. The content hash covers the same body bytes as the x-amz-content-sha256 header set in
    ''' CreateRequest.
    ''' </summary>
    Private Function GetCanonicalHeaders(ByVal bucket As String, ByVal extensionheaders As List(Of NameValuePair), ByVal responseData() As Byte, ByVal AmazonDate As String) As String
        Dim elements As New List(Of String)
        Dim e As Integer
        For e = 0 To extensionheaders.Count - 1
            elements.Add(extensionheaders(e).Name.ToLower & ":" & extensionheaders(e).Value.Trim)
        Next
        elements.Add("host:" & bucket & ".s3.amazonaws.com")
        elements.Add("x-amz-content-sha256:" & ToHexString(Sha256OfBytes(responseData)))
        elements.Add("x-amz-date:" & AmazonDate)
        elements.Sort()
        Dim retVal As String = ""
        For e = 0 To elements.Count - 1
            retVal = retVal & elements(e) & vbLf
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' For a part upload with Content-MD5 this gives
    ''' "content-md5;host;x-amz-content-sha256;x-amz-date".
    ''' </summary>
    Private Function GetSignedHeaders(ByVal extensionheaders As List(Of NameValuePair)) As String
        'Construct a list of lowercase keys
        'add host, content hash and date keys
        'sort the list
        'put it together using a semi-colon between each element
        Dim a As Integer

        Dim inchead As New List(Of String)

        For a = 0 To extensionheaders.Count - 1
            inchead.Add(extensionheaders(a).Name.ToLower)
        Next

        inchead.Add("host")
        inchead.Add("x-amz-content-sha256")
        inchead.Add("x-amz-date")
        inchead.Sort()
        Dim retVal As String = ""
        For a = 0 To inchead.Count - 1
            retVal = retVal & If(retVal = "", "", ";") & inchead(a)
        Next

        Return retVal

    End Function

    ''' <summary>
    ''' Hex drops leading zeros, so single digits are padded: byte 10 gives "A", which becomes "0a"
    ''' after lowercasing. SigV4 needs lowercase hex for hashes and signatures.
    ''' </summary>
    Private Function ToHexString(ByVal input() As Byte) As String
        'step through the input putting out hex values with padding to keep width at two
        Dim bld As New StringBuilder
        Dim lbin As Integer = input.Length - 1
        Dim a As Integer = 0
        Do While a <= lbin
            Dim d As String = Hex(input(a))
            If d.Length = 1 Then
                d = "0" & d
            End If
            bld.Append(d)
            a = a + 1
        Loop
        Return bld.ToString.ToLower

    End Function

    ''' <summary>
    ''' Hashes the UTF-8 bytes of the text; used to hash the canonical request.
    ''' </summary>
    Private Function Sha256OfText(ByVal promisearray As String) As Byte()
        Using sha As SHA256 = SHA256.Create()
            Dim callerBytes As Byte() = Encoding.UTF8.GetBytes(promisearray)
            Return sha.ComputeHash(callerBytes)
        End Using

    End Function

    Private Function Sha256OfBytes(ByVal A As Byte()) As Byte()
        Using sha As SHA256 = SHA256.Create()
            Return sha.ComputeHash(A)
        End Using

    End Function


    ''' <summary>
    ''' Builds a signed request that is ready for its body. A Range extension header is parsed
    ''' rather than added as text: "bytes=0-99" loses its first six characters and becomes
    ''' AddRange(0, 99). Extension headers are both sent and signed, so each one appears in the
    ''' request and in the signature.
    ''' </summary>
    Private Function CreateRequest(ByVal AccessKeyId As String, ByVal AccessKey As String, ByVal Bucket As String, ByVal VERB As enumRequestType,
                                  ByVal FileName As String, ByVal fileData As Byte(), ByVal ExtensionHeaders() As NameValuePair,
                                  ParamArray URIParameters() As NameValuePair) As HttpWebRequest

        Dim RequestUrl As String = GetRequestUrl(Bucket, FileName, URIParameters.ToList)

        Dim SignDateNow As Date
        SignDateNow = Now
        ' The time is read once and converted here, so the date header and the signature use the
        ' same UTC instant.
        Dim NowUTC As Date = SignDateNow.ToUniversalTime

        Dim StorageAmazonDateString As String = Format(NowUTC, "yyyyMMdd") & "T" & Format(NowUTC, "HHmmss") & "Z"

        Dim AuthHeaderString As String = GetAuthorizationHeader(AccessKeyId, AccessKey, Bucket, VERB, FileName, URIParameters.ToList(), ExtensionHeaders.ToList(), fileData, NowUTC)

        Dim Request As HttpWebRequest = DirectCast(WebRequest.Create(RequestUrl), HttpWebRequest)

        Request.Method = VERB.ToString()

        Request.Headers.Add("x-amz-date", StorageAmazonDateString)
        Request.Headers.Add("x-amz-content-sha256", ToHexString(Sha256OfBytes(fileData)))

        For j As Integer = 0 To ExtensionHeaders.Count - 1
            If ExtensionHeaders(j).Name.ToUpper = "RANGE" Then
                Dim RC As String() = ExtensionHeaders(j).Value.Substring(6).Split("-"c)
                Request.AddRange(CLng(RC(0)), CLng(RC(1)))
            Else
                Request.Headers.Add(ExtensionHeaders(j).Name, ExtensionHeaders(j).Value)
            End If
        Next

        ' Authorization is added last and is not itself one of the signed headers.
        Request.Headers.Add("Authorization", AuthHeaderString)

        Return Request  ' completed request

    End Function

    ''' <summary>
    ''' Wraps the byte array in a memory stream so it goes through the same multipart path as a
    ''' file.
    ''' </summary>
    Public Function UploadObject(ByVal AccessKeyId As String, ByVal AccessKey As String, ByVal Bucket As String, ByVal FileBytes As Byte(), ByVal ObjectName As String, ByRef outError As String, Optional ByVal Metadata As String = "") As Boolean
        Using stream As New MemoryStream(FileBytes)
            Return UploadObject(AccessKeyId, AccessKey, Bucket, stream, ObjectName, Metadata, outError)
        End Using
    End Function

    ''' <summary>
    ''' Creates the signed request, writes the whole body (zero bytes for an empty body) and returns
    ''' the response text. On failure the return value is the error text and outError is set, so
    ''' callers must test outError rather than the return value.
    ''' </summary>
    Private Function SendRequest(ByVal AccessKeyId As String, ByVal AccessKey As String, ByVal Bucket As String, ByVal VERB As enumRequestType,
                                 ByVal FileName As String, ByVal fileData As Byte(), ByVal ExtensionHeaders() As NameValuePair,
                                 ByRef responseHeaders As WebHeaderCollection, ByRef outError As String, ParamArray URIParameters() As NameValuePair) As String
        Dim Request As HttpWebRequest = CreateRequest(AccessKeyId, AccessKey, Bucket, VERB, FileName, fileData, ExtensionHeaders, URIParameters)
        Using requestStream As Stream = Request.GetRequestStream()
            requestStream.Write(fileData, 0, fileData.Length)
        End Using
        Return GetResponseText(Request, responseHeaders, outError)
    End Function

    ''' <summary>
    ''' Success returns the body and leaves outError untouched, so callers must pass it in empty. An
    ''' HTTP error returns S3's error body, and a WebException without a response returns the
    ''' exception message. Other exception types propagate.
    ''' </summary>
    Private Function GetResponseText(ByVal Request As HttpWebRequest, ByRef responseHeaders As WebHeaderCollection, ByRef outError As String) As String
        Try
            Using response As WebResponse = Request.GetResponse()
                responseHeaders = response.Headers
                Using reader As New StreamReader(response.GetResponseStream())
                    Return reader.ReadToEnd()
                End Using
            End Using
        Catch ex As WebException
            Using errorResponse As HttpWebResponse = DirectCast(ex.Response, HttpWebResponse)
                If errorResponse IsNot Nothing Then
                    Using reader As New StreamReader(errorResponse.GetResponseStream())
                        outError = reader.ReadToEnd()
                        Return outError
                    End Using
                End If
            End Using
            outError = ex.Message
            Return outError
        End Try
    End Function

    ''' <summary>
    ''' Reads into a fixed 1048576-byte buffer. Once it is full, the requested count reaches zero,
    ''' Read returns 0 and the loop stops, so at most 1 MiB is returned. A shorter body is trimmed
    ''' to its length, and an empty one becomes a zero-length array by ReDim to -1. Errors return an
    ''' empty array with outError set, as in GetResponseText.
    ''' </summary>
    Private Function GetResponseBytes(ByVal Request As HttpWebRequest, ByRef responseHeaders As WebHeaderCollection, ByRef outError As String) As Byte()
        Try
            Using response As WebResponse = Request.GetResponse()
                responseHeaders = response.Headers
                Using responseStream As Stream = response.GetResponseStream()
                    Dim buffer(1048575) As Byte
                    Dim TotalRead As Long = 0
                    Dim BytesRead As Integer = 0
                    Do
                        BytesRead = responseStream.Read(buffer, CInt(TotalRead), CInt(1048576 - TotalRead))
                        TotalRead = TotalRead + BytesRead
                    Loop While BytesRead > 0
                    If TotalRead < 1048576 Then
                        ReDim Preserve buffer(CInt(TotalRead - 1))
                    End If
                    Return buffer
                End Using
            End Using
        Catch ex As WebException
            Using errorResponse As HttpWebResponse = DirectCast(ex.Response, HttpWebResponse)
                If errorResponse IsNot Nothing Then
                    Using reader As New StreamReader(errorResponse.GetResponseStream())
                        outError = reader.ReadToEnd()
                        Return New Byte() {}
                    End Using
                End If
            End Using
            outError = ex.Message
            Return New Byte() {}
        End Try
    End Function

    ''' <summary>
    ''' Runs a multipart upload in three steps. A POST with ?uploads returns an UploadId, and each
    ''' part goes by PUT with partNumber and uploadId. A final POST with uploadId then sends the
    ''' part numbers and ETags. Parts are 5242880 bytes except the last, so a 12 MiB stream becomes
    ''' two 5 MiB parts and one 2 MiB part. A zero-length stream sends no parts, and the completion
    ''' lists none.
    ''' </summary>
    Private Function UploadObject(ByVal AccessKeyId As String, ByVal AccessKey As String, ByVal Bucket As String, ByVal stream As Stream,
                                  ByVal ObjectName As String, ByVal Metadata As String, ByRef outError As String) As Boolean

        ' Uploads the stream as an S3 multipart upload
        Dim ExtensionHeaders() As NameValuePair = New NameValuePair() {}
        Dim responseData As String
        Dim UploadId As String
        Dim PartNumber As Integer
        Dim CompleteXml As String
        Dim PartData() As Byte
        Dim BytesRead As Integer
        Dim responseHeaders As WebHeaderCollection

        ' Metadata is sent only on the initiate request, which is where a multipart upload takes
        ' its object metadata.
        If Metadata <> "" Then
            ExtensionHeaders = New NameValuePair() {New NameValuePair("x-amz-meta-staffdata", Metadata)}
        End If

        ' start the upload
        responseData = SendRequest(AccessKeyId, AccessKey, Bucket, enumRequestType.POST, ObjectName, New Byte() {}, ExtensionHeaders, Nothing, outError,
                                   New NameValuePair("uploads", ""))
        ' Failure is detected by a non-empty outError, because SendRequest returns error text
        ' through the same return value as a successful response.
        If outError <> "" Then
            Return False
        End If

        UploadId = ""
        ' Takes the first UploadId element in the response; if none is found, UploadId stays empty
        ' and the part requests carry an empty uploadId.
        Using reader As XmlReader = XmlReader.Create(New StringReader(responseData))
            While reader.Read()
                If reader.NodeType = XmlNodeType.Element Then
                    If reader.Name = "UploadId" Then
                        UploadId = reader.ReadInnerXml()
                        Exit While
                    End If
                End If
            End While
        End Using

        ' send the parts
        PartNumber = 1
        CompleteXml = "<CompleteMultipartUpload>"
        Do
            PartData = New Byte(5242879) {}
            BytesRead = stream.Read(PartData, 0, 5242880)
            If BytesRead = 0 Then
                Exit Do
            End If
            ' Trims the last part to the bytes actually read, so its MD5 and length match what is
            ' sent.
            If BytesRead < PartData.Length Then
                ReDim Preserve PartData(BytesRead - 1)
            End If

            responseHeaders = Nothing
            ' Content-MD5 is the base64 MD5 of the part, so S3 can reject a part altered in
            ' transit; it is also one of the signed headers.
            responseData = SendRequest(AccessKeyId, AccessKey, Bucket, enumRequestType.PUT, ObjectName, PartData,
                                       New NameValuePair() {New NameValuePair("Content-MD5", Convert.ToBase64String(MD5.Create().ComputeHash(PartData)))},
                                       responseHeaders, outError,
                                       New NameValuePair("partNumber", CStr(PartNumber)), New NameValuePair("uploadId", UploadId))
            If outError <> "" Then
                Return False
            End If

            ' The ETag is copied from the response headers as returned, quotes included. The loop
            ' numbers parts in ascending order, which is the order the completion request lists
            ' them in.
            CompleteXml = CompleteXml & "<Part><PartNumber>" & PartNumber & "</PartNumber><ETag>" & responseHeaders.Get("ETag") & "</ETag></Part>"
            PartNumber = PartNumber + 1
            ' Waits 100 ms after each part, so a 50-part upload spends about 5 seconds waiting.
            Thread.Sleep(100)
        Loop
        ' The caller's stream is closed here; the file overloads dispose it again afterwards.
        stream.Close()

        ' complete the upload
        CompleteXml = CompleteXml & "</CompleteMultipartUpload>"
        ' The completion body is the accumulated XML encoded as UTF-8, signed with no extension
        ' headers.
        responseData = SendRequest(AccessKeyId, AccessKey, Bucket, enumRequestType.POST, ObjectName, Encoding.UTF8.GetBytes(CompleteXml), New NameValuePair() {}, Nothing, outError,
                                   New NameValuePair("uploadId", UploadId))
        If outError <> "" Then
            Return False
        End If

        ' an Error element in the response means the upload failed
        Using reader As XmlReader = XmlReader.Create(New StringReader(responseData))
            While reader.Read()
                If reader.NodeType = XmlNodeType.Element Then
                    If reader.Name = "Error" Then
                        ' The inner XML is wrapped in a root element, so the sibling elements
                        ' inside Error form one well-formed document for the second reader.
                        Using errorReader As XmlReader = XmlReader.Create(New StringReader("<root>" & reader.ReadInnerXml() & "</root>"))
                            While errorReader.Read()
                                If errorReader.NodeType = XmlNodeType.Element Then
                                    If errorReader.Name = "Message" Then
                                        outError = System.Web.HttpUtility.HtmlDecode(errorReader.ReadInnerXml())
                                    End If
                                End If
                            End While
                        End Using
                        Return False
                    End If
                End If
            End While
        End Using

        Return True
    End Function


    ''' <summary>
    ''' Used for both query parameters and extension headers; an empty Value gives "name=" in the
    ''' query string.
    ''' </summary>
    Private Class NameValuePair
        Public Name As String
        Public Value As String

        Public Sub New(ByVal k As String, ByVal v As String)
            Name = k
            Value = v
        End Sub
    End Class


    ''' <summary>
    ''' VERB.ToString() becomes the HTTP method and the first line of the canonical request, so
    ''' member names must be the exact uppercase verbs.
    ''' </summary>
    Private Enum enumRequestType
        HEAD = 0
        [GET] = 1
        [DELETE] = 2
        [PUT] = 3
        [POST] = 4
    End Enum

#End Region

End Class

End Namespace
