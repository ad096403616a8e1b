' Validates and dispatches a send from the message centre form, and rebuilds the panel that lists
' attachments. The selected tab of nssMain decides the work: 0 sends emails, 1 sends SMS, 2 saves
' clock notes, and 3 or 4 save portal notes. Recipients come from rows of nlGrdStaff whose
' RowSelection column is ticked. Attachments are read from _attachmentPaths, and the SMS path
' depends on _batchStarted.
Imports System.ServiceModel
Imports System.Math
Imports System.Data.SqlClient
Imports C1.C1Pdf
Imports C1.Win.C1FlexGrid
Imports System.Web.Mail
Imports Renci.SshNet
Imports MessageDialogs
Imports GridRowUtilities

Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits Form

    Public Sub LoadAttachments()
        Dim fName As String
        ' Disposing a control removes it from its parent, so Count drops each pass and the loop
        ' clears every old row before the list is rebuilt.
        Do While PnlAttachments.Controls.Count > 0
            PnlAttachments.Controls(0).Dispose()
        Loop
        PnlAttachments.BackColor = Color.White
        For ii = 0 To _attachmentPaths.Count - 1
            fName = _attachmentPaths(ii)
            ' Paths that no longer exist on disk are skipped silently, so the panel shows only
            ' files that are still there.
            If Not My.Computer.FileSystem.FileExists(fName) Then
                Continue For
            End If
            Dim p As New Panel
            PnlAttachments.Controls.Add(p)
            p.Dock = DockStyle.Top
            p.Height = 20
            Dim pb As New PictureBox
            AddHandler pb.Click, AddressOf DelAttachment
            pb.Image = My.Resources.ResourceManager.GetObject("Delete")
            ' The full path goes in Tag so DelAttachment can tell which entry was clicked.
            pb.Tag = fName
            pb.Size = New Size(p.Height, p.Height)
            pb.SizeMode = PictureBoxSizeMode.CenterImage
            p.Controls.Add(pb)
            pb.Dock = DockStyle.Right
            Dim ll As New LinkLabel
            ll.AutoSize = True
            ll.Dock = DockStyle.Fill
            Dim FileName As String()
            ' Only the text after the last backslash is shown, so "C:\Docs\a.pdf" displays as
            ' "a.pdf".
            FileName = fName.Split("\")
            ll.Text = FileName(FileName.Length - 1)
            ll.Tag = fName
            AddHandler ll.Click, AddressOf Attachment_LLClick
            p.Controls.Add(ll)
            ' Sending the fill-docked label to the back lays it out after the right-docked delete
            ' icon, which keeps room for the icon.
            ll.SendToBack()
        Next
    End Sub

    ''' <summary>
    ''' Tag is read late-bound and opened through the shell's file association. Controls without a
    ''' Tag are ignored.
    ''' </summary>
    Public Sub Attachment_LLClick(ByVal Sender As Object, e As EventArgs)
        If Sender.Tag Is Nothing Then
            Return
        End If
        Process.Start(Sender.Tag)
    End Sub


    Private Sub OnSendClicked(sender As Object, e As EventArgs)
        DoSend()
    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failure shows a message, focuses the field and exits
    ''' before anything is sent.
    ''' </summary>
    Public Sub DoSend()
        Dim emailText As String
        Dim lstEmails As List(Of String)
        Dim iiEmail As Integer
        Dim i As Row

        ' A From address and a subject are required only on the email tab.
        If nssMain.SelectedIndex = 0 Then
            If nltxtFromEmail.Text = "" OrElse Not IsValidEmailAddress(nltxtFromEmail.Text, True) Then
                MessageBoxCompat.ShowMessage(Me, "Please enter a valid From email address", MsgBoxStyle.OkOnly, Nothing)
                nltxtFromEmail.Select()
                Exit Sub
            End If
            If nltxtEmailSubject.Text = "" Then
                MessageBoxCompat.ShowMessage(Me, "Please enter a subject", MsgBoxStyle.OkOnly, Nothing)
                nltxtEmailSubject.Select()
                Exit Sub
            End If
        End If

        ' Tabs 0 and 1 take their text from MessageBodyTextBox. Every other tab uses txtclocknote.
        If nssMain.SelectedIndex = 0 OrElse nssMain.SelectedIndex = 1 Then
            If Trim(MessageBodyTextBox.Text) = "" Then
                MessageBoxCompat.ShowMessage(Me, "Please enter a message", MsgBoxStyle.OkOnly, Nothing)
                MessageBodyTextBox.Select()
                Exit Sub
            End If
        Else
            If txtclocknote.Text.Trim() = "" Then
                MessageBoxCompat.ShowMessage(Me, "Please enter a message", MsgBoxStyle.OkOnly, Nothing)
                txtclocknote.Select()
                Exit Sub
            End If
        End If

        If GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, "RowSelection", True).Count = 0 Then
            MessageBoxCompat.ShowMessage(Me, "Please select at least one staff member", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If nssMain.SelectedIndex = 1 Then
            ' Selected staff whose Employee value is not exactly 10 characters are unticked. They
            ' are listed as email and employee separated by a tab.
            If _batchStarted Then
                lstEmails = New List(Of String)
                For Each i In GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, "RowSelection", True)
                    If i("Employee").Length <> 10 Then
                        lstEmails.Add(i("Email") & vbTab & i("Employee"))
                        i("RowSelection") = False
                    End If
                Next

                If lstEmails.Count > 0 Then
                    emailText = "Send the rostered staff a text?"
                    For iiEmail = 0 To lstEmails.Count - 1
                        emailText = emailText & vbCrLf & lstEmails(iiEmail)
                    Next
                    emailText += vbCrLf
                    ' Answering No cancels the whole send. Yes, or having nobody to exclude, goes
                    ' on with the rows still ticked.
                    If MessageBoxCompat.ShowMessage(Me, emailText, MsgBoxStyle.YesNo, Nothing) = DialogResult.No Then
                        Exit Sub
                    End If
                End If

                SendSMSClickSend()
            Else
                ' Without a started batch, the SMS tab offers to open a web page instead, with No
                ' as the default button, and then exits without sending.
                If MessageBoxCompat.ShowMessage(Me, "True up accrual with payroll?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes Then
                    Try
                        Process.Start("http://www.bridato.example/" & My.Application.Info.AssemblyName & "/WagesLeave/leave.htm")
                    Catch ex As Exception
                        MessageBoxCompat.ShowMessage(Me, "Link to www.bridato.example failed to open", MsgBoxStyle.OkOnly, Nothing)
                    End Try
                End If
                Exit Sub
            End If
        End If

        If nssMain.SelectedIndex = 0 Then
            Sendemails()
        End If

        If nssMain.SelectedIndex = 2 Then
            SaveClockNotes()
        End If

        ' Tabs 3 and 4 both save through the same routine.
        If nssMain.SelectedIndex = 4 Or nssMain.SelectedIndex = 3 Then
            SaveSportalNotes()
        End If
    End Sub


End Class
End Namespace
