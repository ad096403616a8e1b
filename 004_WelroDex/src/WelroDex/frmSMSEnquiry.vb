' Lists SMS messages for a chosen date range and shows the text of the selected one. When shown,
' the form is skinned and both date pickers are set to today. Changing either picker rebuilds the
' list: it fetches history through ClickSend, sorts it newest first and adds a row per message,
' named after the staff member whose mobile matches the sender. Selecting a single row copies its
' message body into the label.
Namespace WelroDex
Public Class frmSMSEnquiry

    Private Sub frmSMSEnquiry_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim f As Form = Me
        Call Helpers2.SkinModule.SkinFormAndFitScreen(f, True)
        Dim d As Date = Now
        dtpFrom.Value = d.Date
        dtpTo.Value = d.Date
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub dtp_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged
        'get messages
        lvwMessages.Items.Clear()

        ' A From date later than To skips the fetch, leaving the list empty.
        If dtpFrom.Value.Date <= dtpTo.Value.Date Then
            Dim t As New ClickSend(Cloud.Session.modSession.Username, GarviDex.SMS.APIKey)
            Dim arrHistory As List(Of ClickSend._History) = Nothing
            Dim Err As String = ""
            Me.Enabled = False
            If t.Accounts.GetHistory(dtpFrom.Value, dtpTo.Value, arrHistory, Err) Then
                Dim MessageData As ClickSend._History
                Dim i As Integer
                Dim x As Integer
                Dim Mobile As String
                Dim Item As ListViewItem

                ' Comparing h2 to h1 reverses the usual order, so the newest message comes first.
                arrHistory.Sort(Function(h1, h2) h2.Date.CompareTo(h1.Date))
                lvwMessages.SuspendLayout()

                'populate
                For i = 0 To arrHistory.Count - 1

                    MessageData = arrHistory.Item(i)
                    Mobile = MessageData.From

                    ' Converts the sender to local form, e.g. "61412345678" loses "61" and becomes
                    ' "0412345678", to match staff mobile numbers.
                    If Mobile.StartsWith("614") Then
                        Mobile = "0" & Mobile.Substring(2)
                    End If
                    'add in staff Id

                    x = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfMobileNo(StaffAPI, Mobile)

                    ' An index of -1 means no staff match, so the row is labelled with the number
                    ' itself.
                    If x <> -1 Then
                        Item = lvwMessages.Items.Add(StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(Cloud.Session.modSession.Username, StaffAPI.Items(x), Not LocOpts.ShowSurnameLast, True, UsingXero(False), IsPayroll(), False, False, False, False))
                    Else
                        'unknown!
                        Item = lvwMessages.Items.Add(Mobile)
                    End If

                    ' The column order is name, mobile, date, body, status; the selection handler
                    ' depends on the body being SubItems(3).
                    Item.SubItems.Add(Mobile)
                    Item.SubItems.Add(Format(MessageData.Date, "dd/MM/yyyy"))
                    Item.SubItems.Add(MessageData.Body)
                    Item.SubItems.Add(MessageData.Status)

                    MessageData = Nothing
                Next

                lvwMessages.ResumeLayout()
            Else
                Me.Enabled = True
                Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, Err, MsgBoxStyle.OkOnly, Nothing)
            End If
            Me.Enabled = True
        End If

        If lvwMessages.Items.Count > 0 Then
            ' Selecting the first row fires SelectedIndexChanged, so the newest message's text
            ' appears at once.
            lvwMessages.Items.Item(0).Selected = True
        End If

    End Sub

    Private Sub lvwMessages_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvwMessages.SelectedIndexChanged
        If lvwMessages.SelectedItems.Count = 1 Then
            lblText.Text = lvwMessages.SelectedItems.Item(0).SubItems(3).Text
        Else
            lblText.Text = ""
        End If
    End Sub
End Class
End Namespace
