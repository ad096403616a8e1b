' Sends SMS messages to the staff checked in the main list and, unless a custom message is being
' composed, marks the selected roster as published and sends notifications. PublishRosterAndNotify
' runs in a fixed order: it checks the input, builds one ClickSend message per checked row, asks
' the user to confirm the credit cost, then sends through the route set by the configured reply
' option. It then reports each result and, if sending succeeded, may publish the roster. It keeps
' the PublishedStaff and PublishedDepartments form state for the notification calls. It closes the
' form at the end, and F1 opens video assistance.
Namespace WelroDex
Partial Public Class frmSMSSend
    Inherits System.Windows.Forms.Form

#Region "Date Field"
#End Region

#Region "Form"
    Private Sub PublishRosterAndNotify(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim blnPublishRoster As Boolean
        Dim intCredits As Integer
        Dim lstMessages As List(Of ClickSend.SMSMessage)
        Dim objClickSend As ClickSend
        Dim lstResults As List(Of ClickSend.SMSResult)
        Dim strError As String
        Dim strResult As String
        Dim intRow As Integer
        Dim intItem As Integer
        Dim strMobile As String
        Dim objMessage As ClickSend.SMSMessage
        Dim enmReply As modEnums.enmSMSReplyOption
        Dim intResult As Integer
        Dim lstDepartments As List(Of String)
        Dim intDept As Integer
        Dim strDept As String
        Dim blnSent As Boolean

        ' A visible message panel means the user is sending a custom message, so the roster is not
        ' published and the message text must not be blank.
        blnPublishRoster = True

        If GetControlVisible(GetMessagePanel(Me)) Then
            blnPublishRoster = False

            If CStr(TrimString(GetTextBoxText(GetMessageTextBox(Me)))) = "" Then
                CType(GetMessageTextBox(Me), System.Windows.Forms.Control).Focus()
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceObject(745690)), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        ' Stops before any work if nothing is checked, so every later loop has at least one row.
        If GetCheckedItemCount(CType(GetMainListView(Me), System.Windows.Forms.ListView).CheckedItems) = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceObject(745754)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        intCredits = 0

        ' Checks every checked row first, so no message is sent unless every row's Tag is exactly
        ' 10 characters; the first bad row is shown with its Tag and text.
        For intRow = 0 To GetCheckedItemCount(CType(GetMainListView(Me), System.Windows.Forms.ListView).CheckedItems) - 1
            If GetListViewItemTag(CType(GetCheckedItems(GetMainListView(Me)), System.Windows.Forms.ListView.CheckedListViewItemCollection)(intRow)).ToString().Length <> 10 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ObjectToString(ConcatObjects(ConcatObjects(StringTable.StringTable.GetMessageText(745892) & CType(GetCheckedItemAt(GetCheckedItems(GetMainListView(Me)), intRow), System.Windows.Forms.ListViewItem).Tag, GetResourceObject(745934)) & CType(GetCheckedItems(GetMainListView(Me)), System.Windows.Forms.ListView.CheckedListViewItemCollection)(intRow).Text, GetResourceObject(745950)))), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        Next

        lstMessages = New List(Of ClickSend.SMSMessage)

        ' Each message is built from the row's Tag and the text of its second subitem. Its
        ' UsageCount is added to the expected credit total, so three messages using one credit
        ' each give 3.
        For intItem = 0 To CType(GetCheckedItems(GetMainListView(Me)), System.Windows.Forms.ListView.CheckedListViewItemCollection).Count - 1
            strMobile = CType(GetListViewItemSubItems(CType(GetMainListView(Me), System.Windows.Forms.ListView).CheckedItems(intItem)), System.Windows.Forms.ListViewItem.ListViewSubItemCollection)(1).Text
            objMessage = New ClickSend.SMSMessage(CStr(ObjectToString(CType(GetCheckedItemAt(GetCheckedItems(lvwMain), intItem), System.Windows.Forms.ListViewItem).Tag)), strMobile)
            lstMessages.Add(objMessage)
            intCredits = intCredits + objMessage.UsageCount

            ' Only rows whose Tag is a key in StaffByMobile add a staff entry, and the Contains
            ' check keeps each staff member in PublishedStaff once.
            If StaffByMobile.ContainsKey(CType(GetCheckedItemAt(GetCheckedItems(GetMainListView(Me)), intItem), System.Windows.Forms.ListViewItem).Tag.ToString()) Then
                If Not PublishedStaff.Contains(StaffByMobile(GetListViewItemTag(GetCheckedItemAt(lvwMain.CheckedItems, intItem)).ToString())) Then
                    PublishedStaff.Add(StaffByMobile(GetListViewItemTag(GetCheckedItemAt(GetCheckedItems(lvwMain), intItem)).ToString()))
                End If
            End If
        Next

        ' The cost shown is 0.2 per credit, so 3 credits show as 0.6 in the resource format.
        ' Dialog default button 2 means pressing Enter cancels.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatStringArray(New String() {CStr(GetResourceObject(745982)), intCredits.ToString(), StringTable.StringTable.GetMessageText(746076), CStr(FormatValue(intCredits * 0.2, GetResourceObject(245938))), CStr(GetResourceObject(746218))})), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = System.Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        objClickSend = New ClickSend(Cloud.Session.modSession.Username, _comodFiles.GarviDex.SMS.APIKey)
        lstResults = Nothing
        strError = ""
        blnSent = False
        enmReply = _comodFiles.GarviDex.SMS.ReplyOption

        ' The reply option picks the send route: replies to the user's mobile, replies to the
        ' user's email, or anonymous for any other value. Each route fills lstResults and strError
        ' by reference.
        If enmReply = modEnums.enmSMSReplyOption.MOBILE Then
            blnSent = objClickSend.SMS.SendFromMobileNumber(lstMessages, _comodFiles.GarviDex.SMS.MyMobile, lstResults, strError)
        ElseIf enmReply = modEnums.enmSMSReplyOption.EMAIL Then
            blnSent = objClickSend.SMS.SendAndReplyToEmail(lstMessages, _comodFiles.GarviDex.SMS.MyEmail, lstResults, strError)
        Else
            blnSent = objClickSend.SMS.SendAnonymous(lstMessages, lstResults, strError)
        End If

        ' A failed send leaves the roster unpublished and skips the final credit message.
        If Not blnSent Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatStrings3(GetResourceObject(746444), strError, StringTable.StringTable.GetMessageText(746506))), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        strResult = ""

        ' Subtracts each result's usage from the estimate while joining recipient and status pairs
        ' with a separator after the first one. The number shown at the end is therefore the
        ' estimate minus what the results report.
        For intResult = 0 To GetSmsResultCount(lstResults) - 1
            intCredits = intCredits - GetSmsUsageCount(lstResults(intResult))
            strResult = CStr(ConcatStringArray(New String() {strResult, If(intResult = 0, "", StringTable.StringTable.GetMessageText(4824)), lstResults(intResult).Recipient, CStr(GetResourceObject(25846)), lstResults(intResult).Status}))
        Next

        If lstResults.Count > 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatStrings2(StringTable.StringTable.GetMessageText(746618), strResult)), MsgBoxStyle.OkOnly, Nothing)
        End If

        ' During a capture, the published departments come from the department checklist, filtered
        ' for the current user, instead of from the roster.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            If _comodFiles.Depts.Use Then
                lstDepartments = New List(Of String)

                For intDept = 0 To GetObjectListCount(cmbChkDepts.SelectedItems) - 1
                    strDept = CStr(cmbChkDepts.SelectedItems(intDept))
                    lstDepartments.Add(strDept)
                Next

                PublishedDepartments = App.RosterHelpers.FilterDepartmentsForUser(lstDepartments)
            End If
        End If

        If blnPublishRoster Then
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                Dim blnPreviousWeek As Boolean = False
                ' In a fortnightly roster an even combo index moves the date back a week. Index 0
                ' or 2 gives the shown date minus 7 days, and index 1 keeps it.
                Dim dtmRosterDate As Date = CDate(CType(GetRosterCombo(Me), System.Windows.Forms.ComboBox).Text)

                If _comodFiles.GarviDex.FortnightlyRoster Then
                    blnPreviousWeek = CType(GetRosterCombo(Me), System.Windows.Forms.ComboBox).SelectedIndex Mod 2 = 0
                End If

                If blnPreviousWeek Then
                    dtmRosterDate = dtmRosterDate.AddDays(-7)
                End If

                Dim rosterLegacy As SolriNia.Core.Roster = Nothing
                Dim rosterLegacyLocal As SolriNia.Core.Roster = Nothing
                Dim rosterSaved As ObsaTo.Core.Roster = Nothing
                Dim rosterWorking As ObsaTo.Core.Roster = Nothing
                Dim objRoster As clRoster = Nothing
                Dim blnWasPublished As Boolean = False
                Dim dtmPublishDate As Date = dtmRosterDate

                ' Loads the saved and working copies of the roster for that date. If it fails, the
                ' user is told and nothing is published.
                If _comodSerialise.ReadRoster(Me, dtmPublishDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, rosterLegacy, rosterLegacyLocal, rosterSaved, rosterWorking, objRoster, True, False, False, True, True, False) Then
                    Dim intDay As Integer
                    Dim dtmDay As Date

                    For intDay = 0 To GetDayListCount(rosterWorking.Days) - 1
                        dtmDay = GetDayListKeyAt(rosterWorking.Days, intDay)

                        ' Reads the first day's Published flag before every day is set to True, so
                        ' the push notification can tell a first publish from a republish.
                        If intDay = 0 Then
                            blnWasPublished = CType(GetDayListItem(rosterWorking.Days, dtmDay), ObsaTo.Core.Roster.Day).Published
                        End If

                        CType(GetDayListItem(rosterWorking.Days, dtmDay), ObsaTo.Core.Roster.Day).Published = True
                    Next

                    ' Clones the saved roster before WriteRoster, so PublishRosterChanges compares
                    ' the state before the write with the new working roster.
                    Dim rosterBefore As ObsaTo.Core.Roster = Nothing
                    rosterBefore = _comodMain.BridatoAPIClone(Of ObsaTo.Core.Roster)(rosterSaved)

                    ' Publishing, change propagation and the staff push all run only after the
                    ' write succeeds, and they use every department found in the working roster.
                    If _comodSerialise.WriteRoster(Me, dtmPublishDate, rosterLegacy, rosterLegacyLocal, True, _comodFiles.StaffAPI, rosterSaved, rosterWorking, objRoster, True, True, True) Then
                        PublishedDepartments = modRosterPublishing.GetAllDeptsInRoster(rosterWorking)
                        modRosterPublishing.SetPublishedRoster(Cloud.Session.modSession.Username, rosterWorking, PublishedDepartments, Nothing)
                        App.RosterHelpers.PublishRosterChanges(rosterBefore, rosterWorking, PublishedDepartments)
                        modRosterPublishing.SendPushNotificationRosterPublished(Cloud.Session.modSession.Username, dtmPublishDate, _comodFiles.GarviDex.FortnightlyRoster, blnWasPublished, modRosterPublishing.RosterPushWhat.Staff, PublishedStaff)
                    End If
                Else
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceObject(746760)), MsgBoxStyle.OkOnly, Nothing)
                    blnSent = False
                End If
            End If
        End If

        ' Shows the credit figure left after the results are subtracted, then closes the form,
        ' whether or not the roster was published.
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatStrings2(IntToString(intCredits), GetResourceObject(746804))), MsgBoxStyle.OkOnly, Nothing)
        CloseForm(Me)
    End Sub

    Private Sub CloseForm(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub

    ''' <summary>
    ''' F1 is marked handled so the form does not process it again, then video assistance starts.
    ''' All other keys pass through.
    ''' </summary>
    Private Sub HandleHelpKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case GetKeyCode(e)
            Case Keys.F1
                e.Handled = True
                StartVideoAssistance()
        End Select

    End Sub
#End Region

End Class
End Namespace
