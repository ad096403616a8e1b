' Holds the portal-side helpers of the roster application as one module: site-change logging, the
' national public holiday list, support emails, holiday and weekend checks for leave periods, and
' many small shims that cast an Object argument and forward it to another component. The holiday
' list is fetched once per year pair into mNationalPublicHolidays through
' CurrentNationalPublicHolidays, and IsNationalPublicHoliday reads it from there. State shared
' across calls lives in public module fields such as mWhichServer, mSiteChangedSequence and
' SportalSiteRec. Most shims add no logic, so a wrong runtime type reaches their DirectCast as an
' InvalidCastException.
Imports System.Threading
Imports BridaToSSOData
Imports BridaToTypesLib
Imports ObsaTo
Imports SolriNia

Namespace WelroDex
Partial Public Module modSportal

    ''' <summary>
    ''' Cache behind CurrentNationalPublicHolidays; Nothing or an empty list both mean not loaded
    ''' yet.
    ''' </summary>
    Public mNationalPublicHolidays As List(Of Date)
    ''' <summary>
    ''' Log of site changes, one tab-separated text line per change; it must be created before
    ''' SitechangedEvent is set.
    ''' </summary>
    Public mSiteChangedSequence As List(Of String)
    ''' <summary>
    ''' Write-only and parameterised, so setting it only appends a line: user, the event name, the
    ''' current time, "by" plus FromSub, the previous site code, "changed to" and the new value.
    ''' CancelRes is not written.
    ''' </summary>
    Public WriteOnly Property SitechangedEvent(SessUName As String,
                                     PreviousSiteCode As String,
                                     FromSub As String,
                                     CancelRes As String) As String
        Set(ByVal value As String)
            ' Any failure, such as mSiteChangedSequence still being Nothing, is swallowed and that
            ' entry is lost.
            Try
                mSiteChangedSequence.Add(SessUName & vbTab &
                                         "SitechangedEvent" & vbTab &
                                         Now.ToString & vbTab &
                                         "by " & FromSub & vbTab &
                                         PreviousSiteCode & vbTab &
                                         "changed to" & vbTab &
                                         value)

            Catch ex As Exception

            End Try

        End Set
    End Property

    ''' <summary>
    ''' Returns the lowercase hex SHA-256 of the ASCII bytes of input, always 64 characters. With
    ''' ASCII encoding, characters outside ASCII become '?' before hashing, so two strings that
    ''' differ only in such characters hash the same.
    ''' </summary>
    Private Function ComputeSha256Hex(ByVal input As String) As String

        Dim hashvalue As String

        Dim bytesToHash() As Byte

        Dim sha256obj As System.Security.Cryptography.SHA256Managed = New System.Security.Cryptography.SHA256Managed

        bytesToHash = System.Text.ASCIIEncoding.ASCII.GetBytes(input)

        Dim theh As Byte() = sha256obj.ComputeHash(bytesToHash)

        hashvalue = ""

        For Each b As Byte In theh

            ' "x2" pads each byte to two lowercase hex digits, so byte 10 gives "0a" and the
            ' output length stays fixed.
            hashvalue += String.Format("{0:x2}", b)

        Next

        Return hashvalue

    End Function

    Public ManageBridaToInUse As Boolean
    Public OverrideDisableChangesToDataOnServer As Boolean

    Public mWhichServer As String

    ''' <summary>
    ''' Compares the date part only, so a holiday matches only if its stored Date has no time part.
    ''' The first call may trigger the network fetch.
    ''' </summary>
    Public Function IsNationalPublicHoliday(ForDate As DateTime) As Boolean

        Return CurrentNationalPublicHolidays.Contains(ForDate.Date)

    End Function

    ''' <summary>
    ''' Loads this year's and next year's holidays in that order into one list. A year that fails
    ''' three times ends the method, so next year is never asked for; deserialisation errors are not
    ''' caught here and reach the caller.
    ''' </summary>
    Public Function GetNationalPublicHolidaysFromSportal() As List(Of Date)

        Dim AllYears As List(Of Date) = New List(Of Date)

        For Each ForYear As Integer In New Integer() {Now.Year, Now.Year + 1}

            ' Up to three attempts per year with a 40 ms pause between them. With no network it
            ' returns what is loaded so far at once and makes no retry.
            For I As Integer = 1 To 3

                If Not My.Computer.Network.IsAvailable Then

                    Return AllYears

                End If

                Dim dWithSunMIDs As List(Of Date) = New List(Of Date)

                Dim dWithOutSunMIDs As List(Of Date) = New List(Of Date)

                Dim dwWithOutSunMIDsJSON As String = ""

                ' The username is put inside a JSON string, so backslashes are doubled first and
                ' quotes escaped after; doing quotes first would double the backslashes just
                ' added.
                Dim sUsername As String = Cloud.Session.modSession.Username

                ' Asks for ForYear only; the outer loop covers this year and next year.
                Dim strAsUrl As String = "http://api.sportal.example/api/?username=API_USERNAME&key=API_KEY&data=" & Uri.EscapeDataString("{""username"":""" & sUsername.Replace("\", "\\").Replace("""", "\""") & """,""data_request"":""national_public_holidays_" & ForYear.ToString & "_without_sunmids""}")

                If Global.RemoteRequests.RequestHelper.TrySendRequest(strAsUrl, "NationalPublicHolidaysWithoutSunMIDs.TXT", dwWithOutSunMIDsJSON, "", "") Then

                    ' Exit For leaves only the retry loop, so the outer loop goes on to the next
                    ' year after a success.
                    dWithOutSunMIDs = CType(JSONUtils.JSON_Deserialise(dwWithOutSunMIDsJSON, GetType(List(Of Date))), List(Of Date))

                    AllYears.AddRange(dWithOutSunMIDs)

                    Exit For

                Else

                    If I < 3 Then

                        Thread.Sleep(40)

                    Else

                        Return AllYears

                    End If

                End If

            Next

        Next

        Return AllYears

    End Function

    ''' <summary>
    ''' Fetches only when the cache is Nothing or empty, so an empty fetch result (no network,
    ''' failed requests) is retried on every read and each read can block on the network.
    ''' </summary>
    Public ReadOnly Property CurrentNationalPublicHolidays() As List(Of Date)
        Get
            If mNationalPublicHolidays Is Nothing OrElse mNationalPublicHolidays.Count = 0 Then
                mNationalPublicHolidays = GetNationalPublicHolidaysFromSportal()
            Else
                Return mNationalPublicHolidays
            End If
            Return mNationalPublicHolidays
        End Get
    End Property

    ''' <summary>
    ''' Reads each year's list from portal blob storage under "NationalPublicHolidaysWithoutSunMIDs"
    ''' plus the year. A missing blob is imported from the web and written back, so later calls read
    ''' the stored copy.
    ''' </summary>
    Public Function xGetNationalPublicHolidaysFromSportal() As List(Of Date)

        If Not My.Computer.Network.IsAvailable Then

            Return New List(Of Date)

        End If

        Dim NPHs As List(Of Date) = New List(Of Date)

        Try

            Dim dWithOutSunMIDsJSON As String = ""
            ' Despite its name, this holds next year's list of the same kind, read from the
            ' NPHsJsonNextY key.
            Dim dwWithSunMIDsJSON As String = ""

            Dim NPHsKeyPrefix As String = "NationalPublicHolidays"

            Dim NPHsJsonThisY As String = NPHsKeyPrefix & "WithoutSunMIDs" & Now.Year.ToString

            Dim NPHsJsonNextY As String = NPHsKeyPrefix & "WithoutSunMIDs" & Now.AddYears(1).Year.ToString

            Dim NPHsWithoutSunMIDsList As List(Of Date) = Nothing

            Dim NPHsNextYWithoutSunMIDsList As List(Of Date) = Nothing

            Try

                'get the blob data
                GetSetBlobData(clsSportalAPI_Base.eBlobactions.GetData, NPHsJsonThisY, dWithOutSunMIDsJSON)
                GetSetBlobData(clsSportalAPI_Base.eBlobactions.GetData, NPHsJsonNextY, dwWithSunMIDsJSON)


                ' An empty blob reply counts as missing and starts the web import for this year.
                If Not dWithOutSunMIDsJSON = "" Then

                    NPHsWithoutSunMIDsList = ObsaTo.Core.JSONDeserialise(Of List(Of Date))(dWithOutSunMIDsJSON)


                Else 'go get them from the web and store them

                    Dim NewNPHs As New clsPubHolWebImport(False, Now.Year.ToString)

                    NPHsWithoutSunMIDsList = NewNPHs.NationalPublicHolidays(#1/1/1900#)

                    dWithOutSunMIDsJSON = ObsaTo.Core.JSONSerialise(NPHsWithoutSunMIDsList, New String() {})

                    GetSetBlobData(clsSportalAPI_Base.eBlobactions.SetData, NPHsJsonThisY, dWithOutSunMIDsJSON)

                End If

                If Not dwWithSunMIDsJSON = "" Then

                    NPHsNextYWithoutSunMIDsList = ObsaTo.Core.JSONDeserialise(Of List(Of Date))(dwWithSunMIDsJSON)

                Else

                    Dim NewNPHs As New clsPubHolWebImport(False, Now.AddYears(1).Year.ToString)

                    NPHsNextYWithoutSunMIDsList = NewNPHs.NationalPublicHolidays(#1/1/1900#)

                    dwWithSunMIDsJSON = ObsaTo.Core.JSONSerialise(NPHsNextYWithoutSunMIDsList, New String() {})

                    GetSetBlobData(clsSportalAPI_Base.eBlobactions.SetData, NPHsJsonNextY, dwWithSunMIDsJSON)

                End If

            Catch ex As Exception
                Dim Message As String = ex.ToString
                ' The full exception text goes to support by email; the lists not filled before
                ' the failure stay Nothing.
                SendEmailViaCloud("info@roster.example", "support@roster.example", "Getting National Public Holidays From API", Message)
            End Try

            ' A list left Nothing makes AddRange throw; the outer Catch then returns whatever was
            ' added, so a failure in this year's part gives an empty result even if next year's
            ' loaded.
            NPHs.AddRange(NPHsWithoutSunMIDsList)
            NPHs.AddRange(NPHsNextYWithoutSunMIDsList)

        Catch ex As Exception


        End Try

        Return NPHs

    End Function

    ''' <summary>
    ''' Returns True only if the send call reports success; any exception gives False. The caller's
    ''' body is kept as HTML, but machine, product, version and user details are put before it and
    ''' the whole is wrapped in a DIV.
    ''' </summary>
    Public Function SendEmailViaCloud(emFrom As String, emTo As String, emSubject As String, emBody As String, Optional Attachments As List(Of String) = Nothing) As Boolean

        Dim Sent As Boolean

        Try

            ' Adds " from <username>" unless the trimmed subject already ends with the username,
            ' so forwarding a message does not repeat the suffix.
            Dim newEmsubj As String = emSubject & If(emSubject.Trim.EndsWith(Cloud.Session.modSession.Username), "", " from " & Cloud.Session.modSession.Username)

            Dim MsgForWageLinkService As New ObsaTo.Core.EmailMessage(emFrom, emTo, newEmsubj & " - (WLR)", "", "", "", "", False)

            Dim HTMLMessageCode As String = emBody

            emBody = ""

            emBody += "<br>"

            emBody += My.Computer.Name & "<br>"

            emBody += Application.ProductName & "<br>"

            emBody += My.Application.Info.AssemblyName & " v" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & "." & My.Application.Info.Version.Revision & "<br>"

            emBody += "User.Name: " & My.User.Name & "<br>"

            emBody += "_comodFiles.Access.UserName: " & _comodFiles.Access.UserName & "<br>"

            emBody += "<br>" & HTMLMessageCode


            MsgForWageLinkService.HTMLBody = "<DIV>" & emBody & "</DIV>"

            If Attachments IsNot Nothing Then

                'Add attachments to the email
                Try

                    ' Paths to files that do not exist are skipped; an exception while adding one
                    ' drops the rest of the attachments, but the message is still sent.
                    For idx As Integer = 0 To Attachments.Count - 1

                        If My.Computer.FileSystem.FileExists(Attachments(idx)) Then
                            Dim NewAttachment As ObsaTo.Core.EmailMessage.Attachment = New ObsaTo.Core.EmailMessage.Attachment(Attachments(idx))


                            MsgForWageLinkService.Attachments.Add(NewAttachment)

                        End If
                    Next

                Catch ex As Exception

                End Try

            End If

            Sent = EmailUtilsv2_0.modAPIEmailsv2_0.Send(_comodMain.BridaToAPIv2_0, Cloud.Session.modSession.Username, MsgForWageLinkService, "", 0)

        Catch ex As Exception

            Sent = False

        End Try

        Return Sent

    End Function

    Public Sub SetWageLinkEmailLastTS()

    End Sub

    Public EndPointBatchList As List(Of String)

    ''' <summary>
    ''' With no portal URL in the settings, each read overwrites mWhichServer with a fixed name,
    ''' replacing any value set earlier.
    ''' </summary>
    Public Property WhichSportalServer As String
        Get
            If _comodFiles.GarviDex.PortalURL = "" Then
                mWhichServer = "vulnerable"

            End If

            Return mWhichServer

        End Get
        Set(ByVal value As String)
            mWhichServer = value
        End Set
    End Property

    Public SportalSiteRec As SportalSiteInfo

    Public Sub DoNotificationWork(ThisMessage As Object)

    End Sub

    Private _sessionFlag As Boolean

    Private AuditEmailTo As String

    ' The portal's reporting database that holds the leave codes: its name is a hidden text
    ' and is not rebuilt, so it stays empty.
    Private ReadOnly gReportingListName As String = String.Empty

    ''' <summary>Reads portal tables: runs the query on the portal and names the table it returns.</summary>
    Private NotInheritable Class WNCActMgr
        ''' <summary>
        ''' Returns Nothing when the query gives no table; the table name is set only when a table
        ''' comes back.
        ''' </summary>
        Public Shared Function ReadData(ByVal sql As String, ByVal tableName As String) As DataTable
            Dim table As DataTable = Get_SportalTable(sql)
            If table IsNot Nothing Then table.TableName = tableName
            Return table
        End Function
    End Class

    Public Function Get_LeaveActionCodes() As DataTable

        ' The database name is put inside square brackets and the query returns the leave_code and
        ' description columns in a table named leave_codes.
        Return WNCActMgr.ReadData("SELECT leave_code,description FROM [" + gReportingListName + $"].leave_codes", "leave_codes")

    End Function

    ''' <summary>
    ''' check for PubHols and Weekend Days in a specified Date Range
    ''' </summary>
    ''' <param name="FromDate"></param>
    ''' <param name="ToDate"></param>
    ''' <param name="PubHolmsg"></param>
    ''' <param name="WeekendMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasWeekend_Or_HasPubHols(ByVal FromDate As String, ByVal ToDate As String, ByRef PubHolmsg As String, ByRef WeekendMsg As String) As Boolean

        ' Here the function value records only whether a public holiday was found; the final
        ' Return also takes weekends into account.
        HasWeekend_Or_HasPubHols = False

        PubHolmsg = ""
        WeekendMsg = ""

        ' The placeholder text of an empty date field returns False with both messages empty,
        ' before any date is parsed. Other text that is not a date throws in CDate.
        If FromDate = "dd/mm/yy" Then Exit Function

        Dim Entries As New List(Of clPubHols.Entry)

        'check for pub hols
        Dim PubHolPeriodes As clPubHols
        ' Works on a clone, so sorting does not change the shared holiday list.
        PubHolPeriodes = _comodMain.Clone(_comodFiles.PubHols)
        PubHolPeriodes.SortByDate(False)

        Dim FromDt As Date = CDate(FromDate).Date
        Dim ToDt As Date = CDate(ToDate).Date

        Dim cntr As Integer
        Dim EndPubHols As Integer

        EndPubHols = PubHolPeriodes.Count - 1

        Dim pb As clPeriod

        Dim PhDate As Date
        Dim PhStartsAt As Date
        Dim PhEndsAt As Date

        For cntr = 0 To EndPubHols

            ' The loop stops at the first holiday before FromDt, so it relies on SortByDate(False)
            ' putting the newest dates first; with any other order, holidays in range could be
            ' missed.
            If PubHolPeriodes(cntr).DateValue >= FromDt Then

                If PubHolPeriodes(cntr).DateValue >= CDate(FromDate).Date And PubHolPeriodes(cntr).DateValue <= CDate(ToDate).Date Then 'tags ph as at least within the time period of the leave....

                    ' Holidays with no day parts are never counted, and only the first day part is
                    ' checked.
                    If PubHolPeriodes(cntr).rawDayParts.Count > 0 Then

                        ' A part covering 1440 minutes is a whole-day holiday and counts whenever
                        ' its date is in range, whatever times the leave has.
                        If PubHolPeriodes(cntr).rawDayParts(0).EndTime.MinutesSinceMidnight - PubHolPeriodes(cntr).rawDayParts(0).StartTime.MinutesSinceMidnight = 1440 Then

                            HasWeekend_Or_HasPubHols = True
                            Entries.Add(PubHolPeriodes(cntr))

                        Else

                            pb = PubHolPeriodes(cntr).rawDayParts(0)

                            PhDate = PubHolPeriodes(cntr).DateValue

                            ' A partial holiday is tested against the full FromDate and ToDate
                            ' including their times. A holiday from 780 to 1020 minutes (13:00 to
                            ' 17:00) does not match leave that ends at 12:00 that day.
                            PhStartsAt = PhDate.AddMinutes(pb.StartTime.MinutesSinceMidnight)
                            PhEndsAt = PhDate.AddMinutes(pb.EndTime.MinutesSinceMidnight)

                            If DateRangesOverlap(CDate(FromDate), CDate(ToDate), PhStartsAt, PhEndsAt) Then
                                HasWeekend_Or_HasPubHols = True
                                Entries.Add(PubHolPeriodes(cntr))
                            End If

                        End If

                    End If

                End If

            Else

                Exit For

            End If

        Next

        If HasWeekend_Or_HasPubHols Then

            If Entries.Count > 0 Then

                PubHolmsg += "Public holidays in this period:"
                PubHolmsg += "  "
                PubHolmsg += "  "

                For Wkndcntr As Integer = 0 To Entries.Count - 1

                    ' Each holiday is listed as a short weekday, day, short month and two-digit
                    ' year, separated by spaces.
                    PubHolmsg += " " & Format(Entries(Wkndcntr).DateValue, "ddd dd MMM yy")
                    PubHolmsg += "  "

                Next

            End If

        End If

        ' Counted from the date parts of both ends, so weekends are reported even when no holiday
        ' matched.
        Dim WkndCount As Integer = CountWeekends(CDate(FromDate), CDate(ToDate))

        WeekendMsg = ""

        ' Friday to Monday gives 2, so the message is "This period includes 2 weekend days"; a
        ' single Saturday gives the singular message.
        If WkndCount > 1 Then
            WeekendMsg += "This period includes " & WkndCount.ToString & " weekend days"
        ElseIf WkndCount = 1 Then
            WeekendMsg += "This period includes a weekend day"
        End If

        ' True when either message has text, so a weekend alone is enough.
        Return PubHolmsg <> "" OrElse WeekendMsg <> ""

    End Function

    Private _dataUtils As Utils

    Friend Function LookupString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    Friend Function ConcatFour(ByVal first As Object, ByVal second As Object, ByVal third As Object, ByVal fourth As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ConcatFour(first, second, third, fourth)
    End Function

    Friend Function ConcatThree(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ConcatThree(first, second, third)
    End Function

    Friend Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Function GetNow() As Date
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetNow()
    End Function

    Friend Function IsDebuggerAttached() As Boolean
        Return Global.WelroDex.frmNewLookSettingsRoster.IsDebuggerAttached()
    End Function

    Friend Sub ProcessPendingEvents()
        Global.Availability.Dialogs.AvailabilityForm.ProcessPendingEvents()
    End Sub

    Friend Function ReplaceText(ByVal text As Object, ByVal oldValue As Object, ByVal newValue As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ReplaceText(text, oldValue, newValue)
    End Function

    Friend Function TrimText(ByVal text As Object) As Object
        Return Global.WelroDex.Xero.modXero.TrimText(text)
    End Function

    Friend Function GetRosterDepartment(ByVal target As Object) As Object
        ' The shims below cast an Object to the expected type and read one member; any other type
        ' throws InvalidCastException.
        Return DirectCast(target, Roster2.RosterRecord).Department
    End Function

    Friend Function GetRosterHours(ByVal target As Object) As Roster2.RosterRecord.TrackedValue
        Return DirectCast(target, Roster2.RosterRecord).Hours
    End Function

    Friend Function GetRosterNotes(ByVal target As Object) As Roster2.RosterRecord.TrackedValue
        Return DirectCast(target, Roster2.RosterRecord).Notes
    End Function

    Friend Function GetRosterOvertime(ByVal target As Object) As Roster2.RosterRecord.TrackedValue
        Return DirectCast(target, Roster2.RosterRecord).Overtime
    End Function

    Friend Function GetRosterRate(ByVal target As Object) As Roster2.RosterRecord.TrackedValue
        Return DirectCast(target, Roster2.RosterRecord).Rate
    End Function

    Friend Function GetRosterSiteCode(ByVal target As Object) As Object
        Return DirectCast(target, Roster2.RosterRecord).SiteCode
    End Function

    Friend Function GetRosterStatus(ByVal target As Object) As Roster2.RosterRecord.TrackedValue
        Return DirectCast(target, Roster2.RosterRecord).Status
    End Function

    Friend Function GetTotalMinutes(ByVal target As Object) As Integer
        Return DirectCast(target, clShiftStruct).TotalMinutes
    End Function

    Friend Function GetUserName3(ByVal target As Object) As Object
        Return DirectCast(target, clAccess).UserName
    End Function

    Friend Function IsStaffTerminated(ByVal entry As Object) As Boolean
        Return Global.WelroDex.frmSMSSend.IsStaffTerminated(entry)
    End Function

    Friend Function EscapeSqlText(ByVal utils As Object, ByVal value As Object) As Object
        Return DirectCast(utils, Global.WelroDex.Utils).EscapeSql(CStr(value))
    End Function

    Friend Function QuoteString(ByVal utils As Object, ByVal value As Object) As Object
        Return DirectCast(utils, Global.WelroDex.Utils).Squote(CStr(value))
    End Function

    Friend Function ConvertStaffListForPrinting(ByVal staffList As Object) As Object
        Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(DirectCast(staffList, ObsaTo.Core.StaffList))
    End Function

    Friend Function ConcatenateStrings(ByVal values As Object) As Object
        Return Global.WelroDex.frmSMSSend.ConcatStringArray(values)
    End Function

    ''' <summary>Set to break into the debugger after a debug-time availability submit.</summary>
    Private DebugMode As Boolean = False

    Private Sub ClearStrings(ByVal list As Object)
        DirectCast(list, List(Of String)).Clear()
    End Sub

    Private Function GetSportalServer() As String
        Return WhichSportalServer
    End Function

    ''' <summary>The location the application signed in with (server, user, install code).</summary>
    Private Function GetApplicationDefault() As Object
        Return _comodFiles.AppCredentials
    End Function

    Private Function GetServerName(ByVal location As Object) As Object
        Return DirectCast(location, clLocation).Server
    End Function

    Private Function HasSystemEngineerAccess(ByVal access As Object) As Boolean
        Return DirectCast(access, clAccess).IsSystemEngineer
    End Function

    Private Function GetExceptionText(ByVal ex As Object) As String
        Return DirectCast(ex, Exception).ToString()
    End Function

    ''' <summary>
    ''' Runs the batched portal commands; True when the batch ran without an error reply
    ''' (ProcessBatchCommands gives True on errors).
    ''' </summary>
    Private Function RunBatchCommands() As Boolean
        ' ProcessBatchCommands signals errors with True, so the result is inverted to mean
        ' success.
        Return Not ProcessBatchCommands()
    End Function

    Private Function ExecuteLeaveRequestAction(ByVal api As Object, ByVal parentForm As Form, ByVal reqId As String, ByVal whoApproved As Object, ByVal actionStr As String, ByVal comments As String, ByVal approvalComments As String, ByVal batchThis As Boolean) As Object
        Return DirectCast(api, clsSportalAPI).ActionLeaveRequest(parentForm, reqId, CStr(whoApproved), actionStr, comments, approvalComments, batchThis)
    End Function

    Private Function ConvertAvailabilityEntry(ByVal entry As Object) As Object
        Return Global.WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertFromEntry(DirectCast(entry, clAvailability.Entry))
    End Function

    Private Function UpdateUnavailability(ByVal action As WelroDex.SportalRestAPI.rest_modSportal_Availability.eAvailUpdateAction, ByVal siteCode As String, ByVal staffCode As String, ByVal startIndex As Integer, ByVal whoChanged As Object, ByVal item As ObsaTo.Core.AvailabilityItem) As Boolean
        Return WelroDex.SportalRestAPI.rest_modSportal_Availability.UpdateUnavailabilityToSportal(action, siteCode, staffCode, startIndex, CStr(whoChanged), item)
    End Function

    Private Function CountAvailabilityEntries(ByVal availability As Object) As Integer
        Return DirectCast(availability, System.Collections.ICollection).Count
    End Function

    ''' <summary>Sends one SQL command to the portal (the single-update availability line).</summary>
    Private Function IsSiteCodeValid(ByVal sql As String) As Boolean
        Return ExecuteSqlCommand(sql)
    End Function

    Private Function QuoteValue(ByVal value As String) As String
        Return Squote(value)
    End Function

    Private Function GetSessionState() As clsSqlConnection
        Return New clsSqlConnection
    End Function

    Private Function SortPubHols(ByVal pubHols As Object, ByVal oldestFirst As Boolean) As Object
        ' Sorts the given clPubHols in place and returns the same object, not a copy.
        DirectCast(pubHols, clPubHols).Sort(oldestFirst)
        Return pubHols
    End Function

    Private Function DateRangesOverlap(ByVal firstStart As Date, ByVal firstEnd As Date, ByVal secondStart As Date, ByVal secondEnd As Date) As Boolean
        Return DateRangesIntersect(firstStart, firstEnd, secondStart, secondEnd)
    End Function

    Private Function GetSportalTable2(ByVal sql As String) As DataTable
        Return Get_SportalTable(sql)
    End Function

    Private Function GetEnumName(ByVal enumType As Type, ByVal value As Object) As String
        Return [Enum].GetName(enumType, value)
    End Function

    Private Function Execute(ByVal sql As String) As Boolean
        Return ExecuteSqlCommand(sql)
    End Function

    ''' <summary>Runs a portal SQL query; Nothing when the reply is not a table.</summary>
    Private Function Run_SportalQuery(ByVal sql As String) As DataTable
        ' A new API object for each query, built on the current WhichSportalServer value, which
        ' can apply the fallback server name.
        Dim api As New clsSportalAPI(WhichSportalServer, True, 600000)
        Return TryCast(api.RunAPIQuery(sql, clsSportalAPI_Base.eApiCallType.SQLQuery, clsSportalAPI_Base.eReturnAs.VbDatatable, 2), DataTable)
    End Function

    Private Sub AddShiftMinutes(ByVal shift As Object, ByVal split As Object, ByVal cameFromPreviousDay As Boolean)
        DirectCast(shift, modSubmitted.clShiftStruct).AddMinutes(DirectCast(split, clSubmitted.clPaidSplit), cameFromPreviousDay)
    End Sub

    Private Function IsSiteUsingPortal(ByVal siteCode As String) As Boolean
        Return SiteUsingPortal(siteCode)
    End Function

    ''' <summary>
    ''' Sends the roster change emails for whichever roster version is given: one to each staff
    ''' member whose roster changed, and one summary to the managers' list.
    ''' </summary>
    Public Sub Send_RosterChangeEmail(ByVal mRosterOrig As clRoster, ByVal mRoster As clRoster, ByVal mRosterAPIOrigv1_0 As SolriNia.Core.Roster, ByVal mRosterAPIv1_0 As SolriNia.Core.Roster, ByVal mRosterAPIOrigv2_0 As ObsaTo.Core.Roster, ByVal mRosterAPIv2_0 As ObsaTo.Core.Roster, ByVal CloudStaff As clStaff, ByVal StaffAPI As ObsaTo.Core.StaffList, ByVal BeingDeleted As Boolean)
        ' The multi-roster emails are sent before the single-roster ones; both get the same
        ' arguments.
        SendRosterChangeEmails_MultiRosters(mRosterOrig, mRoster, mRosterAPIOrigv1_0, mRosterAPIv1_0, mRosterAPIOrigv2_0, mRosterAPIv2_0, CloudStaff, StaffAPI, BeingDeleted)
        SendRosterChangeEmails_SingleRoster(mRosterOrig, mRoster, mRosterAPIOrigv1_0, mRosterAPIv1_0, mRosterAPIOrigv2_0, mRosterAPIv2_0, CloudStaff, StaffAPI, BeingDeleted)
    End Sub

    Private Function ResolveFullSiteName(ByVal settings As Object, ByVal siteName As Object) As String
        Return DirectCast(settings, clGarviDexSettings).GetFullSiteName(CStr(siteName))
    End Function

    Private Function CountSortedItems(ByVal list As Object) As Integer
        Return DirectCast(list, System.Collections.ICollection).Count
    End Function

    Private Function ConvertStaffEntry(ByVal entry As Object) As String
        Return RosterRules2.StaffRosterHelpers.GetEntryEmail(DirectCast(entry, clStaff.Entry))
    End Function

    Private Function IsValidEmailAddress(ByVal email As Object, ByVal blankIsValid As Boolean) As Boolean
        Return Utils.ValidEmail(CStr(email), blankIsValid)
    End Function

    Private Function EncodeHtml(ByVal text As Object) As String
        Return System.Net.WebUtility.HtmlEncode(CStr(text))
    End Function

    ''' <summary>The HTML roster one staff member is mailed: their rows under the site's name.</summary>
    Private Function MailRoster(ByVal siteNameHtml As Object, ByVal staffName As String, ByVal weekStart As Date, ByVal rows As List(Of clRoster.clRow), ByVal useDepartments As Boolean) As String
        Return GetEmailText(staffName, CStr(siteNameHtml), weekStart, rows, useDepartments)
    End Function

    Private Sub SendEmailsViaSportal(ByVal emailTo As String, ByVal emailFrom As String, ByVal subject As String, ByVal body As String, ByVal disableChangesToDataOnServer As Boolean)
        Send_Emails_ViaSportal(emailTo, emailFrom, subject, body, disableChangesToDataOnServer)
    End Sub

    Private Function ExecuteSql(ByVal sql As Object) As Boolean
        Return ExecuteSqlCommand(CStr(sql))
    End Function

    ''' <summary>The HTML frame of the roster change summary (hidden text).</summary>
    Private Function GetSportalContext() As String
        Return GetStaticText()
    End Function

    Private Function SplitWithOptions(ByVal text As String, ByVal separators As String(), ByVal options As StringSplitOptions) As String()
        ' Nothing is treated as empty text. Splitting "" with StringSplitOptions.None gives one
        ' empty element, and with RemoveEmptyEntries gives none.
        Return If(text, "").Split(separators, options)
    End Function

    ''' <summary>True when the portal answers a call with text rather than an error.</summary>
    Private Function IsApiAvailable(ByVal api As Object) As Boolean
        Try
            ' An empty endpoint call is used as a probe. A reply that is an Exception object
            ' counts as unavailable, and so does any thrown exception.
            Dim reply As Object = DirectCast(api, clsSportalAPI).RunAPIQuery("", clsSportalAPI_Base.eApiCallType.EndPoint, clsSportalAPI_Base.eReturnAs.TabString, 0)
            Return reply IsNot Nothing AndAlso Not TypeOf reply Is Exception
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function EncodeUrl(ByVal text As Object) As String
        ' Nothing is sent as an empty string, so the result is never Nothing.
        Return Uri.EscapeDataString(If(CStr(text), ""))
    End Function

    ''' <summary>
    ''' The recently used reports of one user on the listed sites; [OnlyAdmin] drops the reports
    ''' kept for administrators when the user is not a system engineer.
    ''' </summary>
    Private Const _GetRecentlyUsedReports_SQL As String =
        "SELECT RU.*" & vbCrLf &
        "FROM RecentlyUsedReports RU" & vbCrLf &
        "WHERE RU.ForUser = '[ForUser]'" & vbCrLf &
        "  AND RU.SiteCode IN [SiteList]" & vbCrLf &
        "  [OnlyAdmin]"

    ''' <summary>The Saturdays and Sundays from FromDate to ToDate, both ends counted.</summary>
    Private Function CountWeekends(ByVal fromDate As Date, ByVal toDate As Date) As Integer
        ' Walks day by day, both ends included; Saturday to Sunday gives 2. If fromDate is after
        ' toDate the loop never runs and the result is 0.
        Dim count As Integer = 0
        Dim day As Date = fromDate.Date
        While day <= toDate.Date
            If day.DayOfWeek = DayOfWeek.Saturday OrElse day.DayOfWeek = DayOfWeek.Sunday Then count += 1
            day = day.AddDays(1)
        End While
        Return count
    End Function

    ' The values the sales upload puts in place of each set field of a day's record; each
    ' reads the field whose IsSet was checked.
    Private Function GetRosterTotal(ByVal target As Object) As Object
        ' Each getter here casts the target to a roster record and returns the result of one
        ' accessor method; the record's own accessor decides which field that is.
        Return DirectCast(target, Roster2.RosterRecord).GetShiftStart()
    End Function

    Private Function GetRosterStartTime(ByVal target As Object) As Object
        Return DirectCast(target, Roster2.RosterRecord).GetBreakStart()
    End Function

    Private Function GetRosterEndTime(ByVal target As Object) As Object
        Return DirectCast(target, Roster2.RosterRecord).GetBreakEnd()
    End Function

    Private Function GetRosterBreakTime(ByVal target As Object) As Object
        Return DirectCast(target, Roster2.RosterRecord).GetSupervisor()
    End Function

    Private Function GetRosterPay(ByVal target As Object) As Object
        Return DirectCast(target, Roster2.RosterRecord).GetRate()
    End Function

    Private Function GetRosterAllowance(ByVal target As Object) As Object
        Return DirectCast(target, Roster2.RosterRecord).GetLocation()
    End Function
End Module
End Namespace
