' Shows SMS replies sent to staff. When the form is shown, it loads stored received messages from
' the last 90 days into the list view. It then polls ClickSend for replies from the last 30 days,
' adds any that are not already stored, and writes the polled set back. SMSReceived holds the
' stored list and theseReplies the polled replies; ReceiveSMS and BuildReceivedList read both, so
' they only run after a successful Poll. Rows are inserted at index 0, so later-added rows appear
' above earlier ones. Selecting one row shows its text, and Delete clears every stored reply.
Imports ObsaTo

Namespace WelroDex
Public Class frmSMSReplies

    ''' <summary>
    ''' Stored messages loaded by Read in the Shown handler; ReceiveSMS compares each polled reply
    ''' against this list to avoid showing duplicates.
    ''' </summary>
    Private SMSReceived As Core.SMSReceivedList

    ''' <summary>
    ''' Passed to Poll, then read by ReceiveSMS and BuildReceivedList.
    ''' </summary>
    Dim theseReplies As List(Of ClickSend.SMSReply)

#Region "Control Event Procedures"
    Private Sub frmSMSReplies_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim c As String
        Dim i As Integer
        Dim iMax As Integer
        Dim thisMessage As ObsaTo.Core.SMSReceived
        Dim thisClickSend As ClickSend

        ' If Read fails, the form closes without polling. The 90-day read window is wider than the
        ' 30-day poll window, so a polled reply that was already stored can be found and matched.
        If SMSReceivedUtilsv2_0.modAPISMSReceivedv2_0.Read(Me, Cloud.Session.modSession.Username, Now.AddDays(-90), Now, SMSReceived, True) = True Then

            iMax = SMSReceived.Received.Count - 1

            For i = 0 To iMax
                thisMessage = SMSReceived.Received(i)
                Call DisplayMessage(thisMessage.MobileNo, thisMessage.DateTime, thisMessage.MessageText)
                thisMessage = Nothing
            Next i

            thisClickSend = New ClickSend(Cloud.Session.modSession.Username, _comodFiles.GarviDex.SMS.APIKey)
            c = ""
            ' c carries the message shown when Poll fails; in that case the stored messages stay
            ' listed and nothing is written back.
            If thisClickSend.SMS.Poll(theseReplies, c, Now.AddDays(-30), Now) = True Then
                Call ReceiveSMS()
            Else
                Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, c, MsgBoxStyle.OkOnly, Nothing)
            End If

            If lvwMessages.Items.Count > 0 Then
                lvwMessages.Items(0).Selected = True
            End If

            Call Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        Else
            Me.Close()
        End If

    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        ' The stored replies, the list view and GlobalSettings.SMSInfo are reset only after the
        ' user confirms with OK.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Delete all SMS Replies, are you sure?", MsgBoxStyle.OkCancel, Nothing) = DialogResult.OK Then
            SMSReceivedUtilsv2_0.modAPISMSReceivedv2_0.ClearAll(Me, Cloud.Session.modSession.Username, True)
            lvwMessages.Items.Clear()
            GlobalSettings.SMSInfo = New List(Of clGlobalSettings.clSMSInfo)
        End If

    End Sub

    Private Sub lvwMessages_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvwMessages.SelectedIndexChanged
        ' Column 3 holds the message text, because each row is the name as item text, followed by
        ' sub-items for the number (1), the date (2) and the text (3).
        Const C_STR_MESSAGE As Integer = 3

        Select Case lvwMessages.SelectedItems.Count
            Case 1
                lblText.Text = lvwMessages.SelectedItems(0).SubItems(C_STR_MESSAGE).Text
            Case Else
                lblText.Text = ""
        End Select

    End Sub
#End Region

#Region "Functions"
    Private Sub DisplayMessage(sFrom As String, dReceived As Date, sText As String)

        Dim newMessage As ListViewItem
        Dim sCode As String
        Dim iIndex As Integer

        ' The name is found in two steps, mobile number to staff code and then code to index; an
        ' empty code or an index of -1 leaves the name as "?".
        sCode = RosterRules2.StaffRosterHelpers.FindStaffCodeByMobile(App.RosterHelpers.CurrentStaff, sFrom)

        iIndex = -1
        If sCode <> "" Then
            iIndex = App.RosterHelpers.CurrentStaff.IndexOf(sCode, False)
        End If

        If iIndex <> -1 Then
            newMessage = lvwMessages.Items.Insert(0, App.RosterHelpers.CurrentStaff(iIndex).FullName(Not LocOpts.ShowSurnameLast, True, False, False))
        Else
            newMessage = lvwMessages.Items.Insert(0, "?")
        End If

        newMessage.SubItems.Add(sFrom)
        newMessage.SubItems.Add(Format(dReceived, "g"))
        newMessage.SubItems.Add(sText)

    End Sub

    Private Sub ReceiveSMS()
        Dim i As Integer
        Dim iMax As Integer
        Dim n As Integer
        Dim iReply As Integer
        Dim thisReply As ClickSend.SMSReply
        Dim bFound As Boolean
        Dim sFrom As String
        Dim sMobileNo As String
        Dim iID As Integer
        Dim lvwItem As ListViewItem

        iMax = theseReplies.Count - 1

        For i = 0 To iMax

            thisReply = theseReplies(i)

            sFrom = thisReply.From
            ' A leading "614" is stripped so polled and stored numbers compare in the same form.
            ' For example, "61412345678" becomes "12345678".
            If sFrom.StartsWith("614") = True Then
                sFrom = sFrom.Substring(3)
            End If

            bFound = False

            iReply = SMSReceived.Received.Count - 1
            For n = 0 To iReply

                sMobileNo = SMSReceived.Received(n).MobileNo
                If sMobileNo.StartsWith("614") = True Then
                    sMobileNo = sMobileNo.Substring(3)
                End If

                ' A reply counts as already stored only when the date, the stripped number, the
                ' text and the message id all match. Any difference adds a new row. The loop keeps
                ' scanning after a match.
                If SMSReceived.Received(n).DateTime = thisReply.Date Then
                    If sMobileNo = sFrom Then
                        If SMSReceived.Received(n).MessageText = thisReply.Body Then
                            If SMSReceived.Received(n).MessageId = thisReply.MessageId Then
                                bFound = True
                            End If
                        End If
                    End If
                End If

            Next n

            If bFound = False Then

                'get staff id based on the from
                iID = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfMobileNo(StaffAPI, sFrom)

                ' The staff index comes from StaffAPI using the stripped number; -1 means no staff
                ' member matched, and the row's name shows as "?".
                If iID <> -1 Then
                    lvwItem = lvwMessages.Items.Insert(0, WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(Cloud.Session.modSession.Username, StaffAPI.Items(iID), Not LocOpts.ShowSurnameLast, True, UsingXero(False), IsPayroll(), False, False, False, False))
                Else
                    lvwItem = lvwMessages.Items.Insert(0, "?")
                End If

                lvwItem.SubItems.Add(sFrom)
                lvwItem.SubItems.Add(Format(thisReply.Date, "g"))
                lvwItem.SubItems.Add(thisReply.Body)

            End If

            thisReply = Nothing

        Next i

        'Write Everything back
        Call WelroDex.SMSReceivedUtilsv2_0.modAPISMSReceivedv2_0.WriteNew(Me, Cloud.Session.modSession.Username, BuildReceivedList(), True)

        ' Runs after the write, so the top row, which is the last reply added, becomes selected
        ' and its text is shown.
        If lvwMessages.Items.Count > 0 Then
            lvwMessages.Items(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Builds a new list from every polled reply, including those already matched to stored
    ''' messages, applying the same "614" stripping. ReceiveSMS passes this list to WriteNew.
    ''' </summary>
    Private Function BuildReceivedList() As Core.SMSReceivedList
        Dim i As Integer
        Dim iMax As Integer
        Dim thisReply As ClickSend.SMSReply
        Dim thisMessage As ObsaTo.Core.SMSReceived
        Dim sFrom As String
        Dim iID As Integer
        Dim sMessage As ObsaTo.Core.SMSReceivedList

        sMessage = New ObsaTo.Core.SMSReceivedList

        iMax = theseReplies.Count - 1

        For i = 0 To iMax

            thisReply = theseReplies(i)

            sFrom = thisReply.From
            If sFrom.StartsWith("614") = True Then
                sFrom = sFrom.Substring(3)
            End If

            iID = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfMobileNo(StaffAPI, sFrom)

            thisMessage = New ObsaTo.Core.SMSReceived

            thisMessage.DateTime = thisReply.Date
            thisMessage.MessageId = thisReply.MessageId
            thisMessage.MessageText = thisReply.Body
            thisMessage.MobileNo = sFrom
            ' StaffId is 0 when the number matches no staff member; otherwise it is that staff
            ' record's Mongo_Id.
            thisMessage.StaffId = If(iID = -1, 0L, StaffAPI.Items(iID).Mongo_Id)

            sMessage.Received.Add(thisMessage)

            thisReply = Nothing

        Next i

        Return sMessage

    End Function
#End Region

#Region "SMS Functions"


    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
