' Sends text to staff chosen in the staff grid, either as clock notes saved with the notes data or
' as SMS messages through the ClickSend client. Both paths gather the rows flagged in one grid
' column and turn each into a recipient. SaveClockNotes gets staff ids directly or expands chosen
' departments through _departmentGroups, then adds or edits a note in _currentNotes. It writes the
' notes and calls InitialiseMessageCentre. SendSMSClickSend estimates a message count and asks for
' confirmation before sending, then reports each recipient's status.
Imports ClickSend
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits Form

    ''' <summary>
    ''' Handed to WriteNotesAPI2_0 together with _currentNotes whenever clock notes are saved.
    ''' </summary>
    Dim _allNotes As ObsaTo.Core.Notes

    Public Sub SaveClockNotes()
        Dim depts As List(Of String)
        Dim staffs As List(Of String)

        ' Only the date parts are compared, so a start and end on the same day pass. A reversed
        ' range shows a message and leaves every note unchanged.
        If dtClockNoteStart.Value.Date > dtClockNoteEnd.Value.Date Then
            MessageBox.Show(Me, StringTable.StringTable.GetMessageText(888488), StringTable.StringTable.GetMessageText(888594), MessageBoxButtons.OK)
            Exit Sub
        End If

        staffs = New List(Of String)
        depts = New List(Of String)

        ' In staff mode each flagged row gives one staff id. In department mode each flagged row
        ' is a department, and its member ids are merged in from _departmentGroups.
        If rdNoteToStaff.Checked Then
            For Each staffRow As Row In GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, StringTable.StringTable.GetMessageText(320574), True)
                staffs.Add(CStr(staffRow(StringTable.StringTable.GetMessageText(67442))))
            Next
        Else
            For Each deptRow As Row In GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, StringTable.StringTable.GetMessageText(320574), True)
                Dim dept As String = CStr(deptRow(StringTable.StringTable.GetMessageText(44968)))
                depts.Add(dept)
                ' The Contains check removes duplicates across departments. For example,
                ' departments A {1,2} and B {2,3} give staffs 1, 2, 3. A department with no group
                ' entry, or an empty group, is still added to depts.
                If _departmentGroups.ContainsKey(dept) Then
                    If _departmentGroups(dept).Count > 0 Then
                        For s As Integer = 0 To _departmentGroups(dept).Count - 1
                            Dim staffId As String = _departmentGroups(dept)(s)
                            If Not staffs.Contains(staffId) Then
                                staffs.Add(staffId)
                            End If
                        Next
                    End If
                End If
            Next
        End If

        Dim deptnote As String = txtclocknote.Text.Trim

        ' A value of -1 means no existing note is selected, so a new note is built. Any other
        ' value indexes into _currentNotes.Items.
        If _selectedNoteIndex = -1 Then
            Dim note As ObsaTo.Core.Note

            'form new one to add
            note = New ObsaTo.Core.Note()
            ' The date is turned into a string with the pattern text, then parsed back by CDate.
            note.FromDate = CDate(Format(dtClockNoteStart.Value.Date, StringTable.StringTable.GetMessageText(131112)))
            note.ToDate = CDate(Format(dtClockNoteEnd.Value.Date, StringTable.StringTable.GetMessageText(131112)))

            For i As Integer = 0 To staffs.Count - 1
                ' CLng throws if a grid id is not numeric.
                note.StaffIds.Add(CLng(staffs(i)))
            Next

            note.Text = deptnote

            If rdNoteToStaff.Checked Then
                note.Type = ObsaTo.Core.NoteType.STAFF
            Else
                note.Type = ObsaTo.Core.NoteType.DEPARTMENT
                For d As Integer = 0 To depts.Count - 1
                    note.Departments.Add(depts(d))
                Next
            End If

            note.RequireConfirm = chkReqEmpConfirm.Checked
            _currentNotes.Items.Add(note)
        Else
            Dim existingNote As ObsaTo.Core.Note

            existingNote = _currentNotes.Items(_selectedNoteIndex)
            existingNote.FromDate = CDate(Format(dtClockNoteStart.Value.Date, StringTable.StringTable.GetMessageText(131112)))
            existingNote.ToDate = CDate(Format(dtClockNoteEnd.Value.Date, StringTable.StringTable.GetMessageText(131112)))

            ' The lists are replaced rather than added to, so the earlier recipients and
            ' departments are discarded.
            existingNote.StaffIds = New ObsaTo.Core.APIUnorderedUniqueList(Of Long)
            For i As Integer = 0 To staffs.Count - 1
                existingNote.StaffIds.Add(CLng(staffs(i)))
            Next

            existingNote.Text = deptnote

            If rdNoteToStaff.Checked Then
                existingNote.Type = ObsaTo.Core.NoteType.STAFF
                ' Switching a note to staff type empties its departments, so no old departments
                ' remain on it.
                existingNote.Departments = New ObsaTo.Core.APIUnorderedUniqueList(Of String)
            Else
                existingNote.Type = ObsaTo.Core.NoteType.DEPARTMENT
                existingNote.Departments = New ObsaTo.Core.APIUnorderedUniqueList(Of String)
                For d As Integer = 0 To depts.Count - 1
                    existingNote.Departments.Add(depts(d))
                Next
            End If

            existingNote.RequireConfirm = chkReqEmpConfirm.Checked
            existingNote = Nothing
        End If

        ' Runs after either branch. It is followed by a rebuild of the message centre, and
        ' retCancelled is set to False to record that a save happened.
        _comodSerialise.WriteNotesAPI2_0(Me, False, _allNotes, _currentNotes, True, False)
        InitialiseMessageCentre()
        retCancelled = False
    End Sub

    Public Sub SendSMSClickSend()
        Dim totSMS As Integer
        Dim smsCount As Double
        Dim smsList As List(Of ClickSend.SMSMessage)
        Dim smsb As String
        smsList = New List(Of ClickSend.SMSMessage)

        ' The estimate is the number of flagged rows times the per-message count from
        ' CalculateSMSCountForMessage. For example, 4 rows at 2 each give 8. CInt rounds any
        ' fractional result.
        totSMS = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, StringTable.StringTable.GetMessageText(320574), True).Count
        smsb = _sqlUtils.ReduceTxtForSMS(MessageBodyTextBox.Text.Trim)
        smsCount = smsb.Length
        smsCount = _sqlUtils.CalculateSMSCountForMessage(smsb)
        totSMS = CInt(totSMS * smsCount)

        For Each staffRow As Row In GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, StringTable.StringTable.GetMessageText(320574), True)
            Dim mobile As String = CStr(staffRow(StringTable.StringTable.GetMessageText(277082)))
            Dim msg As New ClickSend.SMSMessage(mobile, smsb)
            smsList.Add(msg)
        Next

        ' No is the default button, and answering No returns before any client is created. The
        ' prompt also shows totSMS times 0.2, formatted; for 8 this is 1.6.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(745982) & totSMS.ToString & StringTable.StringTable.GetMessageText(746076) & Format(totSMS * 0.2, StringTable.StringTable.GetMessageText(245938)) & StringTable.StringTable.GetMessageText(746218), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
            Exit Sub
        End If

        Dim clickSendClient As ClickSend = New ClickSend(Cloud.Session.modSession.Username, _comodFiles.GarviDex.SMS.APIKey)
        Dim retCodes As List(Of ClickSend.SMSResult)
        Dim retMsg As String
        Dim ret As Boolean
        Dim replyOption As enmSMSReplyOption

        retCodes = Nothing
        retMsg = ""
        ret = False
        replyOption = _comodFiles.GarviDex.SMS.ReplyOption

        ' The configured reply option picks the send call: reply to a mobile number, reply to an
        ' email, or anonymous for any other value.
        If replyOption = enmSMSReplyOption.MOBILE Then
            ret = clickSendClient.SMS.SendFromMobileNumber(smsList, _comodFiles.GarviDex.SMS.MyMobile, retCodes, retMsg)
        ElseIf replyOption = enmSMSReplyOption.EMAIL Then
            ret = clickSendClient.SMS.SendAndReplyToEmail(smsList, _comodFiles.GarviDex.SMS.MyEmail, retCodes, retMsg)
        Else
            ret = clickSendClient.SMS.SendAnonymous(smsList, retCodes, retMsg)
        End If

        ' On failure the returned message is shown and the method returns without refreshing the
        ' form.
        If Not ret Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(746444) & retMsg & StringTable.StringTable.GetMessageText(746506), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim rmsg As String = ""

        ' Each result's usage from GetSmsUsageCount is subtracted from the estimate. The recipient
        ' and status pairs are joined, with the separator text left off before the first pair.
        For i As Integer = 0 To retCodes.Count - 1
            totSMS = totSMS - GetSmsUsageCount(retCodes(i))
            rmsg &= If(i = 0, "", StringTable.StringTable.GetMessageText(4824)) & retCodes(i).Recipient & StringTable.StringTable.GetMessageText(25846) & retCodes(i).Status
        Next

        If retCodes.Count > 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(746618) & rmsg, MsgBoxStyle.OkOnly, Nothing)
        End If

        ' The remaining count is shown even when no results came back. For example, an estimate of
        ' 8 with a reported usage of 8 shows 0.
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(totSMS) & StringTable.StringTable.GetMessageText(746804), MsgBoxStyle.OkOnly, Nothing)
        InitialiseMessageCentre()
    End Sub
End Class
End Namespace
