' Collects pending notes from the Sportal database, resolves each note to a set of device tokens,
' and sends them through a Firebase-backed push service; it also saves new notes for later
' sending. SendPendingNotifications first calls LoadSiteRecipients to build a SponsorID-SiteCode
' lookup of phone numbers. It then runs a query for today's notes and picks a token source for
' each row by its send type, using either that lookup or one of the GetDistinctTokens helpers.
' Rows that share a sponsor and note id are merged into one clSendNote, so each note is sent once.
' After a successful send an update statement runs, and tokens the service rejects are passed to a
' further statement.
Namespace NotificationSync
Module PushNotificationSender
    ''' <summary>
    ''' Created once for the module and shared by SendPendingNotifications and SendTestNotification.
    ''' </summary>
    Dim PushService As WelroDex.PushNotifications.IPushNotificationService = New WelroDex.PushNotifications.clsPushNotificationsFirebaseV1

    ''' <summary>
    ''' The numeric values matter: SaveNotificationUpdate writes CInt(SendTo) as the group type for
    ''' Groups and Sites, so they must match what the stored rows expect.
    ''' </summary>
    Public Enum RecipientScope
        All = 0
        Groups = 1
        Sites = 2
    End Enum

    ''' <summary>
    ''' Returns an empty string instead of throwing when serialisation fails. Its only use here is
    ''' building a progress message, so a failure there cannot stop a send.
    ''' </summary>
    Private Function ToJsonText(ByVal a As Object) As String
        Dim f As String = ""
        Try
            f = WelroDex.JSONUtils.JSON_Serialise(a)
        Catch e As Exception
            Return ""
        End Try
        Return f
    End Function

    ''' <summary>
    ''' Maps "SponsorID-SiteCode" to the distinct phone numbers registered for that site. The first
    ''' query finds active sponsors that have opted in, and the second joins sites to phone numbers
    ''' for those sponsors only. When no sponsor qualifies, the second query is skipped rather than
    ''' run with an empty IN list, and an empty lookup is returned.
    ''' </summary>
    Public Function LoadSiteRecipients() _
    As SortedList(Of String, List(Of String))
        Dim u As New WelroDex.Utils
        Dim res As New SortedList(Of String, List(Of String))
        Dim tenants As New List(Of String)

        Dim dt As DataTable = WelroDex.modSportal.Get_SportalTable("SELECT * FROM IsSponsorACTIVE WHERE SponsorID IN (" &
        "  SELECT DISTINCT SponsorID " &
        "  FROM IsOptInBridaToMobileAPP WHERE OptInBridaToMobileAPPValue = 1)")

        For Each r In dt.Rows
            ' The sponsor value is read through a late-bound property get whose name comes from
            ' the string table, so changing that entry changes which member is read.
            Dim spons As String = CallByName(u.DBValue(r.Item("SponsorID")), StringTable.StringTable.GetMessageText(25192), CallType.Get)
            ' Each sponsor is kept once, so the IN list built below has no repeats.
            If Not tenants.Contains(spons) Then
                tenants.Add(spons)
            End If
        Next


        If tenants.Count > 0 Then
            ' MakeSel's output is placed directly inside IN ( ... ), so it must already be a
            ' valid, quoted value list.
            Dim s As String = u.MakeSel(tenants)
            Dim dt2 As DataTable = WelroDex.modSportal.Get_SportalTable(
            "SELECT " &
            "IsSITEForAPP.SponsorID, IsSITEForAPP.SiteCode, IsPhoneCellNumMobileApp.SiteCodeID, " &
            "IsPhoneCellNumMobileApp.PhoneCellNum " &
            "FROM IsSITEForAPP JOIN IsPhoneCellNumMobileApp ON IsSITEForAPP.SiteCodeID = IsPhoneCellNumMobileApp.SiteCodeID " &
            "WHERE (IsSITEForAPP.SponsorID IN (" & s & "))")
            For Each r In dt2.Rows
                'Build / Update cache by SponsorID-SiteCode and Phone Number
                Dim sitecode As String = u.DBValue(r.Item("SiteCode"))
                Dim sponsID As String = u.DBValue(r.Item("SponsorID"))
                Dim phoneNum As String = u.DBValue(r.Item("PhoneCellNum"))
                ' Example: SponsorID "12" and SiteCode "A1" give "12-A1". SendPendingNotifications
                ' builds the same key shape for send type 2, so the two formats must stay in step.
                Dim key As String = sponsID & "-" & sitecode
                If Not res.ContainsKey(key) Then
                    res.Add(key, New List(Of String))
                End If
                ' A phone linked to the same site more than once is stored only once.
                If Not res(key).Contains(phoneNum) Then
                    res(key).Add(phoneNum)
                End If
            Next
        End If
        Return res
    End Function


    ''' <summary>
    ''' Returns False only when the pending-notes query gives Nothing or no rows. Failures on single
    ''' rows are caught and recorded in ErrMsg, which each later message overwrites, so it holds
    ''' only the last status.
    ''' </summary>
    Public Function SendPendingNotifications(ByVal SiteCodeID As String,
                           Optional ByVal SPID As String = "",
                          Optional ByVal SCID As String = "",
                          Optional ByRef ErrMsg As String = "") _
    As Boolean 'Send the pending notes to the registered mobile devices of their recipients
        Dim u As New WelroDex.Utils
        Dim SitenoteNotices As SortedList(Of String, WelroDex.PushNotifications.clPushNotifications.clSendNote) _
            = New SortedList(Of String, WelroDex.PushNotifications.clPushNotifications.clSendNote)
        ' Loaded at the start of every call, so the site lookup reflects the database at that
        ' moment.
        Dim svcPhones As SortedList(Of String, List(Of String)) = LoadSiteRecipients()

        Dim sql As String = StringTable.StringTable.GetMessageText(102676)
        sql = sql & StringTable.StringTable.GetMessageText(103988)
        ' Today's date is taken in UTC, matching SaveNotificationUpdate, which stores the delay as
        ' a UTC date.
        Dim dtToday As Date = Now.ToUniversalTime.Date
        sql = sql & StringTable.StringTable.GetMessageText(104614)
        sql = sql & StringTable.StringTable.GetMessageText(104686) & u.Squote(Format(dtToday, StringTable.StringTable.GetMessageText(12760)))
        ' The SPID filter is added only when SPID is given, and SCID only inside that branch, so
        ' an SCID passed without an SPID is ignored. Both values are escaped and quoted before
        ' they are appended.
        If SPID <> "" Then
            sql = sql & StringTable.StringTable.GetMessageText(104768) & u.Squote(u.EscapeSql(SPID))
            If SCID <> "" Then
                sql = sql & StringTable.StringTable.GetMessageText(104810) & u.Squote(u.EscapeSql(SCID))
            End If
        End If
        sql = sql & StringTable.StringTable.GetMessageText(104864)
        sql = sql & StringTable.StringTable.GetMessageText(105352)

        Dim srvcRec As DataTable = WelroDex.modSportal.Get_SportalTable(sql)

        ' A null table and an empty table both lead to the False branch below.
        If Not srvcRec Is Nothing AndAlso srvcRec.Rows.Count > 0 Then
            For Each r In srvcRec.Rows
                ' Each row has its own Try, so a row that fails a conversion (for example CStr on
                ' a DBNull title) is skipped while the others continue.
                Try
                    Dim title As String = CStr(r.Item(StringTable.StringTable.GetMessageText(100962)))
                    Dim body As String = CStr(r.Item(StringTable.StringTable.GetMessageText(100976)))
                    Dim sendType As Integer = CInt(r.Item(StringTable.StringTable.GetMessageText(101422)))
                    Dim SponsorID As String = CStr(r.Item("SponsorID"))
                    Dim SitenoteId As String = CStr(r.Item(StringTable.StringTable.GetMessageText(105474)))
                    Dim SiteCode As String = CStr(u.DBValue(r.Item(StringTable.StringTable.GetMessageText(101456))))
                    Dim PhoneList As New List(Of String)

                    ' Type 0 uses every token for the sponsor. Type 1 uses the REST-backed
                    ' filtered query with the site code. Type 2 uses the LoadSiteRecipients
                    ' lookup, and falls back to a per-site query only when the site code contains
                    ' a marker text from the string table. Any other value leaves PhoneList empty,
                    ' so the row is skipped.
                    Select Case sendType
                        Case 0
                            PhoneList = GetDistinctTokensByGroup(SponsorID)
                        Case 1
                            PhoneList = GetDistinctTokensRestFiltered(SponsorID, SiteCode)
                        Case 2
                            Dim sKey As String = SponsorID & "-" & SiteCode
                            ' Example: sponsor "12" and site "A1" find key "12-A1", and that
                            ' stored phone list is used as is.
                            If svcPhones.ContainsKey(sKey) Then
                                PhoneList = svcPhones.Item(sKey)
                            ElseIf SiteCode.Contains(StringTable.StringTable.GetMessageText(105506)) Then
                                PhoneList = GetDistinctTokensBySite(SiteCode)
                            Else
                                PhoneList = New List(Of String)
                            End If
                    End Select

                    ' Rows with no recipients never create a note entry.
                    If PhoneList.Count > 0 Then
                        ' The key combines the sponsor and the note id, so several rows for one
                        ' note merge into a single entry and a single send.
                        Dim Key As String = r.Item("SponsorID") + "-" + r.Item(StringTable.StringTable.GetMessageText(105474))
                        If Not SitenoteNotices.ContainsKey(Key) Then
                            SitenoteNotices.Add(
                                Key,
                                New WelroDex.PushNotifications.clPushNotifications.clSendNote
                            )
                        End If

                        Dim ThisNote As String = ToJsonText(PhoneList)
                        ' Records the recipient list as JSON for diagnosis. Later messages replace
                        ' it.
                        ErrMsg = StringTable.StringTable.GetMessageText(105512) & ThisNote

                        Dim d As WelroDex.PushNotifications.clPushNotifications.clSendNote = SitenoteNotices(Key)
                        ' Only new devices are added. For example, rows giving [a,b] and then
                        ' [b,c] produce [a,b,c].
                        For idx As Integer = 0 To PhoneList.Count - 1
                            If Not d.DeviceList.Contains(PhoneList(idx)) Then
                                d.DeviceList.Add(PhoneList(idx))
                            End If
                        Next
                        ' These fields are overwritten for each merged row, so the last row read
                        ' for a key sets the title, body and ids.
                        d.Title = title
                        d.Body = body
                        d.SiteCode = SponsorID
                        d.SitenoteId = SitenoteId
                        d = Nothing
                    End If
                Catch exn As Exception
                    ErrMsg = exn.Message
                End Try
            Next

            'Now send them all
            For Each noteKey As String In SitenoteNotices.Keys
                Dim noteData As Object = Nothing
                ' Created fresh for each note. The push service fills it with the tokens it
                ' rejects.
                Dim badTokens As New List(Of String)
                Dim note As WelroDex.PushNotifications.clPushNotifications.clSendNote = SitenoteNotices(noteKey)

                If note.DeviceList.Count > 0 Then
                    Dim SendErr As String = ""

                    Dim data As WelroDex.PushNotifications.PushNotificationData
                    data = New WelroDex.PushNotifications.PushNotificationData
                    data.deviceFirebaseTokens = note.DeviceList.ToArray
                    data.title = note.Title
                    data.body = note.Body
                    data.data = CStr(noteData)

                    ' The update statement runs only after a successful send. Bad tokens are
                    ' handled below in either case.
                    If (Not PushService.SendPushNotifications(SendErr, badTokens, data)) Then
                        ErrMsg = "Error sending push notification: " & SendErr
                    Else
                        Dim upd As String = StringTable.StringTable.GetMessageText(105546)
                        ' Both local time and UTC time are written, each formatted with the same
                        ' string-table pattern.
                        upd = upd & StringTable.StringTable.GetMessageText(105672) & u.Squote(Format(Now, StringTable.StringTable.GetMessageText(34360)))
                        upd = upd & StringTable.StringTable.GetMessageText(105708) & u.Squote(Format(Now.ToUniversalTime, StringTable.StringTable.GetMessageText(34360)))
                        upd = upd & StringTable.StringTable.GetMessageText(63856) & u.Squote(u.EscapeSql(note.SiteCode))
                        upd = upd & StringTable.StringTable.GetMessageText(105746) & u.Squote(u.EscapeSql(note.SitenoteId))
                        WelroDex.modSportal.Run_SportalSqlCmd(upd)
                        ErrMsg = StringTable.StringTable.GetMessageText(105794) & upd
                    End If

                    ' Reached after failed sends too, so any tokens reported by the service are
                    ' still acted on.
                    If badTokens.Count > 0 Then
                        Dim sel As String = u.MakeSel(badTokens)
                        ' The guard stops a statement from being run with an empty selection.
                        If sel <> "" Then
                            WelroDex.modSportal.Run_SportalSqlCmd(StringTable.StringTable.GetMessageText(105866) & StringTable.StringTable.GetMessageText(106004) & sel)
                        End If
                    End If
                End If
            Next

            ' True once the pending query returned rows, even if some sends or rows failed.
            SendPendingNotifications = True
        Else
            ErrMsg = StringTable.StringTable.GetMessageText(106046) & sql
            SendPendingNotifications = False
        End If
    End Function

    ''' <summary>
    ''' Sends one fixed-title message to a single token and returns the service's result, with its
    ''' error text in ErrorMessage. Bad tokens the service reports go into a local list that the
    ''' caller never sees.
    ''' </summary>
    Public Function SendTestNotification(DeviceToken As String,
                               ByRef ErrorMessage As String) _
    As Boolean
        Dim dl As New List(Of String)
        Dim data As New WelroDex.PushNotifications.PushNotificationData
        data.deviceFirebaseTokens = (New String() {DeviceToken}).ToArray()
        data.title = "AppVersionIssue"
        data.body = String.Format("Version check on {0:F}", Now.ToString(StringTable.StringTable.GetMessageText(106204)))
        data.data = Nothing

        Return (PushService.SendPushNotifications(ErrorMessage, dl, data))
    End Function

    ''' <summary>
    ''' Substitutes the escaped SponsorID (Nothing becomes empty) into a query from the string table
    ''' and returns the distinct non-empty tokens. A null table or a table with no rows gives an
    ''' empty list.
    ''' </summary>
    Public Function GetDistinctTokensBySite(ByVal SponsorID As String) As List(Of String)
        Dim res As New List(Of String)
        Dim u As New WelroDex.Utils

        Dim dt As DataTable = WelroDex.modSportal.Get_SportalTable(StringTable.StringTable.GetMessageText(106246).Replace("@SponsorID", u.EscapeSql(If(SponsorID, ""))))

        If Not (dt Is Nothing) Then
            If dt.Rows.Count > 0 Then
                For Each r In dt.Rows
                    ' The empty check reads the "DeviceToken" column, while the value added comes
                    ' from a column named in the string table. Both must exist in the query's
                    ' result.
                    If u.DBValue(r.Item("DeviceToken")) <> "" AndAlso Not res.Contains(CStr(r.Item(StringTable.StringTable.GetMessageText(101270)))) Then
                        res.Add(CStr(r.Item(StringTable.StringTable.GetMessageText(101270))))
                    End If
                Next
            End If
        End If
        Return res
    End Function


    ''' <summary>
    ''' Same pattern as GetDistinctTokensBySite with a different query text. Send type 0 in
    ''' SendPendingNotifications uses it.
    ''' </summary>
    Public Function GetDistinctTokensByGroup(ByVal SponsorID As String) _
    As List(Of String)
        Dim res As New List(Of String)
        Dim u As New WelroDex.Utils

        Dim dt As DataTable = WelroDex.modSportal.Get_SportalTable(StringTable.StringTable.GetMessageText(107340).Replace("@SponsorID", u.EscapeSql(If(SponsorID, ""))))

        If Not (dt Is Nothing) Then
            If dt.Rows.Count > 0 Then
                For Each r In dt.Rows
                    If u.DBValue(r.Item("DeviceToken")) <> "" AndAlso Not res.Contains(CStr(r.Item(StringTable.StringTable.GetMessageText(101270)))) Then
                        res.Add(CStr(r.Item(StringTable.StringTable.GetMessageText(101270))))
                    End If
                Next
            End If
        End If
        Return res
    End Function

    Public Function GetDistinctTokensRestFiltered(ByVal SponsorID As String, ByVal PhoneCellNum As String) _
    As List(Of String)
        Dim res As New List(Of String)
        Dim u As New WelroDex.Utils

        Dim dt As DataTable = WelroDex.SportalRestAPI.restModSportal.Get_SportalTable(StringTable.StringTable.GetMessageText(109400).Replace("@SponsorID", u.EscapeSql(If(SponsorID, ""))).Replace("@PhoneCellNum", u.EscapeSql(If(PhoneCellNum, ""))))

        If Not (dt Is Nothing) Then
            If dt.Rows.Count > 0 Then
                For Each r In dt.Rows
                    If u.DBValue(r.Item("DeviceToken")) <> "" AndAlso Not res.Contains(CStr(r.Item(StringTable.StringTable.GetMessageText(101270)))) Then
                        res.Add(CStr(r.Item(StringTable.StringTable.GetMessageText(101270))))
                    End If
                Next
            End If
        End If
        Return res
    End Function

    Public Function GetDistinctTokensForSiteCode(ByVal SponsorID As String, ByVal SiteCode As String) _
    As List(Of String)
        Dim res As New List(Of String)
        Dim u As New WelroDex.Utils

        Dim dt As DataTable = WelroDex.SportalRestAPI.restModSportal.Get_SportalTable((StringTable.StringTable.GetMessageText(112006) & " AND SiteCode = " &
                                                                                                          u.Squote(u.EscapeSql(SiteCode)) & StringTable.StringTable.GetMessageText(114056)).Replace("@SponsorID", u.EscapeSql(If(SponsorID, ""))))

        If Not (dt Is Nothing) Then
            If dt.Rows.Count > 0 Then
                For Each r In dt.Rows
                    If u.DBValue(r.Item("DeviceToken")) <> "" AndAlso Not res.Contains(CStr(r.Item(StringTable.StringTable.GetMessageText(101270)))) Then
                        res.Add(CStr(r.Item(StringTable.StringTable.GetMessageText(101270))))
                    End If
                Next
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Fills a clPushNotifications from the arguments and attaches one or more recipient group
    ''' entries. It then either saves the note through Update or hands it straight to
    ''' DoNotificationWork.
    ''' </summary>
    Public Function SaveNotificationUpdate(ByVal SponsorID As String, ByVal UserID As String, ByVal WhenDelayed As Date, ByVal WhenExpires As Date,
                               ByVal Title As String, ByVal Message As String, ByVal SendTo As RecipientScope, ByVal SndList As List(Of String),
                               ByVal Action As WelroDex.PushNotifications.UpdateActions,
                               Optional ByVal SendNow As Boolean = False) _
    As Boolean
        'Save a note for the phones whose mobile apps can act on it
        Dim pn As New WelroDex.PushNotifications.clPushNotifications

        Dim pin As String = SponsorID
        Dim SiteCodeNoteId As String = pn.MakeSiteId
        Dim SendToWhomType As String = CStr(0)
        Dim SendToWhoString As String = pin
        Dim ret As Boolean

        With pn
            .Action = Action
            .Body = Message
            .Title = Title
            .SiteCode = pin
            .SiteCodeNoteId = SiteCodeNoteId
            .WhenCreated = Now
            .WhoCreated = UserID
            .SendTo = New List(Of WelroDex.PushNotifications.clSendToGroups)
            ' The delay is stored as a UTC date only. Expiry is moved to the start of the next
            ' day, so a note expiring at 15:00 on day D stays valid until midnight ending D.
            .DelayUntil_UTC = WhenDelayed.ToUniversalTime.Date
            .ExpiresOn = WhenExpires.Date.AddDays(1)

            ' All adds one group entry of type "0" holding the sponsor. Groups and Sites add one
            ' entry per SndList item, with type "1" or "2". SndList is read only in that branch.
            Select Case SendTo
                Case RecipientScope.All
                    SendToWhomType = CStr(0)
                    SendToWhoString = pin
                    Dim g As New WelroDex.PushNotifications.clSendToGroups
                    g.PushNotificationsID = SiteCodeNoteId
                    g.SendToGroupString = SendToWhoString
                    g.SendToGroupType = SendToWhomType
                    g.SiteCode = pin
                    g.SiteCodeNoteId = SiteCodeNoteId
                    .SendTo.Add(g)
                Case RecipientScope.Groups, RecipientScope.Sites
                    For n As Integer = 0 To SndList.Count - 1
                        Dim groupname As String = SndList.Item(n)
                        Dim grp As New WelroDex.PushNotifications.clSendToGroups
                        grp.PushNotificationsID = SiteCodeNoteId
                        grp.SendToGroupString = groupname
                        With grp
                            .SendToGroupType = CInt(SendTo).ToString
                            .SiteCode = pin
                            .SiteCodeNoteId = SiteCodeNoteId
                        End With
                        .SendTo.Add(grp)
                    Next
            End Select
        End With

        ret = False
        ' Without SendNow, the note is saved and Update's result is returned. With SendNow, it
        ' goes to DoNotificationWork instead, and True is returned without checking the outcome.
        If Not SendNow Then
            ret = pn.Update(RemoteRequests.RequestHelper.GetCurrentValue())
        Else
            ret = True 'assume it worked
            'Do the notifications
            WelroDex.modSportal.DoNotificationWork(pn)
        End If

        Return ret

    End Function
End Module
End Namespace
