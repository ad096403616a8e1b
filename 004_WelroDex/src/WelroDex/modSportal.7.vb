' Sends email notices when a roster changes. Both routines first call GetRosterDiff, which gets
' the old and new rosters plus uninitialised publish flags and a From/To range; the filters then
' read whatever that call leaves in them (False and DateTime.MinValue if untouched). The
' multi-roster routine mails each changed staff member a personal report built by MailRoster, and
' logs the message with ExecuteSql when the site uses the portal. The single-roster routine fills
' one HTML template with a summary of the changes and sends it to the configured address list.
' Every outgoing mail goes through SendEmailsViaSportal.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Module modSportal

    ''' <summary>
    ''' Sends one email per changed staff code. A staff member is skipped when no entry is found for
    ''' them or their address fails validation.
    ''' </summary>
    Private Sub SendRosterChangeEmails_MultiRosters(oOldRoster As clRoster, oNewRoster As clRoster, oOldRoster1_0 As SolriNia.Core.Roster, oNewRoster1_0 As SolriNia.Core.Roster, oOldRoster2_0 As ObsaTo.Core.Roster, oNewRoster2_0 As ObsaTo.Core.Roster, oStaffDetailsOnServer As clStaff, StaffList As ObsaTo.Core.StaffList, fromServer As Boolean)
        Dim oNames As clStaff
        Dim iStaffChanges As SortedList(Of String, String)

        Dim iCode As String
        Dim iShowRecordsWith_Publish_On As Boolean
        Dim iShowRecordsWith_Start_From As Boolean
        Dim iShowRecordsWith_Publish_Off As Boolean
        Dim UsePortalPublish As Boolean
        Dim iFrom, iTo As DateTime
        Dim iStaffRoster_New As SortedList(Of String, List(Of clRoster.clRow))

        Dim I, J, L As Integer
        Dim iStaffName As String
        Dim iStaffCode As String
        Dim iUserName As String
        Dim iUserCode As String
        Dim iToEmail As String
        Dim iSubject As String
        Dim iMessage As String
        Dim iMessageHTML As String
        Dim iReportFile As String
        Dim iStaffDetailsIndex As Integer
        Dim oEntry As clStaff.Entry

#Region "Filters"

        ' Both version-2 rosters are required, because the new one is grouped by staff and mailed
        ' from below.
        If oOldRoster2_0 Is Nothing Then Exit Sub
        If oNewRoster2_0 Is Nothing Then Exit Sub

        iUserName = ResolveFullSiteName(_comodFiles.GarviDex, modSession.Username)
        iUserCode = modSession.Username
        oNames = ConvertStaffListForPrinting(StaffList)

        iStaffChanges = GetRosterDiff(oOldRoster, oNewRoster, oOldRoster1_0, oNewRoster1_0, oOldRoster2_0, oNewRoster2_0, oStaffDetailsOnServer, StaffList, fromServer, iShowRecordsWith_Publish_On, iShowRecordsWith_Start_From, iShowRecordsWith_Publish_Off, UsePortalPublish, iFrom, iTo)

        ' Only the date parts are compared, so a period ending today still sends, while one that
        ' ended yesterday does not.
        If iTo.Date < GetNow().Date Then Exit Sub
        If modSession.DisableChangesToDataOnServer Then Exit Sub
        ' Individual mails go out only when the global Publish setting is exactly 0.
        If _comodFiles.GlobalSettings.Roster.Publish <> 0 Then Exit Sub
        ' Two flag combinations pass: both publish-off and publish-on together, or portal publish
        ' together with start-from.
        If Not ((iShowRecordsWith_Publish_Off AndAlso iShowRecordsWith_Publish_On) OrElse (UsePortalPublish AndAlso iShowRecordsWith_Start_From)) Then Exit Sub

#End Region

        ' The grouping maps each staff code to that person's rows in the new roster, and
        ' MailRoster receives that list.
        iStaffRoster_New = Global.RosterComparisons.RosterComparison.GroupRowsByStaffV2_1(oNewRoster2_0)

        ' A staff member in the diff but absent from the new roster gets a list of 14 Nothing
        ' entries for a fortnightly roster, or 7 otherwise (0 To 13 and 0 To 6 are inclusive). The
        ' lookup by staff code in the send loop then always finds a key.
        For I = 0 To CountSortedItems(iStaffChanges) - 1
            iCode = iStaffChanges.Keys(I)
            If Not iStaffRoster_New.ContainsKey(iCode) Then
                iStaffRoster_New.Add(iCode, New List(Of clRoster.clRow))

                For L = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                    iStaffRoster_New(iCode).Add(Nothing)
                Next
            End If
        Next

        For J = 0 To iStaffChanges.Count - 1
            iStaffDetailsIndex = -1
            iStaffCode = iStaffChanges.Keys(J)
            ' FindStaffIndex returns -1 for an unknown code. An empty Entry then stands in, and
            ' the address derived from it is checked next.
            iStaffDetailsIndex = FindStaffIndex(oNames, iStaffCode, True)

            oEntry = New clStaff.Entry
            If iStaffDetailsIndex <> -1 Then
                oEntry = oNames(iStaffDetailsIndex)
            End If

            iToEmail = ConvertStaffEntry(oEntry)

            ' The address must be non-empty and pass IsValidEmailAddress. Otherwise nothing is
            ' sent or logged for this staff member.
            If iToEmail <> "" AndAlso IsValidEmailAddress(iToEmail, False) Then
                ' The sender's site name is HTML-encoded and then trimmed before MailRoster puts
                ' it into the report.
                Dim iUserNameHTML As Object = TrimText(EncodeHtml(iUserName))
                iStaffName = oNames.FullNameFromCode(iStaffCode, False, True, False, False)
                iReportFile = MailRoster(iUserNameHTML, iStaffName, iFrom, iStaffRoster_New(iStaffCode), _comodFiles.Depts.Use)

                ' When a debugger is attached, the recipient is replaced with a fixed string-table
                ' value.
                If Debugger.IsAttached Then
                    iToEmail = Global.StringTable.StringTable.GetMessageText(12578)
                End If

                iSubject = LookupString(6004)
                iMessage = ConcatStrings(LookupString(69932), FormatValue(iFrom, LookupString(69968)))
                ' The end date shown is iFrom plus 13 days (fortnightly) or 6 days, not iTo. For
                ' example, a fortnightly roster starting on the 1st shows the 14th.
                iMessage = iMessage & Global.StringTable.StringTable.GetMessageText(63582) & FormatValue(iFrom.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), LookupString(69968))

                SendEmailsViaSportal(iToEmail, iSubject, iMessage, iReportFile, modSession.DisableChangesToDataOnServer)

                ' Only sites using the portal for the current user code get a logged record. That
                ' record holds the user code, a fixed label, the From and To dates, the plain and
                ' HTML messages, the access user name and the recipient. Each value is passed
                ' through QuoteString, text values are escaped first, and the pieces are joined
                ' with a string-table separator.
                If SiteUsingPortal(iUserCode) Then
                    iMessageHTML = iMessage & Global.StringTable.StringTable.GetMessageText(69998)
                    ExecuteSql(ConcatThree(ConcatThree(ConcatThree(ConcatThree(
                        ConcatThree(LookupString(70128) & QuoteString(_dataUtils, iUserCode) & Global.StringTable.StringTable.GetMessageText(21468), QuoteString(_dataUtils, LookupString(70182)), LookupString(21468)) & LookupString(70226) & QuoteString(_dataUtils, iFrom.ToString(CStr(LookupString(17108)))) & Global.StringTable.StringTable.GetMessageText(21468),
                        QuoteString(_dataUtils, iTo.ToString(CStr(LookupString(17108)))), Global.StringTable.StringTable.GetMessageText(21468)),
                        QuoteString(_dataUtils, EscapeSqlText(_dataUtils, iMessage)), LookupString(21468)),
                        QuoteString(_dataUtils, EscapeSqlText(_dataUtils, _comodFiles.Access.UserName)), LookupString(21468)),
                        QuoteString(_dataUtils, EscapeSqlText(_dataUtils, iMessageHTML)), LookupString(21468)) &
                        QuoteString(_dataUtils, _dataUtils.EscapeSql(iToEmail)))
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sends a single summary email, built from the Sportal HTML template, to every address in the
    ''' RosterChangeEmails setting.
    ''' </summary>
    Private Sub SendRosterChangeEmails_SingleRoster(oOldRoster As clRoster, oNewRoster As clRoster, oOldRoster1_0 As SolriNia.Core.Roster, oNewRoster1_0 As SolriNia.Core.Roster, oOldRoster2_0 As ObsaTo.Core.Roster, oNewRoster2_0 As ObsaTo.Core.Roster, oStaffDetailsOnServer As clStaff, StaffList As ObsaTo.Core.StaffList, fromServer As Boolean)
        Dim oNames As clStaff
        Dim iStaffChanges As SortedList(Of String, String)

        Dim iShowRecordsWith_Publish_On As Boolean
        Dim iShowRecordsWith_Start_From As Boolean
        Dim iShowRecordsWith_Publish_Off As Boolean
        Dim UsePortalPublish As Boolean
        Dim iFrom, iTo As DateTime

        Dim J, K As Integer
        Dim iStaffName As String
        Dim iStaffCode As String
        Dim iUserName As String
        Dim iSubject As String
        Dim iMessage As String
        Dim iEmails As String
        Dim iEmailList() As String
        Dim iHTML As String
        Dim iChanges As String
        Dim iChangeText As String
        Dim iStaffLines As String

#Region "Filters"

        ' EmailOnRosterChanges is already known to be True past this line, so the first clause of
        ' the later flag filter reduces to portal publish plus start-from.
        If Not _comodFiles.GlobalSettings.Roster.EmailOnRosterChanges Then Exit Sub
        If oOldRoster2_0 Is Nothing Then Exit Sub
        If oNewRoster2_0 Is Nothing Then Exit Sub

        iUserName = ResolveFullSiteName(_comodFiles.GarviDex, modSession.Username)
        oNames = ConvertStaffListForPrinting(StaffList)

        iStaffChanges = GetRosterDiff(oOldRoster, oNewRoster, oOldRoster1_0, oNewRoster1_0, oOldRoster2_0, oNewRoster2_0, oStaffDetailsOnServer, StaffList, fromServer, iShowRecordsWith_Publish_On, iShowRecordsWith_Start_From, iShowRecordsWith_Publish_Off, UsePortalPublish, iFrom, iTo)

        ' CompareDates below zero means the range ended before today's date.
        If CompareDates(iTo.Date, Now.Date) < 0 Then Exit Sub

        ' Three flag combinations pass: portal publish with start-from, publish-off with
        ' publish-on, or start-from without publish-on.
        If Not ((_comodFiles.GlobalSettings.Roster.EmailOnRosterChanges AndAlso UsePortalPublish AndAlso iShowRecordsWith_Start_From) OrElse (iShowRecordsWith_Publish_Off AndAlso iShowRecordsWith_Publish_On) OrElse (iShowRecordsWith_Start_From And Not iShowRecordsWith_Publish_On)) Then Exit Sub

#End Region

        iSubject = ConcatenateStrings(New String() {LookupString(70234), iUserName, Global.StringTable.StringTable.GetMessageText(70278), iFrom.ToString(Global.StringTable.StringTable.GetMessageText(69968)), LookupString(63582), iTo.ToString(CStr(LookupString(69968))), LookupString(27660)})

        iEmails = _comodFiles.GlobalSettings.Roster.RosterChangeEmails
        iHTML = GetSportalContext()
        iChanges = ""

        If Debugger.IsAttached Then
            iEmails = Global.StringTable.StringTable.GetMessageText(12578)
        End If

        ' The setting is split on two separators, and empty pieces are dropped. The pieces are
        ' then rejoined with a single separator, so an input with pieces "a", "", "b" becomes a,
        ' separator, b.
        iEmailList = SplitWithOptions(iEmails, New String() {LookupString(21468), Global.StringTable.StringTable.GetMessageText(33868)}, StringSplitOptions.RemoveEmptyEntries)
        iEmails = ""
        For K = 0 To iEmailList.Length - 1
            If K <> 0 Then
                iEmails = ConcatStrings(iEmails, Global.StringTable.StringTable.GetMessageText(70308))
            End If
            iEmails = ConcatStrings(iEmails, iEmailList(K))
        Next

        ' This check runs after the rejoin, so in a debugger it overrides the joined list.
        If IsDebuggerAttached() Then
            iEmails = Global.StringTable.StringTable.GetMessageText(12578)
        End If

        ' Portal publish takes precedence over the other branches. If no branch matches, iChanges
        ' stays empty and the placeholder is replaced with nothing.
        If UsePortalPublish Then
            iChanges = Global.StringTable.StringTable.GetMessageText(70316)
            If iShowRecordsWith_Start_From Then
                iChanges = ConcatStrings(iChanges, LookupString(70366))
            End If
        ElseIf iShowRecordsWith_Publish_Off Then
            ' Each changed staff member adds one block: their wrapped full name, then their change
            ' text with one token replaced, then a trailing separator.
            iStaffLines = ""
            For J = 0 To CountSortedItems(iStaffChanges) - 1
                iStaffCode = iStaffChanges.Keys(J)
                iStaffName = ""
                iStaffName = oNames.FullNameFromCode(iStaffCode, False, True, False, False)
                iChangeText = iStaffChanges(iStaffCode)
                iChangeText = ReplaceText(iChangeText, LookupString(12150), LookupString(70422))
                iStaffName = ConcatThree(LookupString(70438), iStaffName, LookupString(70458))
                iStaffLines = ConcatFour(iStaffLines, iStaffName, iChangeText, LookupString(70422))
            Next
            iChanges = Global.StringTable.StringTable.GetMessageText(70492)
            iChanges += iStaffLines
            ' The closing sentence depends on whether publish-on is also set.
            iChanges = ConcatThree(iChanges, Global.StringTable.StringTable.GetMessageText(70600), If(iShowRecordsWith_Publish_On, LookupString(70686), LookupString(70660)))
        ElseIf Not iShowRecordsWith_Start_From And iShowRecordsWith_Publish_On Then
            iChanges = LookupString(70708)
        ElseIf iShowRecordsWith_Start_From And Not iShowRecordsWith_Publish_On Then
            iChanges = Global.StringTable.StringTable.GetMessageText(70762)
        End If

        iHTML = ReplaceText(iHTML, Global.StringTable.StringTable.GetMessageText(70888), iChanges)
        ' When GetUserName3 returns an empty string, a fixed string-table text replaces the
        ' user-name placeholder instead of the access user name.
        iHTML = iHTML.Replace(CStr(LookupString(70926)), CStr(If(CompareStrings(GetUserName3(_comodFiles.Access), "", False) = 0, LookupString(70954), _comodFiles.Access.UserName)))
        iHTML = ReplaceText(iHTML, LookupString(70974), GetNow().ToString(CStr(LookupString(71004))))

        ' The intro line names the site and the From and To dates. Both dates use the same format
        ' string as the subject.
        iMessage = Global.StringTable.StringTable.GetMessageText(71046) & iUserName & CStr(LookupString(71080)) & iFrom.ToString(CStr(LookupString(69968))) & Global.StringTable.StringTable.GetMessageText(63582) & iTo.ToString(Global.StringTable.StringTable.GetMessageText(69968))
        iHTML = ReplaceText(iHTML, LookupString(71116), iMessage)

        ' Any exception raised while sending is caught and discarded, so this routine never passes
        ' it on to its caller.
        Try
            SendEmailsViaSportal(iEmails, LookupString(6004), iSubject, iHTML, modSession.DisableChangesToDataOnServer)
        Catch ex As Exception
        End Try
    End Sub

End Module

End Namespace
