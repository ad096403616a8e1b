' Sends HTTP requests to a web roster service and maps its JSON replies onto the plain classes
' declared at the end of the module. SendRequest is the one path to the network. It calls
' EnsureAuthenticated when the module-level token is empty or stale, builds the URL and query
' string from string-table texts, and returns the reply body or an error text through ByRef
' parameters. FetchAllRecords pages through a listing by calling SendRequest repeatedly.
' UploadChangeLog and SendRecordUpdate push changes unless the session disables server changes.
' The token and its timestamp are shared by every call in the module.
Imports System.ServiceModel
Imports System.Drawing.Imaging
Imports WelroDex
Imports WelroDex._zenrazoMain
Imports Microsoft.Win32
Imports C1.Win.C1Report
Imports System.Reflection
Imports C1.C1Pdf
Imports System.IO
Imports System.Data.OleDb
Imports System.Net
Imports System.Text

Namespace EmployeeSyncModels
Friend Module RosterWebSync
    ''' <summary>
    ''' Token sent in a request header when no password is passed. It starts empty, so the first
    ''' password-less SendRequest always goes through EnsureAuthenticated.
    ''' </summary>
    Private msAuthToken As String = ""
    ''' <summary>
    ''' Time the token was obtained, compared against a nine-minute window in SendRequest. It starts
    ''' at module load time.
    ''' </summary>
    Private mdatAuthTime As Date = Now

    ''' <summary>
    ''' Returns True only when a response body was read into sResult. On any failure it returns
    ''' False and sErrorString holds the reason, while sResult is left unchanged. When
    ''' bResultIsAStream is True, sStreamJSONFormattedObject is sent as a UTF-8 body and no query
    ''' variables are added.
    ''' </summary>
    Public Function SendRequest(ByVal frmCall As System.Windows.Forms.Form, ByVal sUsername As String, ByVal sPassword As String, ByVal sPath As String, ByVal sMethod As String, ByVal sVarsString As String, ByVal nVarsLength As Integer, ByRef sResult As String, ByVal bResultIsAStream As Boolean, ByVal sStreamJSONFormattedObject As String, ByRef sErrorString As String) As Boolean
        Dim sURLtoUse As String
        Dim sVarsToUse As String
        Dim sPageVars As String
        Dim swLastCall As Stopwatch
        Dim datRenewBefore As Date

        swLastCall = New Stopwatch
        swLastCall.Start()

        datRenewBefore = Now()
        ' Cutoff for token renewal. If the token was stored 10 minutes ago, the cutoff is one
        ' minute later than that time, so renewal runs. At 8 minutes old it does not.
        datRenewBefore = datRenewBefore.AddMinutes(-9)
        ' Only password-less calls depend on the token. A call with a password carries it in the
        ' URL instead and skips the header.
        If sPassword = "" Then
            If msAuthToken = "" OrElse datRenewBefore > mdatAuthTime Then
                If Not EnsureAuthenticated(frmCall) Then
                    SendRequest = False
                    Exit Function
                End If
            End If
        End If

        ' A page number is sent only when it is positive. Page 3 produces the page prefix text
        ' followed by "3"; page 0 sends no page variable.
        If nVarsLength > 0 Then
            sPageVars = StringTable.StringTable.GetMessageText(277690) & nVarsLength.ToString()
        Else
            sPageVars = ""
        End If

        sVarsToUse = ""
        ' The query string is built as page variable, separator, fixed text, separator, caller
        ' variables, with each separator added only when something already precedes it. Stream
        ' requests skip all of this, so sVarsString is dropped for them.
        If Not bResultIsAStream Then
            If sPageVars <> "" Then sVarsToUse &= sPageVars
            If sVarsToUse <> "" Then sVarsToUse &= StringTable.StringTable.GetMessageText(30276)
            sVarsToUse &= StringTable.StringTable.GetMessageText(277704)
            If sVarsToUse <> "" AndAlso sVarsString <> "" Then sVarsToUse = sVarsToUse & StringTable.StringTable.GetMessageText(30276)
            sVarsToUse &= sVarsString
        End If

        ' URL order is prefix, user name, path, the optional password part, then the separator and
        ' query string. The same separator text joins the path to the variables and the variables
        ' to each other.
        sURLtoUse = StringTable.StringTable.GetMessageText(277732) & sUsername & StringTable.StringTable.GetMessageText(277780) & sPath & If(sPassword <> "", StringTable.StringTable.GetMessageText(277800) & sPassword, "") & If(sVarsToUse <> "", StringTable.StringTable.GetMessageText(30276), "") & sVarsToUse

        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(sURLtoUse), HttpWebRequest)

            request.Method = sMethod
            request.ContentType = StringTable.StringTable.GetMessageText(15960)
            If sPassword = "" Then
                ' Header value is a fixed prefix followed by the current token, whatever its age
                ' after EnsureAuthenticated returns.
                request.Headers.Add(StringTable.StringTable.GetMessageText(16056), StringTable.StringTable.GetMessageText(98698) & msAuthToken)
            End If
            request.Headers.Add(StringTable.StringTable.GetMessageText(277830), StringTable.StringTable.GetMessageText(277860))
            ' The body has to be written before GetResponse is called, because the request is sent
            ' once the response is requested.
            If bResultIsAStream Then
                Using dataStream As Stream = request.GetRequestStream()
                    Dim bytes As Byte()
                    bytes = System.Text.Encoding.UTF8.GetBytes(sStreamJSONFormattedObject)

                    dataStream.Write(bytes, 0, bytes.Length)

                    dataStream.Close()
                End Using
            End If

            ' HttpWebRequest raises WebException for error status codes, so this block runs only
            ' for successful replies.
            Using getResponse As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Using sr As StreamReader = New StreamReader(getResponse.GetResponseStream())
                    sResult = sr.ReadToEnd()

                    swLastCall.Stop()
                    SendRequest = True
                End Using
            End Using
        Catch wex As WebException
            ' An error status still carries a reply. Its body is appended to the exception message
            ' so the server's explanation reaches the caller.
            If wex.Response IsNot Nothing Then
                Using wresp As Stream = wex.Response.GetResponseStream()
                    Using responseReader As StreamReader = New StreamReader(wresp)
                        Dim responseString As String
                        responseString = responseReader.ReadToEnd()
                        sErrorString = wex.Message & StringTable.StringTable.GetMessageText(4824) & responseString
                    End Using
                End Using
            Else
                ' No reply at all, for example when the connection fails, so only the exception
                ' message is available.
                sErrorString = StringTable.StringTable.GetMessageText(180582) & wex.Message
            End If

            swLastCall.Stop()
            SendRequest = False
        Catch ex As Exception
            ' Covers failures outside the HTTP exchange, such as WebRequest.Create rejecting a
            ' malformed URL.
            sErrorString = ex.Message
            swLastCall.Stop()
            SendRequest = False
        End Try

    End Function

    ''' <summary>
    ''' Fills the global site name from the session user name only when it is still empty, so an
    ''' existing value is kept. It always returns True.
    ''' </summary>
    Public Function EnsureAuthenticated(ByVal frmCall As System.Windows.Forms.Form) As Boolean
        EnsureAuthenticated = False

        If gsSiteNameToUseForAuthThroughAPI = "" Then
            gsSiteNameToUseForAuthThroughAPI = Cloud.Session.modSession.Username
        End If

        EnsureAuthenticated = True

    End Function

    ''' <summary>
    ''' liMessages is replaced with a new list before any request, so a failed first request returns
    ''' False with an empty list. After a successful first request it returns True, even if a later
    ''' page fails. In that case the list holds the pages read so far and sErrorString holds the
    ''' last error.
    ''' </summary>
    Public Function FetchAllRecords(ByVal frmCall As System.Windows.Forms.Form, ByVal sTriggeringUsername As String, ByVal sTriggeringPassword As String, ByRef liMessages As List(Of RosterEntry), ByRef sErrorString As String) As Boolean
        Dim sEndPoint As String
        Dim sResponse As String
        Dim sPageResponse As String
        Dim CW As RosterPage
        Dim AR As RosterPage
        Dim nPage As Integer
        Dim bMorePages As Boolean
        Dim l As Integer

        sResponse = ""
        liMessages = New List(Of RosterEntry)

        sEndPoint = StringTable.StringTable.GetMessageText(278040)
        ' The first request passes page 0, so no page variable is sent.
        If Not SendRequest(frmCall, sEndPoint, sTriggeringUsername, sTriggeringPassword, StringTable.StringTable.GetMessageText(25018), "", 0, sResponse, False, "", sErrorString) Then
            FetchAllRecords = False
            Exit Function
        End If

        ' If the reply does not deserialise, nothing is added and the method still returns True.
        CW = JSONUtils.JSON_Deserialise(Of RosterPage)(sResponse)
        If CW IsNot Nothing Then
            liMessages.AddRange(CW._records)
            If CW._fields IsNot Nothing Then
                ' The first reply counts as page 1.
                nPage = 1
                bMorePages = False
                For l = 0 To CW._fields.Count - 1
                    ' More pages exist when the paging field's value contains the page prefix text
                    ' plus the next page number. After page 1 that means the prefix followed by
                    ' "2".
                    If CW._fields(l)._name = StringTable.StringTable.GetMessageText(278060) AndAlso CW._fields(l)._value.Contains(StringTable.StringTable.GetMessageText(277690) & CStr(nPage + 1)) Then
                        bMorePages = True
                        Exit For
                    End If
                Next l

                ' Each pass asks for the next page and clears the flag first. Paging therefore
                ' stops at the first failed request, the first unreadable reply, or a reply whose
                ' paging field does not name the following page.
                Do While bMorePages
                    sPageResponse = ""
                    nPage = nPage + 1
                    bMorePages = False
                    If SendRequest(frmCall, sEndPoint, sTriggeringUsername, sTriggeringPassword, StringTable.StringTable.GetMessageText(25018), "", nPage, sPageResponse, False, "", sErrorString) Then
                        AR = JSONUtils.JSON_Deserialise(Of RosterPage)(sPageResponse)
                        If AR IsNot Nothing Then
                            liMessages.AddRange(AR._records)
                            ' An upper bound of -1 when a page has no fields skips the loop, so
                            ' that page ends the paging.
                            For l = 0 To If(AR._fields IsNot Nothing, AR._fields.Count - 1, -1)
                                If AR._fields(l)._name = StringTable.StringTable.GetMessageText(278060) AndAlso AR._fields(l)._value.Contains(StringTable.StringTable.GetMessageText(277690) & CStr(nPage + 1)) Then
                                    bMorePages = True
                                    Exit For
                                End If
                            Next l
                        End If
                    End If
                Loop
            End If
        End If

        FetchAllRecords = True
    End Function

    ''' <summary>
    ''' Sends each entry as its own request with the serialised entry as the body, in list order. It
    ''' stops at the first failure and returns False, and entries already sent stay sent. An empty
    ''' list, or disabled server changes, returns True without any request.
    ''' </summary>
    Public Function UploadChangeLog(ByVal frmCall As System.Windows.Forms.Form, ByVal sTriggeringUsername As String, ByVal sTriggeringPassword As String, ByVal liMessages As List(Of ChangeLogEntry), ByRef sErrorString As String) As Boolean
        Dim l As Integer
        Dim sEndPoint As String
        Dim sResponse As String

        If Cloud.Session.modSession.DisableChangesToDataOnServer = True Then
            UploadChangeLog = True
        Else
            For l = 0 To liMessages.Count - 1
                ' sEndPoint holds the JSON body here, not a path.
                sEndPoint = JSONUtils.JSON_Serialise(liMessages.Item(l))
                sResponse = ""
                UploadChangeLog = SendRequest(frmCall, StringTable.StringTable.GetMessageText(267416), sTriggeringUsername, sTriggeringPassword, StringTable.StringTable.GetMessageText(15884), "", 0, sResponse, True, sEndPoint, sErrorString)
                If UploadChangeLog = False Then
                    Exit Function
                End If
            Next l
            UploadChangeLog = True
        End If

    End Function

    ''' <summary>
    ''' Sets the result to True and performs no request, so liLogRecords and sErrorString are left
    ''' as the caller passed them.
    ''' </summary>
    Public Function CheckPeriod(ByVal frmCall As System.Windows.Forms.Form, ByVal sTriggeringUsername As String, ByVal sTriggeringPassword As String, ByVal datDateFrom As Date, ByVal datDateTo As Date, ByRef liLogRecords As List(Of TimeSheetEntry), ByRef sErrorString As String) As Boolean
        CheckPeriod = True
    End Function

    ''' <summary>
    ''' Sends one request whose path is a fixed text followed by the record id, with no body. It
    ''' returns True without contacting the server when server changes are disabled.
    ''' </summary>
    Public Function SendRecordUpdate(ByVal frmCall As System.Windows.Forms.Form, ByVal sTriggeringUsername As String, ByVal sTriggeringPassword As String, ByVal sRecordId As String, ByRef sErrorString As String) As Boolean
        Dim sResponse As String

        If Cloud.Session.modSession.DisableChangesToDataOnServer = True Then
            SendRecordUpdate = True
        Else
            sResponse = ""
            If SendRequest(frmCall, StringTable.StringTable.GetMessageText(278072) & sRecordId, sTriggeringUsername, sTriggeringPassword, StringTable.StringTable.GetMessageText(185458), "", 0, sResponse, False, "", sErrorString) Then
                SendRecordUpdate = True
            Else
                SendRecordUpdate = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Pair of untyped values, used by RosterEntry._stateInfo.
    ''' </summary>
    Public Class StateHolder
        Public FirstValue As Object
        Public SecondValue As Object
    End Class

    ''' <summary>
    ''' Optional flag whose nullable boolean can hold an absent value, used by RosterEntry._flags.
    ''' </summary>
    Public Class OptionalFlag
        Public _isEnabled As Boolean?
        Public _flagValue As Object
    End Class

    ''' <summary>
    ''' One roster record as returned in a page. Nullable members can hold absent values, and
    ''' _fields carries name/value pairs not mapped to named members.
    ''' </summary>
    Public Class RosterEntry
        Public _recordId As Integer?
        Public _createdDate As Date?
        Public _modifiedDate As Date?
        Public _title As String
        Public _owner As Object
        Public _category As String
        Public _parent As Object
        Public _description As String
        Public _isActive As Boolean
        Public _startValue As Object
        Public _endValue As Object
        Public _extraValue As Object
        Public _notes As Object
        Public _reference As Object
        Public _source As Object
        Public _code As String
        Public _tag As Object
        Public _label As String
        Public _location As String
        Public _data As Object
        Public _result As ResultInfo
        Public _flags As OptionalFlag
        Public _firstName As String
        Public _lastName As String
        Public _email As String
        Public _phone As String
        Public _address As String
        Public _isLocked As Boolean?
        Public _isVisible As Boolean?
        Public _isApproved As Boolean?
        Public _isDeleted As Boolean?
        Public _isExported As Boolean?
        Public _history As List(Of Object)
        Public _extra1 As Object
        Public _extra2 As Object
        Public _sortOrder As Integer?
        Public _stateInfo As StateHolder
        Public _contact As ContactInfo2
        Public _bundle As DataBundle
        Public _extraInfo As ExtraInfo2
        Public _auxData As AuxData
        Public _fields As List(Of RosterField)
    End Class

    Public Class ResultInfo
        Public _isSuccess As Boolean?
        Public _message As String
        Public _detail As String
        Public _code As String
    End Class

    ''' <summary>
    ''' Name/value pair. In a RosterPage, the field matching the paging name tells FetchAllRecords
    ''' whether another page follows.
    ''' </summary>
    Public Class RosterField
        Public _name As String
        Public _value As String
        Public _type As String
        Public _format As String
    End Class

    Public Class DataBundle
        Public _first As Object
        Public _second As Object
        Public _third As Object
        Public _fourth As Object
        Public _fifth As Object
    End Class

    Public Class ContactInfo2
        Public _street As String
        Public _city As String
        Public _region As String
        Public _postCode As String
        Public _country As String
    End Class

    Public Class AuxData
        Public _first As Object
        Public _second As Object
        Public _third As Object
    End Class

    ''' <summary>
    ''' One page of a listing: its records plus the fields that FetchAllRecords searches for the
    ''' next-page marker.
    ''' </summary>
    Public Class RosterPage
        Public _records As List(Of RosterEntry)
        Public _fields As List(Of RosterField)
    End Class

    Public Class ExtraInfo2
        Public _first As Object
        Public _second As Object
        Public _third As Object
    End Class

    ''' <summary>
    ''' One change, serialised whole as the body of a single UploadChangeLog request.
    ''' </summary>
    Public Class ChangeLogEntry
        Public _changeType As Integer
        Public _changedAt As Date
        Public _syncedAt As Date
        Public _changedBy As String
    End Class

    Public Class SiteInfo2
        Public _siteId As Integer
        Public _siteName As String
        Public _siteUrl As String
        Public _isDefault As Boolean
        Public _lists As List(Of RosterField)
    End Class

    ''' <summary>
    ''' Timesheet line with hours split by kind alongside a total. This is the element type of the
    ''' list CheckPeriod takes.
    ''' </summary>
    Public Class TimeSheetEntry
        Public _entryId As Integer
        Public _entryDate As Date
        Public _site As SiteInfo2
        Public _regularHours As Double
        Public _overtimeHours As Double
        Public _travelHours As Double
        Public _leaveHours As Double
        Public _totalHours As Double
        Public _items As List(Of RosterField)
    End Class

    ''' <summary>
    ''' Timesheets paired with a field list, shaped like RosterPage.
    ''' </summary>
    Public Class RosterSnapshot
        Public _timeSheets As List(Of TimeSheetEntry)
        Public _fields As List(Of RosterField)
    End Class

End Module
End Namespace
