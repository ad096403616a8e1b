' Shows a preview of an onboarding email built from the To, CC, subject, body and optional
' attachment paths passed to the constructor, and never sends mail. Load copies the addresses and
' subject into text boxes and, when a list was passed, builds the attachment rows. The attachment
' list is shared state: the add button and each row's delete icon edit it, then call
' LoadAttachments to rebuild the panel. Send ends the dialog with OK and Close ends it with
' Cancel.
Namespace WelroDex
Public Class frmOnboardingEmailPreview
    Private EmailToUsed As String = ""
    Private EmailCCUsed As String = ""
    Private EmailBCCUsed As String = ""
    Private EmailSubjectUsed As String = ""
    Private EmailBodySource As String = ""
    ''' <summary>
    ''' Stays Nothing until the constructor receives a list or the add button creates one;
    ''' LoadAttachments and DelAttachment read it without a Nothing check.
    ''' </summary>
    Private EmailAttachments As List(Of String) = Nothing
    Public EmailbodyUsed As String = ""

    Public Sub New(ByVal EmailTo As String, ByVal Emailcc As String, ByVal EmailSubject As String, ByVal EmailBody As String, Optional ByVal Attachments As List(Of String) = Nothing)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        EmailToUsed = EmailTo
        EmailCCUsed = Emailcc
        EmailBCCUsed = EmailBCCUsed
        EmailSubjectUsed = EmailSubject
        EmailBodySource = EmailBody
        EmailAttachments = Attachments
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
          'Preview mode
          OverrideDisableChangesToDataOnServer = True
          MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Emails Not Sent in Preview Mode.  " + vbNewLine + _
               "Changes to data on the server have been disabled until you close and re-open the application.", MsgBoxStyle.OkOnly, Nothing)
          Me.DialogResult = DialogResult.OK
          Me.Close()
    End Sub
#Region "Click"
    Sub LLClick(ByVal Sender As Object, ByVal e As EventArgs)
        ' The tag holds the full path set in LoadAttachments; Process.Start hands it to the shell,
        ' which opens the file with its associated program.
        If Sender.Tag IsNot Nothing Then
            Process.Start(Sender.Tag)
        End If
    End Sub
#End Region

    Private Sub frmOnboardingEmailPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        txtEmailTo.Text = EmailToUsed
        txtCCTo.Text = EmailCCUsed
        txtSubject.Text = EmailSubjectUsed
        pnlAttachments.Controls.Clear()

        If EmailAttachments Is Nothing Then
            pnlAttachments.Visible = True
        Else
            pnlAttachments.Visible = True 'When Preview, this is our debug friend, but can be reset
            LoadAttachments()
        End If

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        'Dialog RESULT below must matched the cancel dialog result used so the form closes...
        'Preview mode
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Public Sub DelAttachment(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only the first entry equal to the clicked icon's path is removed; the panel is rebuilt
        ' whether or not a match was found.
        Dim i As Integer = EmailAttachments.IndexOf(CStr(sender.Tag))
        If i >= 0 Then
            EmailAttachments.RemoveAt(i)
        End If
        LoadAttachments()
    End Sub

    Public Sub LoadAttachments()
        ' Disposing a control removes it from its parent's collection, so disposing index 0
        ' repeatedly empties the panel and drops the old rows.
        Do While pnlAttachments.Controls.Count > 0
            pnlAttachments.Controls(0).Dispose()
        Loop
        pnlAttachments.BackColor = Color.White
        For i As Integer = 0 To EmailAttachments.Count - 1
            Dim FName As String = EmailAttachments.Item(i)
            ' Paths that no longer exist stay in the list but get no row.
            If My.Computer.FileSystem.FileExists(FName) Then
                Dim p As New Panel
                pnlAttachments.Controls.Add(p)
                p.Dock = DockStyle.Top
                p.Height = 20

                Dim PbIcon As New PictureBox
                AddHandler PbIcon.Click, AddressOf DelAttachment
                PbIcon.Image = AppResources.ImageResources.Deleteicon16
                PbIcon.Tag = FName
                ' The icon is square at the row height, 20 by 20, and docks to the right edge.
                PbIcon.Size = New Size(p.Height, p.Height)
                PbIcon.SizeMode = PictureBoxSizeMode.CenterImage
                p.Controls.Add(PbIcon)
                PbIcon.Dock = DockStyle.Right

                Dim LL As New LinkLabel
                LL.AutoSize = True
                LL.Dock = DockStyle.Fill
                ' Only the text after the last backslash is shown, so C:\Docs\Offer.pdf appears as
                ' Offer.pdf; a path with no backslash shows whole.
                Dim FileNames() As String = FName.Split("\"c)
                LL.Text = FileNames(FileNames.Length - 1)
                LL.Tag = FName
                AddHandler LL.Click, AddressOf LLClick
                p.Controls.Add(LL)
                ' Bringing the Fill label to the front makes it dock last, so it takes only the
                ' space left of the icon.
                LL.BringToFront()
            End If
        Next
    End Sub

    Private Sub btnAddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAttachment.Click
        Using x As New OpenFileDialog
            x.Multiselect = True
            ' Cancelling the file dialog leaves the list and panel untouched.
            If x.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            Dim Filenames() As String = x.FileNames
            For Each fn As String In Filenames
                If EmailAttachments Is Nothing Then EmailAttachments = New List(Of String)
                ' Paths already attached are skipped, so picking the same file again adds no
                ' second row.
                If EmailAttachments.Contains(fn) Then Continue For
                EmailAttachments.Add(fn)
            Next
        End Using
        LoadAttachments()
    End Sub

End Class
End Namespace
