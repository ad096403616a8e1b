' Sends HTTP requests to a remote service and turns the replies into .NET objects. Both request
' methods use the host from GetCurrentValue unless a server is passed, and that host depends on
' the shared IsInitialized flag, so MarkInitialized must run first for calls that should use
' PrimaryValue rather than FallbackValue. TrySendRequest sends a request with no body and hands
' back the raw reply text. ExecuteRestCommand sends a serialised command signed with
' ComputeSaltedHash and converts the reply according to the command type. For table results the
' decoded XML first passes through NormaliseTimeZones, which applies AdjustTimeZoneMatch to each
' regex match, before DataTable.ReadXml parses it.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports WelroDex

Namespace RemoteRequests
''' <summary>
''' Module members are shared process-wide, and the fields below are read from the string table
''' once, when the module is first used.
''' </summary>
Friend Module RequestHelper
    ''' <summary>
    ''' Appended to the value before hashing in ComputeSaltedHash, so the signature for a given
    ''' command text is fixed while this salt is unchanged.
    ''' </summary>
    Friend HashSalt As String = StringTable.StringTable.GetMessageText(97970)
    ''' <summary>
    ''' Appended directly after the server in ExecuteRestCommand with no separator in between, so
    ''' any separator has to be part of the server value or of this text.
    ''' </summary>
    Friend BaseUrl As String = StringTable.StringTable.GetMessageText(114064)
    Public ServiceUrl As String = StringTable.StringTable.GetMessageText(114098)
    Public FallbackValue As String = StringTable.StringTable.GetMessageText(114148)
    Public PrimaryValue As String = StringTable.StringTable.GetMessageText(114216)
    ''' <summary>
    ''' Selects between PrimaryValue and FallbackValue in GetCurrentValue; it starts False, only
    ''' MarkInitialized sets it, and nothing here resets it.
    ''' </summary>
    Public IsInitialized As Boolean = False

#Region "Stubs"
    ''' <summary>
    ''' Hashes the UTF-8 bytes of value followed by HashSalt with MD5, which yields 16 bytes; each
    ''' byte is formatted with a string-table format and appended, and Trim removes outer
    ''' whitespace. ExecuteRestCommand sends the result in a request header.
    ''' </summary>
    Public Function ComputeSaltedHash(ByVal value As String) As String
        Dim input As Byte() = Encoding.UTF8.GetBytes(value + HashSalt)
        Dim hasher As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim hashBytes As Byte() = hasher.ComputeHash(input)
        Dim builder As New StringBuilder
        For index As Integer = 0 To hashBytes.Length - 1
            Dim hashByte As Byte = hashBytes(index)
            builder.AppendFormat(StringTable.StringTable.GetMessageText(51022), hashByte)
        Next
        Return builder.ToString.Trim
    End Function
    Public Sub MarkInitialized()
        IsInitialized = True
    End Sub
    Public ReadOnly Property GetCurrentValue() As String
        Get
            If IsInitialized = True Then
                Return PrimaryValue
            End If
            Return FallbackValue
        End Get
    End Property
#End Region

#Region "Restfull API Interface"


    ''' <summary>
    ''' Returns True only when the reply status is OK. On success responseText holds the reply body,
    ''' and on any failure it holds the exception text instead, so callers must check the return
    ''' value before treating it as data.
    ''' </summary>
    Public Function TrySendRequest(ByVal resource As String, ByVal method As String, ByRef responseText As String, Optional ByVal authToken As String = "", Optional ByVal server As String = "") As Boolean
        Dim result As Boolean = True
        Dim utilities As New Utils

        Dim host As String = GetCurrentValue
        Dim errorText As String = ""
        If server <> "" Then
            host = server
        End If
        ' Cleared up front so no value the caller passed in survives the call.
        responseText = ""
        If host = "" Then
            host = GetCurrentValue
        End If

        Dim addr As String = host + StringTable.StringTable.GetMessageText(114294) + resource
        Dim response As WebResponse = Nothing
        Try

            ' Any exception from here on, including the WebException that GetResponse raises for
            ' non-success HTTP statuses, is caught below and produces a False result.
            Dim request As WebRequest = WebRequest.Create(addr)

            request.Method = method
            ' WebRequest.Timeout is in milliseconds, so 100000000 allows about 27.8 hours.
            request.Timeout = 100000000

            request.ContentType = StringTable.StringTable.GetMessageText(15960)
            ' The string-table entry is the prefix of a "name:value" header string, as
            ' Headers.Add(String) requires; ExecuteRestCommand uses the same prefix for its
            ' signature.
            If authToken <> "" Then
                request.Headers.Add(StringTable.StringTable.GetMessageText(98054) + authToken)
            End If
            ' No request stream is written, so with ContentLength 0 the request goes out without a
            ' body.
            request.ContentLength = 0

            response = request.GetResponse
            Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)

            Dim outStream As System.IO.Stream = Nothing
            Try
                outStream = response.GetResponseStream

                Dim reader As New System.IO.StreamReader(outStream)

                Try
                    Dim text As String = reader.ReadToEnd
                    Console.WriteLine(text)
                    responseText = text
                    result = CType(response, HttpWebResponse).StatusCode = HttpStatusCode.OK
                    response.Close()
                Catch ex As Exception
                    errorText = ex.ToString
                    result = False
                End Try
            Catch ex As Exception
                errorText = ex.ToString
                result = False
            End Try

        Catch ex As Exception
            errorText = ex.ToString
            result = False
        Finally
            ' Closes the response on every path, including when an exception happened after
            ' GetResponse; on success the inner block has already closed it once.
            If response IsNot Nothing Then
                response.Close()
            End If
        End Try

        If Not result Then
            responseText = errorText
        End If
        Return result

    End Function

    ''' <summary>
    ''' Match evaluator for NormaliseTimeZones. It parses the text produced by one result template
    ''' as a date, takes the hour difference between the UTC and local forms, formats the resulting
    ''' hour value with a string-table format and places it into a second result template to build
    ''' the replacement. The outcome depends on the machine's local time zone.
    ''' </summary>
    Private Function AdjustTimeZoneMatch(ByVal match As Match) As String
        Dim localTime As Date = DateTime.Parse(match.Result(StringTable.StringTable.GetMessageText(89424)))
        Dim universalTime As Date = localTime.ToUniversalTime
        ' For example, local 10:00 in a UTC+2 zone gives UTC 08:00, so the offset is 8 - 10 = -2.
        ' Across midnight the difference is not wrapped: local 01:00 at UTC+2 gives 23 - 1 = 22.
        Dim offset As Integer = universalTime.Hour - localTime.Hour
        Dim hours As Integer = Integer.Parse(match.Result(StringTable.StringTable.GetMessageText(89442)))
        hours += offset - hours
        Dim result As String = hours.ToString(StringTable.StringTable.GetMessageText(89460))
        Return match.Result(StringTable.StringTable.GetMessageText(89468) + result + StringTable.StringTable.GetMessageText(89500))
    End Function



#Region "WebClient resting"

    ''' <summary>
    ''' Copies the whole stream from position 0, runs the string-table regex over its UTF-8 text
    ''' with AdjustTimeZoneMatch, and returns a new MemoryStream positioned at 0 over the rewritten
    ''' bytes. The input must be seekable because Position is reset, and the only caller passes a
    ''' MemoryStream.
    ''' </summary>
    Private Function NormaliseTimeZones(ByVal myStream As System.IO.Stream) As System.IO.MemoryStream

        Dim buffer As New System.IO.MemoryStream
        ' Flushing and rewinding make CopyTo take the full content, whatever position the caller
        ' left the stream at.
        myStream.Flush()
        myStream.Position = 0
        myStream.CopyTo(buffer)

        Dim text As String = System.Text.Encoding.UTF8.GetString(buffer.ToArray)
        Dim pattern As String = StringTable.StringTable.GetMessageText(89518)
        Dim adjusted As String = System.Text.RegularExpressions.Regex.Replace(text, pattern, AddressOf AdjustTimeZoneMatch)
        Dim bytes As Byte() = (System.Text.Encoding.UTF8.GetBytes(adjusted))

        buffer = New System.IO.MemoryStream(bytes)
        Return buffer
    End Function

#End Region

#Region "Central Enterprise"

    ''' <summary>
    ''' Sends command to server plus BaseUrl and converts the reply according to
    ''' command.CommandType. The result type varies: DataTable, DataSet, blob object, staff list,
    ''' combined result, string or Boolean. Errors while reading or converting the reply set
    ''' errorText and return False. Errors while building, sending or receiving the request return
    ''' False and leave errorText unchanged.
    ''' </summary>
    Public Function ExecuteRestCommand(ByVal command As SportalRestAPI.restCommand, Optional ByVal server As String = "", Optional ByRef errorText As String = "", Optional ByVal timeoutSeconds As Integer = 120) As Object
        Dim result As Boolean = True
        Dim myutil As New Utils

        If server = "" Then
            server = GetCurrentValue
        End If

        Try
            Dim req As WebRequest = WebRequest.Create(server + BaseUrl)
            req.Method = StringTable.StringTable.GetMessageText(15884)
            ' Converts seconds to milliseconds, so the default of 120 gives 120000.
            req.Timeout = timeoutSeconds * 1000
            Dim body As String = ""
            ' The signature covers only command.Command, not the serialised body.
            Dim signature As String = ComputeSaltedHash(command.Command)
            ' If serialisation throws, body stays empty, so an empty body with ContentLength 0 is
            ' sent.
            Try
                body = JSONUtils.JSON_Serialise(command)
            Catch ex As Exception
            End Try
            Dim bodyBytes As Byte() = (System.Text.Encoding.UTF8.GetBytes(body))
            req.ContentType = StringTable.StringTable.GetMessageText(15960)
            req.Headers.Add(StringTable.StringTable.GetMessageText(98054) + signature)
            req.ContentLength = bodyBytes.Length
            ' Closing in Finally completes the request body before GetResponse is called.
            Dim requestStream As System.IO.Stream = req.GetRequestStream
            Try
                requestStream.Write(bodyBytes, 0, bodyBytes.Length)
            Finally
                requestStream.Close()
            End Try
            Using tr As WebResponse = req.GetResponse
            Console.WriteLine(CType(tr, HttpWebResponse).StatusDescription)
            Dim myStream As System.IO.Stream = Nothing

            Try
                myStream = tr.GetResponseStream

            Catch ex As Exception
                Throw
            End Try

            Dim myReader As New System.IO.StreamReader(myStream)

            Try
                Dim myResultString As String = myReader.ReadToEnd
                Console.WriteLine(myResultString)
                Dim ttype As SportalRestAPI.restCMDType = command.CommandType
                Select Case ttype
                    Case SportalRestAPI.restCMDType.SqlDatatable
                        ' Mid from position 2 for Len - 2 characters drops the first and last
                        ' character, so a 5-character reply "abcde" becomes "bcd". A reply shorter
                        ' than two characters gives a negative length, Mid throws, and the Catch
                        ' returns False.
                        myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                        Dim dst As New DataTable
                        Dim xmlText As String = myutil.StringToFromB64(myResultString, StringTable.StringTable.GetMessageText(23586))
                        ' An empty conversion result yields an empty DataTable rather than an
                        ' error.
                        If xmlText = "" Then
                            Return dst
                        End If
                        Dim xmlBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(xmlText)
                        ' Times in the XML are rewritten before ReadXml parses the table.
                        Dim xmlStream As System.IO.MemoryStream = NormaliseTimeZones(New System.IO.MemoryStream(xmlBytes))
                        dst.ReadXml(xmlStream)
                        Return dst
                    Case SportalRestAPI.restCMDType.SportalStaffUpdate
                        myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                    Case SportalRestAPI.restCMDType.PureAPIRemapCodes
                        myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                    Case SportalRestAPI.restCMDType.BlobStorage
                        ' A reply that deserialises to a blob object is returned as it is;
                        ' otherwise the reply text with its first and last character stripped is
                        ' returned.
                        Dim myblob As SportalRestAPI.restAPIBlob.cBlobStore = JSONUtils.JSON_Deserialise(Of SportalRestAPI.restAPIBlob.cBlobStore)(myResultString)
                        If myblob IsNot Nothing Then
                            Return myblob
                        End If
                        myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                        Return myResultString
                    Case SportalRestAPI.restCMDType.SportalObjectFromSQL
                        ' How the reply is handled depends on the command's own payload. Only
                        ' SiteStaffLink is handled here: Read returns a deserialised
                        ' cls_v2_SiteStaffLink, and other actions return whether the status
                        ' description equals a string-table text. Other object types fall through
                        ' to the status check at the end.
                        Dim actions As SportalRestAPI.restModSportal_SQLDBUpdates_From_Classes.SportalDBObjectActions = JSONUtils.JSON_Deserialise(Of SportalRestAPI.restModSportal_SQLDBUpdates_From_Classes.SportalDBObjectActions)(command.ActualCommandString())
                        Dim objectType As SportalRestAPI.restModSportal_SQLDBUpdates_From_Classes.eSportalObjectTypes = actions.WhichObject
                        If objectType = SportalRestAPI.restModSportal_SQLDBUpdates_From_Classes.eSportalObjectTypes.SiteStaffLink Then
                            If actions.DBAction = SportalRestAPI.restModSportal_SQLDBUpdates_From_Classes.eDBActions.Read Then
                                Return JSONUtils.JSON_Deserialise(Of cls_v2_SiteStaffLink)(myResultString)
                            Else
                                myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                                Return CType(tr, HttpWebResponse).StatusDescription = StringTable.StringTable.GetMessageText(16086)
                            End If
                        End If
                    Case SportalRestAPI.restCMDType.GetStaffList
                        myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                        Dim staff As ObsaTo.Core.StaffList = Nothing
                        Dim staffText As String = myutil.StringToFromB64(myResultString, StringTable.StringTable.GetMessageText(23586))
                        ' Nothing is returned when the converted text is empty.
                        If staffText <> "" Then
                            staff = CType(ObsaTo.Core.JSONDeserialise(staffText, GetType(ObsaTo.Core.StaffList)), ObsaTo.Core.StaffList)
                        End If
                        Return staff
                    Case SportalRestAPI.restCMDType.ExternalSqlServerAccess
                        ' The command payload is converted with StringToFromB64 and deserialised
                        ' to find out whether it was a select or an update. Select replies become
                        ' a DataSet through GenericXmlSerializer, update replies are returned as
                        ' stripped text, and other command types fall through to the status check.
                        Dim commandType As SportalRestAPI.rest_modExternlSqlAccess.extSqlAccess.eSqlCommandType = JSONUtils.JSON_Deserialise(Of SportalRestAPI.rest_modExternlSqlAccess.extSqlAccess)(myutil.StringToFromB64(command.ActualCommandString(), StringTable.StringTable.GetMessageText(23586))).CommandType
                        If commandType = SportalRestAPI.rest_modExternlSqlAccess.extSqlAccess.eSqlCommandType.select Then
                            myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                            Return GenericXmlSerializer.DeserializeObject(Of DataSet)(myutil.StringToFromB64(myResultString, StringTable.StringTable.GetMessageText(23586)))
                        ElseIf commandType = SportalRestAPI.rest_modExternlSqlAccess.extSqlAccess.eSqlCommandType.update Then
                            myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                            Return myResultString
                        End If
                    Case SportalRestAPI.restCMDType.GetBridaToCombined
                        myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                        Dim rc As SportalRestAPI.restBridaToCombinedResult = Nothing
                        Dim combinedText As String = myutil.StringToFromB64(myResultString, StringTable.StringTable.GetMessageText(23586))
                        ' As with the staff list, Nothing is returned when the converted text is
                        ' empty.
                        If combinedText <> "" Then
                            rc = CType(ObsaTo.Core.JSONDeserialise(combinedText, GetType(SportalRestAPI.restBridaToCombinedResult)), SportalRestAPI.restBridaToCombinedResult)
                        End If
                        Return rc
                    Case SportalRestAPI.restCMDType.SportalIndividualStaffUpdate
                        myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                    ' This case and the strip-only cases above, SportalStaffUpdate,
                    ' PureAPIRemapCodes and SportalIndividualStaffUpdate, end with the Boolean
                    ' status check below.
                    Case Else
                        myResultString = Mid(myResultString, 2, Len(myResultString) - 2)
                End Select
            Catch ex As Exception
                errorText = ex.ToString
                Return False
            End Try

            ' Reached only by cases that did not return inside the Select.
            result = CType(tr, HttpWebResponse).StatusCode = HttpStatusCode.OK
            tr.Close()
            End Using

        Catch ex As Exception
            Return False
        End Try
        Return result

    End Function


#End Region

#End Region


End Module
End Namespace
