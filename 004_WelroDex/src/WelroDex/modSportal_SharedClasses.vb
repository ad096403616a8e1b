' Shared helpers for proxy detection, reversible string scrambling, remote file store requests,
' yes/no text conversion, roster-to-calendar export and a date-range ID query. The four file store
' functions build the same request string, a base text followed by name/value pairs taken from a
' SportalFileStore, and differ only in the action value and whether file content is sent.
' ScrambleDataStr and UnScrambleDataStr must stay exact mirrors of each other, sharing one key and
' reversed step order, or scrambled data can no longer be read back. ToVcal walks a roster's days,
' shifts and splits and relies on ResolveStaffName and CreateEvent to fill each calendar event.
Imports ObsaTo.Core

Namespace WelroDex
Module modSportal_SharedClasses
    ''' <summary>
    ''' Shared Utils instance used by the scramble pair for its Base64 conversion step.
    ''' </summary>
    Dim u As New Utils
    Public UseSiteCodeForApi As String = StringTable.StringTable.GetMessageText(88386)

    ''' <summary>
    ''' Returns True only when the default proxy routes the test address somewhere other than the
    ''' address itself; any exception in that check means False. When True, the test address is also
    ''' opened through the proxy with the logged-on user's credentials, and WebExceptions from those
    ''' requests are caught without changing the returned value.
    ''' </summary>
    Public Function IsUsingProxy(ByVal CheckForAuthentication As Boolean, ByVal RequiresAuthentication As Boolean) As Boolean
        Dim _Result As Boolean = False

        Dim WebClient As System.Net.WebClient
        Dim Proxy As System.Net.IWebProxy
        Dim Tester As String

        Tester = StringTable.StringTable.GetMessageText(41200)

        Try
            ' GetProxy hands back the destination unchanged when no proxy applies, so equality
            ' means a direct connection.
            If System.Net.WebRequest.DefaultWebProxy.GetProxy(New Uri(Tester)) = New Uri(Tester) Then
                _Result = False
            Else
                _Result = True
            End If
        Catch ex As Exception
            ' For example, a DefaultWebProxy of Nothing raises here and is reported as no proxy.
            _Result = False
        End Try

        If _Result Then
            WebClient = New System.Net.WebClient()
            Proxy = System.Net.WebRequest.DefaultWebProxy

            ' Use the default credentials of the logged on user
            Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
            WebClient.Proxy = Proxy
            WebClient.UseDefaultCredentials = True ' Uses NTLM or Kerberos to authenticate

            Try
                ' Only WebException is caught for these requests, so other exception types reach
                ' the caller.
                WebClient.OpenRead(Tester).Close()
            Catch ex As System.Net.WebException
                ex.Message.Contains(StringTable.StringTable.GetMessageText(88406))
            End Try

            ' The second request is made only when the caller asks for the authentication check;
            ' failures are handled the same way as the first request.
            If CheckForAuthentication Then
                Try
                    WebClient.OpenRead(Tester).Close()
                Catch ex As System.Net.WebException
                    ex.Message.Contains(StringTable.StringTable.GetMessageText(88406))
                End Try
            End If
            WebClient.Dispose()
        End If

        Return _Result

    End Function
    ''' <summary>
    ''' Returns the same string table entry on every call, which is what allows UnScrambleDataStr to
    ''' reverse ScrambleDataStr.
    ''' </summary>
    Public Function RandomCypherKey() As String
        Return StringTable.StringTable.GetMessageText(88556)
    End Function

    ''' <summary>
    ''' Steps run in this order: a Base64 conversion whose direction is chosen by the second
    ''' argument, encryption with the fixed key, then compression of the result.
    ''' </summary>
    Public Function ScrambleDataStr(ByVal OriginalString As String) As String
        Return StringUtility.StringExtensions.CompressStringtoString(StringUtility.StringExtensions.Encrypt(u.StringToFromB64(OriginalString, StringTable.StringTable.GetMessageText(30740)), RandomCypherKey))
    End Function


    ''' <summary>
    ''' Undoes ScrambleDataStr in reverse order, decompress then decrypt then the opposite Base64
    ''' conversion; changing the order or key in only one of the pair breaks round trips.
    ''' </summary>
    Public Function UnScrambleDataStr(ByVal ScrambledDataStr As String) As String
        Dim _Result As String = ScrambledDataStr
        _Result = StringUtility.StringExtensions.DeCompressStringtoString(_Result)
        _Result = StringUtility.StringExtensions.Decrypt(_Result, RandomCypherKey)
        Return u.StringToFromB64(_Result, StringTable.StringTable.GetMessageText(23586))
    End Function

    ''' <summary>
    ''' Asks the API for a file and, only when the reply is a String, stores it in FileStoreFile of
    ''' the passed object and returns True. Any exception is swallowed and gives False with the
    ''' object unchanged.
    ''' </summary>
    Public Function GetFileFromSportalFileStore(ByRef FileStoreObject As SportalFileStore) As Boolean
        Dim _Result As Boolean = False
        Try
            Dim Sportal As New clsSportalAPI(WhichSportalServer, True, 600000)
            Dim use_api As String = (StringTable.StringTable.GetMessageText(88620)).ToUpper
            Dim _Delim As String = Chr(254)
            ' Chr(253) separates each field name from its value; each pair is appended directly
            ' after the previous one.
            Dim _Vallim As String = Chr(253)
            ' The first pair carries the action value; the write, delete and folder delete
            ' functions use different string table entries here and otherwise share this layout.
            use_api &= StringTable.StringTable.GetMessageText(88642) & _Vallim & StringTable.StringTable.GetMessageText(88660)
            With FileStoreObject
                use_api &= StringTable.StringTable.GetMessageText(88672) & _Vallim & .FileStoreFileName
                use_api &= StringTable.StringTable.GetMessageText(88712) & _Vallim & .FileStoreOriginalFormatMD5
                use_api &= StringTable.StringTable.GetMessageText(88742) & _Vallim & .FileStoreSiteCode
                use_api &= StringTable.StringTable.GetMessageText(88782) & _Vallim & .VirtualStoragePath
            End With


            Dim q_result = Sportal.RunAPIQuery(use_api, clsSportalAPI_Base.eApiCallType.EndPoint, clsSportalAPI_Base.eReturnAs.XmlString, 2)
            ' A reply that is not a String, such as Nothing, leaves FileStoreFile untouched and
            ' the result False.
            If TypeOf q_result Is String Then
                FileStoreObject.FileStoreFile = q_result
                _Result = True
            End If


        Catch ex As Exception
        End Try

        Return _Result
    End Function
    ''' <summary>
    ''' Sends the same identifying pairs as GetFileFromSportalFileStore plus the file content. It
    ''' returns True only when the reply equals one fixed string table entry, so any other reply or
    ''' any exception gives False.
    ''' </summary>
    Public Function WriteFileToSportalFileStore(ByRef FileStoreObject As SportalFileStore) As Boolean
        Dim _Result As Boolean = False
        Try
            Dim Sportal As New clsSportalAPI(WhichSportalServer, True, 600000)
            Dim use_api As String = (StringTable.StringTable.GetMessageText(88620)).ToUpper
            Dim _Delim As String = Chr(254)
            Dim _Vallim As String = Chr(253)
            use_api &= StringTable.StringTable.GetMessageText(88642) & _Vallim & StringTable.StringTable.GetMessageText(88824)
            With FileStoreObject
                use_api &= StringTable.StringTable.GetMessageText(88672) & _Vallim & .FileStoreFileName
                use_api &= StringTable.StringTable.GetMessageText(88712) & _Vallim & .FileStoreOriginalFormatMD5
                use_api &= StringTable.StringTable.GetMessageText(88742) & _Vallim & .FileStoreSiteCode
                use_api &= StringTable.StringTable.GetMessageText(88782) & _Vallim & .VirtualStoragePath
                ' Content is appended last, after the four identifying pairs.
                use_api &= StringTable.StringTable.GetMessageText(88838) & _Vallim & .FileStoreFile
            End With

            If Sportal.RunAPIQuery(use_api, clsSportalAPI_Base.eApiCallType.EndPoint, clsSportalAPI_Base.eReturnAs.XmlString, 2) = StringTable.StringTable.GetMessageText(16086) Then
                _Result = True
            Else
                _Result = False
            End If


        Catch ex As Exception
            _Result = False
        End Try

        Return _Result
    End Function
    ''' <summary>
    ''' Uses the same request layout as WriteFileToSportalFileStore, file content included, with
    ''' only the action value changed.
    ''' </summary>
    Public Function DeleteFileFromSportalFileStore(ByRef FileStoreObject As SportalFileStore) As Boolean
        Dim _Result As Boolean = False
        Try
            Dim Sportal As New clsSportalAPI(WhichSportalServer, True, 600000)
            Dim use_api As String = (StringTable.StringTable.GetMessageText(88620)).ToUpper
            Dim _Delim As String = Chr(254)
            Dim _Vallim As String = Chr(253)
            use_api &= StringTable.StringTable.GetMessageText(88642) & _Vallim & StringTable.StringTable.GetMessageText(88870)
            With FileStoreObject
                use_api &= StringTable.StringTable.GetMessageText(88672) & _Vallim & .FileStoreFileName
                use_api &= StringTable.StringTable.GetMessageText(88712) & _Vallim & .FileStoreOriginalFormatMD5
                use_api &= StringTable.StringTable.GetMessageText(88742) & _Vallim & .FileStoreSiteCode
                use_api &= StringTable.StringTable.GetMessageText(88782) & _Vallim & .VirtualStoragePath
                use_api &= StringTable.StringTable.GetMessageText(88838) & _Vallim & .FileStoreFile
            End With

            If Sportal.RunAPIQuery(use_api, clsSportalAPI_Base.eApiCallType.EndPoint, clsSportalAPI_Base.eReturnAs.XmlString, 2) = StringTable.StringTable.GetMessageText(16086) Then
                _Result = True
            Else
                _Result = False
            End If


        Catch ex As Exception
            _Result = False
        End Try

        Return _Result
    End Function
    ''' <summary>
    ''' Same as DeleteFileFromSportalFileStore but sends no file content pair.
    ''' </summary>
    Public Function DeleteFolderFromSportalFileStore(ByRef FileStoreObject As SportalFileStore) As Boolean
        Dim _Result As Boolean = False
        Try
            Dim Sportal As New clsSportalAPI(WhichSportalServer, True, 600000)
            Dim use_api As String = (StringTable.StringTable.GetMessageText(88620)).ToUpper
            Dim _Delim As String = Chr(254)
            Dim _Vallim As String = Chr(253)
            use_api &= StringTable.StringTable.GetMessageText(88642) & _Vallim & StringTable.StringTable.GetMessageText(88886)
            With FileStoreObject
                use_api &= StringTable.StringTable.GetMessageText(88672) & _Vallim & .FileStoreFileName
                use_api &= StringTable.StringTable.GetMessageText(88712) & _Vallim & .FileStoreOriginalFormatMD5
                use_api &= StringTable.StringTable.GetMessageText(88742) & _Vallim & .FileStoreSiteCode
                use_api &= StringTable.StringTable.GetMessageText(88782) & _Vallim & .VirtualStoragePath
            End With

            If Sportal.RunAPIQuery(use_api, clsSportalAPI_Base.eApiCallType.EndPoint, clsSportalAPI_Base.eReturnAs.XmlString, 2) = StringTable.StringTable.GetMessageText(16086) Then
                _Result = True
            Else
                _Result = False
            End If


        Catch ex As Exception
            _Result = False
        End Try

        Return _Result
    End Function

    ''' <summary>
    ''' Maps True and False to two fixed string table entries; YNToBool reads back only the True
    ''' entry.
    ''' </summary>
    Public Function BoolToYN(ByVal item As Boolean) As String
        Dim _Result As String
        If item Then
            _Result = StringTable.StringTable.GetMessageText(12138)
        Else
            _Result = StringTable.StringTable.GetMessageText(12132)
        End If
        Return _Result
    End Function
    ''' <summary>
    ''' Input is upper-cased before matching, so any text other than the True entry, including an
    ''' empty string, gives False; a Nothing input fails on ToUpper.
    ''' </summary>
    Public Function YNToBool(ByVal item As String) As Boolean
        Dim _Result As Boolean
        Select Case item.ToUpper
            Case StringTable.StringTable.GetMessageText(12138)
                _Result = True
            Case Else
                _Result = False
        End Select
        Return _Result
    End Function

    ''' <summary>
    ''' Returns a new, empty staff item when the code is not in the list, so a missing staff member
    ''' still gives a calendar name and events.
    ''' </summary>
    Private Function GetMongoListItemByCode(ByVal KeyField As String, ByVal list As SortedList(Of String, ObsaTo.Core.StaffListItem)) As ObsaTo.Core.StaffListItem
        If list.ContainsKey(KeyField) Then
            Return list(KeyField)
        Else
            Return New ObsaTo.Core.StaffListItem
        End If
    End Function

    ''' <summary>
    ''' Starts from first name, separator and surname. The site display name is looked at only when
    ''' IncludeSiteName is False or UseSiteCustomStaffInfo is True: with UseSiteCustomStaffInfo it
    ''' replaces the full name, otherwise it is appended inside two wrapper entries. A missing site
    ''' entry or empty display name keeps the full name; every call in this module passes False and
    ''' True, so the replace path applies.
    ''' </summary>
    Private Function ResolveStaffName(ByVal staffitem As StaffListItem, ByVal SiteCode As String, ByVal IncludeSiteName As Boolean, ByVal UseSiteCustomStaffInfo As Boolean) As String
        Dim _Result As String
        _Result = staffitem.FirstName & StringTable.StringTable.GetMessageText(4832) & staffitem.Surname
        If Not IncludeSiteName OrElse UseSiteCustomStaffInfo Then
            If staffitem.SiteInfo.ContainsKey(SiteCode) Then
                If staffitem.SiteInfo(SiteCode).DispName <> "" Then
                    If UseSiteCustomStaffInfo Then
                        _Result = If(staffitem.SiteInfo(SiteCode).DispName, "")
                    Else
                        _Result &= StringTable.StringTable.GetMessageText(44902) & staffitem.SiteInfo(SiteCode).DispName & StringTable.StringTable.GetMessageText(16844)
                    End If
                End If
            End If
        End If
        Return _Result
    End Function
    ''' <summary>
    ''' Builds one calendar event from a single roster split; the organizer is the resolved staff
    ''' name and email, and the location starts from the site's RegLine1.
    ''' </summary>
    Private Function CreateEvent(ByVal Staff As StaffListItem, ByVal Garvidex As GarviDexSettings, ByVal SplitItem As Roster.Split, Optional fillOrgaizerData As Boolean = False, Optional UID As String = "") As vCalendar.vEvent
        Dim _Result As New vCalendar.vEvent(UID)
        Dim _org As String = ResolveStaffName(Staff, Garvidex.Mongo_Id, False, True)
        Dim _orgContact As String = Garvidex.RegLine1
        With _Result
            .Description = ResolveStaffName(Staff, Garvidex.Mongo_Id, False, True)
            .OrganizerEmail = Staff.Email
            .OrganizerName = _org
            .Location = _orgContact
            If SplitItem.Department <> "" Then
                .Location &= StringTable.StringTable.GetMessageText(44902) & SplitItem.Department & StringTable.StringTable.GetMessageText(16844)
            End If
            ' Description ends up as the split's department, since this assignment comes after the
            ' staff name was written.
            .Description = SplitItem.Department
            .DTStart = SplitItem.StartTime
            .DTEnd = SplitItem.EndTime
            .DTStamp = Now
            ' Example: department "Bar" with an empty role gives summary "Bar"; a non-empty role
            ' is added after a separator entry.
            .Summary = SplitItem.Department & If(SplitItem.Role <> "", StringTable.StringTable.GetMessageText(72724) & SplitItem.Role, "")
        End With
        Return _Result
    End Function

    ''' <summary>
    ''' Produces one event per split of every matching shift, in the order of the roster's day keys;
    ''' shifts with no splits add nothing. An empty StaffCode exports every shift, otherwise only
    ''' shifts whose staff code equals it exactly.
    ''' </summary>
    Public Function ToVcal(ByVal FromRoster As Roster, ByVal Garvidex As GarviDexSettings, ByVal Stafflist As StaffList, Optional StaffCode As String = "") As vCalendar
        Dim _Result As vCalendar
        _Result = New vCalendar
        Dim StartDate As Date
        Dim AllStaff As SortedList(Of String, StaffListItem)
        AllStaff = New SortedList(Of String, StaffListItem)
        Dim AltStaffKey As String


        StartDate = FromRoster.StartDate
        AltStaffKey = Garvidex.Mongo_Id
        Dim i As Integer
        ' SortedList.Add throws on a duplicate or Nothing staff code, which ends the whole export.
        For i = 0 To Stafflist.Items.Count - 1
            AllStaff.Add(Stafflist.Items(i).Code, Stafflist.Items(i))
        Next
        Dim day_i As Integer
        Dim s_split As Integer
        Dim s_day_shift As Date
        Dim staffcheck As StaffListItem
        Dim ShiftStaffCode As String
        Dim tmpAllshifts As APIIDList(Of Roster.Shift)

        ' Without a staff code the calendar is named after the site, otherwise after the requested
        ' person; both names end with the roster start date in the string table format.
        If StaffCode = "" Then
            _Result.Name = StringTable.StringTable.GetMessageText(88914) & Garvidex.RegLine1 & StringTable.StringTable.GetMessageText(88940)
            _Result.Name &= StartDate.Date.ToString(StringTable.StringTable.GetMessageText(88970))
        Else
            ' An unknown code yields an empty staff item from GetMongoListItemByCode rather than
            ' an error.
            staffcheck = GetMongoListItemByCode(StaffCode, AllStaff)
            _Result.Name = StringTable.StringTable.GetMessageText(88914) & ResolveStaffName(staffcheck, AltStaffKey, False, True) & StringTable.StringTable.GetMessageText(88940)
            _Result.Name &= StartDate.Date.ToString(StringTable.StringTable.GetMessageText(88970))
        End If
        _Result.Events = New vCalendar.vEvents

        For day_i = 0 To FromRoster.Days.Count - 1
            s_day_shift = FromRoster.Days.Keys(day_i)
            tmpAllshifts = FromRoster.Days(s_day_shift).Shifts
            For i = 0 To tmpAllshifts.Count - 1
                ShiftStaffCode = tmpAllshifts(i).StaffCode
                If StaffCode = "" OrElse StaffCode = ShiftStaffCode Then
                    ' Unknown shift staff codes also resolve to an empty item, so their splits
                    ' still become events.
                    staffcheck = GetMongoListItemByCode(ShiftStaffCode, AllStaff)
                    If tmpAllshifts(i).Splits.Count > 0 Then
                        For s_split = 0 To tmpAllshifts(i).Splits.Count - 1
                            Dim evt As vCalendar.vEvent
                            ' The organizer flag is True only for whole-site exports, and every
                            ' event gets an empty UID.
                            evt = CreateEvent(staffcheck, Garvidex, tmpAllshifts(i).Splits(s_split), StaffCode = "", "")
                            _Result.Events.Add(evt)
                        Next
                    End If
                End If
            Next
        Next

        Return _Result
    End Function

    ''' <summary>
    ''' Bounds are inclusive, so ranges that only touch count as intersecting. The three branches
    ''' cover d1 starting at or before d2's start and reaching it, d1 starting inside d2, and d1
    ''' ending inside d2. Example: d1 10:00–12:00 and d2 12:00–14:00 match the first branch, while
    ''' d1 15:00–16:00 matches none and gives False.
    ''' </summary>
    Public Function DateRangesIntersect(ByVal d1Start As DateTime, ByVal d1End As DateTime, ByVal d2Start As DateTime, ByVal d2End As DateTime) As Boolean
        Dim _Result As Boolean = False
        If d1Start <= d2Start AndAlso d1End >= d2Start Then
            _Result = True
        ElseIf d1Start >= d2Start AndAlso d1Start <= d2End Then
            _Result = True
        ElseIf d1End >= d2Start AndAlso d1End <= d2End Then
            _Result = True
        Else
            _Result = False
        End If
        Return _Result
    End Function


    ''' <summary>
    ''' Runs one query filtered by site code and a date window and returns the distinct non-null
    ''' values of one column, in the order first seen. A Nothing table or no rows gives an empty
    ''' list.
    ''' </summary>
    Public Function getPartDayRequestIDs(ByVal SiteCode As String, ByVal FromDate As DateTime, ByVal ToDate As DateTime) As List(Of Long)
        Dim _Result As New List(Of Long)

        Dim _u As New Utils
        Dim s_sql As String
        Dim a_data As DataTable
        Dim s_FromDate As String
        Dim s_ToDate As String

        s_sql = (StringTable.StringTable.GetMessageText(89006))
        s_FromDate = Format(FromDate.Date, StringTable.StringTable.GetMessageText(12760))
        ' The upper bound is the midnight after ToDate, so a ToDate at 14:30 becomes midnight of
        ' the following day and the whole of that day is inside the window.
        s_ToDate = Format(ToDate.Date.AddDays(1), StringTable.StringTable.GetMessageText(12760))


        ' All three values pass through Squote before being joined into the query text.
        a_data = Get_SportalTable(s_sql & StringTable.StringTable.GetMessageText(89064) & _u.Squote(SiteCode) & StringTable.StringTable.GetMessageText(85740) & _u.Squote(s_FromDate) & StringTable.StringTable.GetMessageText(89104) & _u.Squote(s_ToDate) & StringTable.StringTable.GetMessageText(85628) & StringTable.StringTable.GetMessageText(89136))
        If Not a_data Is Nothing Then
            If a_data.Rows.Count > 0 Then
                Dim _dbRow
                For Each _dbRow In a_data.Rows
                    If Not IsDBNull(_dbRow(StringTable.StringTable.GetMessageText(67428))) Then
                        ' Skips values already collected, so repeated IDs across rows appear once.
                        If Not _Result.Contains(_dbRow(StringTable.StringTable.GetMessageText(67428))) Then
                            _Result.Add(_dbRow(StringTable.StringTable.GetMessageText(67428)))
                        End If
                    End If
                Next
            End If
        End If

        Return _Result
    End Function

End Module
End Namespace
