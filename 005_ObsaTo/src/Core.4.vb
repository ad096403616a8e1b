' Fetches employee onboarding data and documents from the Flare HR API, and reads, creates,
' updates and deletes HR contract template libraries and templates through the program's own
' server. Each public Flare method first makes sure a Flare API key is cached for the client,
' fetching one through SendAPIQuery when needed. It then calls GetResponseFromFlare or
' DownloadFileFromFlare, which send that key in an X-API-KEY header. A non-empty error on the
' fetched key means provisioning is still under way, so the method returns True with
' outStillProvisioning set. Contract methods wrap SendAPIQuery against the HRContracts endpoint,
' and writes are skipped while mbDoNotChangeDataOnServer is set.
Imports System.IO
Imports System.Net
Imports System.Text


Partial Public Class Core

#Region "Get Job / Employment Status from Flare"

    ''' <summary>
    ''' Returns False with outError on any fetch failure. True means either that all four detail
    ''' sets were filled or that provisioning is still in progress, so callers must test
    ''' outStillProvisioning before reading the outputs.
    ''' </summary>
    Public Function GetFlareOnboardingDetails(UseFlareSandbox As Boolean, Client As String,
                            FlareEmployeeId As Long, ByRef outStillProvisioning As Boolean,
                            ByRef outProvisioningStatus As String,
                            ByRef outContactDetails As FlareEmployeeContactDetails,
                            ByRef outBankAccounts As List(Of FlareEmployeeBankAccount),
                            ByRef outTaxDetails As FlareEmployeeTaxDetails,
                            ByRef outSuperDetails As FlareEmployeeSuperDetails,
                            ByRef outError As String) As Boolean


        ' Get Flare Details from server
        If msFlareAPIKeySiteCode <> Client OrElse msFlareAPIKey = "" Then
            ' A key is fetched only when the cached key belongs to another client or no key is
            ' cached. The Live flag is the inverse of the sandbox choice, e.g. UseFlareSandbox =
            ' True sends Live=False.
            Dim APIKey As FlareAPIKey = Nothing
            If Not SendAPIQuery(RequestType.GET, "", Client, "FlareHR", APIKey,
                                New Query("Live", (Not UseFlareSandbox).ToString), outError, "", Nothing, Nothing) Then
                Return False
            End If
            ' A non-empty Error is the server's provisioning status, not a failure. True is
            ' returned and none of the detail outputs are assigned.
            If APIKey.Error <> "" Then
                ' Still provisioning 
                outStillProvisioning = True
                ' Employee still being set up in Flare. Return error message.
                outProvisioningStatus = APIKey.Error
                Return True
            End If
            ' SetFlareDetails is called before any Flare request is made, because the request
            ' helpers take their header from msFlareAPIKey rather than from APIKey.
            SetFlareDetails(Client, APIKey)
        End If

        outStillProvisioning = False

        ' sResponse is reused for all four calls. Each failed fetch ends the method, so outputs
        ' from earlier steps stay set when a later step fails. The ETag is not needed, so an empty
        ' literal fills that ByRef slot.
        Dim sResponse As String = ""
        ' 1. Contact Details
        If Not GetResponseFromFlare(Client, UseFlareSandbox, "Employees/" & FlareEmployeeId & "/ContactDetails",
                        sResponse, outError, "") Then
            Return False
        End If
        outContactDetails = JSONDeserialise(Of FlareEmployeeContactDetails)(sResponse)

        ' 2. Bank Details
        If Not GetResponseFromFlare(Client, UseFlareSandbox, "Employees/" & FlareEmployeeId & "/BankDetails",
                        sResponse, outError, "") Then
            Return False
        End If
        Dim objBankDetails As FlareEmployeeBankDetails = JSONDeserialise(Of FlareEmployeeBankDetails)(sResponse)
        ' Only the account list is passed back; the wrapper object is discarded.
        outBankAccounts = objBankDetails.bankAccounts

        ' 3. Tax Details
        If Not GetResponseFromFlare(Client, UseFlareSandbox, "Employees/" & FlareEmployeeId & "/TaxDetails",
                        sResponse, outError, "") Then
            Return False
        End If
        outTaxDetails = JSONDeserialise(Of FlareEmployeeTaxDetails)(sResponse)

        ' 4. Super Details
        If Not GetResponseFromFlare(Client, UseFlareSandbox, "Employees/" & FlareEmployeeId & "/SuperDetails",
                        sResponse, outError, "") Then
            Return False
        End If
        outSuperDetails = JSONDeserialise(Of FlareEmployeeSuperDetails)(sResponse)

        Return True

    End Function


    ''' <summary>
    ''' Uses the same key and provisioning handling as GetFlareOnboardingDetails, then makes one GET
    ''' for the employee's document list.
    ''' </summary>
    Public Function GetFlareDocuments(UseFlareSandbox As Boolean, Client As String,
                                FlareEmployeeId As Long,
                                ByRef outStillProvisioning As Boolean,
                                ByRef outProvisioningStatus As String,
                                ByRef outDocuments As List(Of FlareDocumentDetails),
                                ByRef outError As String) As Boolean


        ' Get Flare Details from server
        If msFlareAPIKeySiteCode <> Client OrElse msFlareAPIKey = "" Then
            Dim APIKey As FlareAPIKey = Nothing
            If Not SendAPIQuery(RequestType.GET, "", Client, "FlareHR", APIKey,
                                New Query("Live", (Not UseFlareSandbox).ToString), outError, "", Nothing, Nothing) Then
                Return False
            End If
            If APIKey.Error <> "" Then
                ' Still provisioning 
                outStillProvisioning = True
                ' Employee still being set up in Flare. Return error message.
                outProvisioningStatus = APIKey.Error
                Return True
            End If
            SetFlareDetails(Client, APIKey)
        End If

        outStillProvisioning = False

        Dim sResponse As String = ""
        If Not GetResponseFromFlare(Client, UseFlareSandbox, "Employees/" & FlareEmployeeId & "/Documents",
                        sResponse, outError, "") Then
            Return False
        End If
        Dim objDocuments = JSONDeserialise(Of FlareDocuments)(sResponse)
        ' The items are copied into a fresh list, so the caller gets its own list rather than the
        ' deserialised wrapper's collection. An empty list from the server gives an empty list
        ' here.
        outDocuments = New List(Of FlareDocumentDetails)
        For n = 0 To objDocuments.employeeDocuments.Count - 1
            outDocuments.Add(objDocuments.employeeDocuments(n))
        Next

        Return True

    End Function

    ''' <summary>
    ''' Streams one document to FullPathToFile after the usual key check. The document id is
    ''' appended to the URL exactly as given.
    ''' </summary>
    Public Function DownloadFlareDocument(UseFlareSandbox As Boolean, Client As String,
                                FlareEmployeeId As Long, FlareDocumentId As String, FullPathToFile As String,
                                ByRef outStillProvisioning As Boolean,
                                ByRef outProvisioningStatus As String,
                                ByRef outError As String) As Boolean


        ' Get Flare Details from server
        If msFlareAPIKeySiteCode <> Client OrElse msFlareAPIKey = "" Then
            Dim APIKey As FlareAPIKey = Nothing
            If Not SendAPIQuery(RequestType.GET, "", Client, "FlareHR", APIKey, New Query("Live", (Not UseFlareSandbox).ToString), outError, "", Nothing, Nothing) Then
                Return False
            End If
            If APIKey.Error <> "" Then
                ' Still provisioning 
                outStillProvisioning = True
                ' Employee still being set up in Flare. Return error message.
                outProvisioningStatus = APIKey.Error
                Return True
            End If
            SetFlareDetails(Client, APIKey)
        End If

        ' From here the result and error text are whatever DownloadFileFromFlare returns.
        outStillProvisioning = False

        ' Download the file
        Return DownloadFileFromFlare(UseFlareSandbox, "Employees/" & FlareEmployeeId & "/Documents/" & FlareDocumentId, FullPathToFile, outError)

    End Function


#End Region

#Region "Send Data To Flare"

    ''' <summary>
    ''' Sends PostData as a JSON body by POST, or by PUT when PUTinsteadofPOST is set, and returns
    ''' the reply body in outResponse. A non-empty IfMatch is sent as an If-Match header, which
    ''' makes the write conditional on the record still matching that ETag.
    ''' </summary>
    Private Function PostToFlare(
                        Client As String,
                        UseFlareSandbox As Boolean,
                        EndPoint As String,
                        PostData As String,
                        ByRef outResponse As String,
                        ByRef outError As String,
                        Optional IfMatch As String = "",
                        Optional PUTinsteadofPOST As Boolean = False) As Boolean
        Try
            ' TLS 1.2 is OR'd into the protocols already enabled rather than replacing them. If
            ' setting it throws, the error is ignored and the request goes ahead with the existing
            ' setting.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12
        Catch
        End Try

        Try

            ' The body is encoded once so that ContentLength counts bytes, not characters. For
            ' example, a 10-character string containing one 'é' is 11 UTF-8 bytes.
            Dim objData = Encoding.UTF8.GetBytes(PostData)

            Dim request As HttpWebRequest = HttpWebRequest.Create(If(UseFlareSandbox, FLARE_SANDBOX_URL, FLARE_LIVE_URL) & "/" & EndPoint)
            request.Headers.Add("X-API-KEY", msFlareAPIKey)
            ' Compressed replies are requested here, and AutomaticDecompression below unpacks
            ' them, so ReadToEnd sees plain text.
            request.Headers.Add("Accept-Encoding", "gzip,deflate")
            If IfMatch <> "" Then request.Headers.Add("If-Match", IfMatch)
            request.ContentType = "application/json"
            request.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
            request.Method = If(PUTinsteadofPOST, "PUT", "POST")
            request.ContentLength = objData.Length

            ' The body must be fully written and the stream closed before GetResponse sends the
            ' request and waits for the reply.
            Dim sr As Stream = request.GetRequestStream()
            sr.Write(objData, 0, objData.Length)
            sr.Close()

            Dim response As HttpWebResponse = request.GetResponse()

            Dim objReader = New StreamReader(response.GetResponseStream())
            outResponse = objReader.ReadToEnd()
            objReader.Close()
            response.Close()

            ' In debug mode each exchange is logged to the program's server through SendAPIQuery.
            ' Its return value is ignored.
            If mbFlareDebugging Then
                Dim log = New Query("LogDebug", EndPoint, "IfMatch", IfMatch, "Request", PostData, "Response", outResponse)
                SendAPIQuery(Of String)(RequestType.POST, "", Client, "FlareHR", "", log, "", "", Nothing, Nothing)
            End If

            Return True

        Catch ex As WebException

            ' Non-success HTTP statuses arrive as a WebException. The server's error body is read
            ' into outError so the caller sees Flare's own message, and ex.Message is used when
            ' there is no body or the body is empty.
            Dim errorResponse = ex.Response
            If Not errorResponse Is Nothing Then
                Dim objReader = New StreamReader(errorResponse.GetResponseStream())
                outError = objReader.ReadToEnd()
                objReader.Close()
                errorResponse.Close()
            End If
            If outError = "" Then outError = ex.Message
            If mbFlareDebugging Then
                Dim log = New Query("LogDebug", EndPoint, "IfMatch", IfMatch, "Request", PostData, "Response", outError)
                SendAPIQuery(Of String)(RequestType.POST, "", Client, "FlareHR", "", log, "", "", Nothing, Nothing)
            End If

            Return False

        Catch ex As Exception

            ' Other failures are reported by message only and are not logged in debug mode.
            outError = ex.Message

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Performs a GET on EndPoint under the live or sandbox base URL. It returns the body in
    ''' outResponse and the ETag header in outETag, which is Nothing when the reply carries no ETag.
    ''' Error handling follows the same pattern as PostToFlare.
    ''' </summary>
    Private Function GetResponseFromFlare(
                        Client As String,
                        UseFlareSandbox As Boolean,
                        EndPoint As String,
                        ByRef outResponse As String,
                        ByRef outError As String,
                        ByRef outETag As String) As Boolean

        Try
            System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12
        Catch
        End Try

        ' The request is built outside the Try, so an exception from Create or Headers.Add reaches
        ' the caller instead of being turned into outError.
        Dim request As HttpWebRequest = HttpWebRequest.Create(If(UseFlareSandbox, FLARE_SANDBOX_URL, FLARE_LIVE_URL) & "/" & EndPoint)
        request.Headers.Add("X-API-KEY", msFlareAPIKey)

        Try

            Dim response As HttpWebResponse = request.GetResponse()
            Dim dataStream As Stream = response.GetResponseStream()
            Dim reader As StreamReader = New StreamReader(dataStream)

            ' An ETag read here is the kind of value PostToFlare accepts as IfMatch for a
            ' conditional write.
            outETag = response.Headers("ETag")

            outResponse = reader.ReadToEnd()

            reader.Close()
            response.Close()

            If mbFlareDebugging Then
                Dim log = New Query("LogDebug", EndPoint, "ETag", outETag, "Response", outResponse)
                SendAPIQuery(Of String)(RequestType.POST, "", Client, "FlareHR", "", log, "", "", Nothing, Nothing)

            End If

            Return True

        Catch ex As WebException

            Dim errorResponse = ex.Response
            If Not errorResponse Is Nothing Then
                Dim dataStream As Stream = errorResponse.GetResponseStream()
                Dim reader As StreamReader = New StreamReader(dataStream)
                outError = reader.ReadToEnd()
                reader.Close()
                errorResponse.Close()
            End If
            If outError = "" Then outError = ex.Message
            If mbFlareDebugging Then
                ' outETag still holds whatever the caller passed in, since a failed request never
                ' reaches the header read.
                Dim log = New Query("LogDebug", EndPoint, "ETag", outETag, "Response", outError)
                SendAPIQuery(Of String)(RequestType.POST, "", Client, "FlareHR", "", log, "", "", Nothing, Nothing)
            End If

            Return False

        Catch ex As Exception

            outError = ex.Message

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Saves the body of a Flare GET straight to disk in chunks, so the whole file is never held in
    ''' memory. Unlike the other helpers, it takes no Client and writes no debug log.
    ''' </summary>
    Private Function DownloadFileFromFlare(UseFlareSandbox As Boolean, EndPoint As String, FullPathToFile As String, ByRef outError As String) As Boolean

        Try
            System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12
        Catch
        End Try

        Dim request As HttpWebRequest = HttpWebRequest.Create(If(UseFlareSandbox, FLARE_SANDBOX_URL, FLARE_LIVE_URL) & "/" & EndPoint)
        request.Headers.Add("X-API-KEY", msFlareAPIKey)

        Try

            Dim response As HttpWebResponse = request.GetResponse()
            Using rstream As Stream = response.GetResponseStream()
                ' New Byte(131071) declares the upper bound, which gives a 131,072-byte (128 KiB)
                ' buffer.
                Dim buffer As Byte() = New Byte(131071) {}
                ' CreateNew throws if the file already exists, so an existing file is never
                ' overwritten. That IOException falls to the generic Catch, and its message
                ' becomes outError.
                Using fstream As New FileStream(FullPathToFile, FileMode.CreateNew)
                    Dim bytesRead As Integer
                    ' Read may return fewer bytes than requested, so only bytesRead bytes are
                    ' written on each pass. A return of 0 marks the end of the stream, and an
                    ' empty document yields an empty file.
                    Do
                        bytesRead = rstream.Read(buffer, 0, buffer.Length)
                        If bytesRead > 0 Then
                            fstream.Write(buffer, 0, bytesRead)
                        End If
                    Loop While bytesRead > 0
                    fstream.Close()
                End Using
            End Using
            response.Close()
            Return True

        Catch ex As WebException

            Dim errorResponse = ex.Response
            If Not errorResponse Is Nothing Then
                Dim dataStream As Stream = errorResponse.GetResponseStream()
                Dim reader As StreamReader = New StreamReader(dataStream)
                outError = reader.ReadToEnd()
                reader.Close()
                errorResponse.Close()
            End If
            If outError = "" Then outError = ex.Message

            Return False

        Catch ex As Exception

            outError = ex.Message

            Return False

        End Try

    End Function
#End Region

#Region "HR - Contracts"

    ''' <summary>
    ''' Asks the server for the default contract template library id for SiteGroupId.
    ''' </summary>
    Public Function HR_GetDefaultContractTemplateLibrary(Client As String, SiteGroupId As Long, ByRef outAlreadyUsingContractTemplateLibraries As Boolean, ByRef outContractTemplateLibraryId As Long, ByRef outError As String) As Boolean

        If Not SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outContractTemplateLibraryId,
                                        New Query("Libraries", True.ToString, "Default", SiteGroupId.ToString), outError, "", Nothing, Nothing) Then
            Return False
        End If

        ' An id below 1 sets outAlreadyUsingContractTemplateLibraries. For example, 0 gives True,
        ' while 7 gives False with outContractTemplateLibraryId = 7.
        outAlreadyUsingContractTemplateLibraries = outContractTemplateLibraryId < 1

        Return True

    End Function

    Public Function HR_GetContractTemplateLibraries(Client As String, ByRef outContractLibs As HRContractTemplateLibraryList, ByRef outError As String) As Boolean

        Return SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outContractLibs, New Query("Libraries", True.ToString), outError, "", Nothing, Nothing)

    End Function

    ''' <summary>
    ''' Returns two separate objects for the same library: outOrigContractLib as read, and
    ''' outContractLibToChange for editing. GetJSONDiff can later compare the two in
    ''' HR_UpdateContractTemplateLibrary.
    ''' </summary>
    Public Function HR_GetContractTemplateLibrary(Client As String, ContractLibId As Long, ByRef outOrigContractLib As HRContractTemplateLibrary, ByRef outContractLibToChange As HRContractTemplateLibrary, ByRef outError As String) As Boolean
        If FASTER Then ' Use new API call that gets two copies of same record
            Return SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outOrigContractLib, outContractLibToChange, New Query("Libraries", True.ToString, "Id", ContractLibId.ToString), outError, "", Nothing)
        Else ' Use standard API call, clone manually, locally
            Dim bReturn = SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outOrigContractLib, New Query("Libraries", True.ToString, "Id", ContractLibId.ToString), outError, "", Nothing, Nothing)
            If bReturn Then
                ' A serialise-then-deserialise round trip makes a deep copy, so edits to the copy
                ' leave the original untouched. Assigning the same object to both outputs would
                ' make every later diff empty.
                outContractLibToChange = JSONDeserialise(Of HRContractTemplateLibrary)(JSONSerialise(outOrigContractLib))
            End If
            Return bReturn
        End If

    End Function

    Public Function HR_CreateContractTemplateLibrary(AuditDescription As String, Client As String, NewLib As HRContractTemplateLibrary, ByRef outContractLibraryId As Long, ByRef outError As String) As Boolean

        ' With mbDoNotChangeDataOnServer set, success is reported without any call, and
        ' outContractLibraryId keeps the value passed in.
        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        If NewLib.Name = "" Then
            outError = "Name required for new Contract Library"
            Return False
        End If

        ' Diffing against a default-constructed library sends only the fields where NewLib differs
        ' from the defaults. The server returns the new id in outContractLibraryId.
        Return SendAPIQuery(RequestType.POST, AuditDescription, Client, "HRContracts",
                        outContractLibraryId, New Query("Libraries", True.ToString,
                        "Create", GetJSONDiff(New HRContractTemplateLibrary, NewLib)), outError, "", Nothing, Nothing)

    End Function

    ''' <summary>
    ''' Sends only the changes between the two copies. When RefreshLocalCopies.DoRefresh is set, it
    ''' then replaces both copies with the record as stored after the update, which is why the
    ''' libraries and RefreshLocalCopies are passed ByRef.
    ''' </summary>
    Public Function HR_UpdateContractTemplateLibrary(AuditDescription As String,
                           Client As String, ByRef OrigContractLib As HRContractTemplateLibrary, ByRef UpdatedContractLib As HRContractTemplateLibrary,
                           ByRef RefreshLocalCopies As LocalCopyRefresh,
                           ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        Dim result As New Core.Result(Of HRContractTemplateLibrary)

        Dim sUpdate As String = GetJSONDiff(OrigContractLib, UpdatedContractLib)
        ' Spaces are stripped so that both "{}" and "{ }" count as no change. In that case no
        ' update is sent and outWarnings is not assigned, though a requested refresh still
        ' re-reads both copies.
        If sUpdate.Replace(" ", "") = "{}" Then ' Data hasn't changed
            If RefreshLocalCopies.DoRefresh Then
                Return HR_GetContractTemplateLibrary(Client, UpdatedContractLib.Mongo_Id, OrigContractLib, UpdatedContractLib, outError)
            End If
            Return True
        End If

        ' A missing original falls back to id 0.
        Dim query = New Query("Libraries", True.ToString, "Update", sUpdate, "Id", If(OrigContractLib Is Nothing, 0, OrigContractLib.Mongo_Id).ToString)
        ' Refresh asks the server to return the stored record in result.ReadItem along with the
        ' update result.
        If RefreshLocalCopies.DoRefresh Then query.Parameters.Add(New QueryParameter("Refresh", "True"))
        Dim bReturn = SendAPIQuery(RequestType.POST, AuditDescription, Client, "HRContracts",
                                              result, query, outError, "", Nothing, Nothing)
        ' Warnings are copied whether or not the update succeeded.
        outWarnings = New List(Of String)
        For n = 0 To result.Warnings.Count - 1
            outWarnings.Add(result.Warnings(n))
        Next
        If bReturn Then

            If RefreshLocalCopies.DoRefresh Then
                ' Return the refreshed data in the original and updated objects, without doing another 2 reads of the same data
                If Not result.ReadItemFailed Then
                    If FASTER Then
                        OrigContractLib = APIClone(result.ReadItem, UpdatedContractLib)
                    Else
                        ' Two separate round trips give the original and the editable copy
                        ' distinct objects, so the next diff starts from no difference.
                        OrigContractLib = JSONDeserialise(Of HRContractTemplateLibrary)(JSONSerialise(result.ReadItem))
                        UpdatedContractLib = JSONDeserialise(Of HRContractTemplateLibrary)(JSONSerialise(result.ReadItem))
                    End If
                End If
                ' The refresh outcome is recorded even when the read failed. In that case
                ' OrigContractLib still holds the pre-update record and UpdatedContractLib the
                ' edited one.
                RefreshLocalCopies.RefreshFailed = result.ReadItemFailed
                RefreshLocalCopies.FailReason = result.ReadItemFailReason
            End If
        End If

        Return bReturn

    End Function

    ''' <summary>
    ''' Deletes a library by id through the DELETECATEGORY query. It reports success without calling
    ''' the server while server changes are disabled.
    ''' </summary>
    Public Function HR_DeleteContractTemplateLibrary(AuditDescription As String, Client As String, ContractLibId As Long, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        Return SendAPIQuery(RequestType.Delete, AuditDescription, Client, "HRContracts",
                        "", New Query("DELETECATEGORY", ContractLibId.ToString), outError, "", Nothing, Nothing)

    End Function


    Public Function HR_GetContractTemplates(Client As String, ByRef outContractTemplates As HRContractTemplateList, ByRef outError As String) As Boolean

        Return SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outContractTemplates, New Query("Templates", True.ToString), outError, "", Nothing, Nothing)

    End Function

    Public Function HR_GetContractTemplate(Client As String, ContractTemplateId As Long, ByRef outContractTemplate As HRContractTemplate, ByRef outError As String) As Boolean

        Return SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outContractTemplate, New Query("Templates", True.ToString, "Id", ContractTemplateId.ToString), outError, "", Nothing, Nothing)

    End Function

    ''' <summary>
    ''' Overload that returns an original and an editable copy of one template, built the same way
    ''' as in HR_GetContractTemplateLibrary.
    ''' </summary>
    Public Function HR_GetContractTemplate(Client As String, ContractTemplateId As Long, ByRef outOrigContractTemplate As HRContractTemplate, ByRef outContractTemplateToChange As HRContractTemplate, ByRef outError As String) As Boolean
        If FASTER Then ' Use new API call that gets two copies of same record
            Return SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outOrigContractTemplate, outContractTemplateToChange, New Query("Templates", True.ToString, "Id", ContractTemplateId.ToString), outError, "", Nothing)
        Else ' Use standard API call, clone manually, locally
            Dim bReturn = SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outOrigContractTemplate, New Query("Templates", True.ToString, "Id", ContractTemplateId.ToString), outError, "", Nothing, Nothing)
            If bReturn Then
                outContractTemplateToChange = JSONDeserialise(Of HRContractTemplate)(JSONSerialise(outOrigContractTemplate))
            End If
            Return bReturn
        End If
    End Function


#End Region


End Class
