' Ties a custom-question grid, a prompt-section dropdown and an attachment list to the controls
' that edit an onboarding configuration. Selecting a grid row copies that row's values into the
' prompt editing fields, and a few small handlers enable or show panels as checkboxes and the
' prompt type change. `_files` is shared state: `SelectAttachments` and `DelAttachment` change it,
' and each then calls `LoadAttachments`, which rebuilds the attachment panel from it.
' `AddPromptSection` adds to `_promptSections`, then refreshes the dropdown through
' `LoadSectionDropDown` and the grid through `LoadPromptsGrid`.
Imports Helpers2
Imports MessageDialogs
Imports WelroDex.Staff_OnBoarding

Namespace WelroDex
Partial Public Class frmOnboardingConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Full paths of the chosen attachments. It is created only in `SelectAttachments`, while
    ''' `DelAttachment` and `LoadAttachments` use it directly, so it must exist before either of
    ''' them runs.
    ''' </summary>
    Private _files As List(Of String)

    Private Sub ShowSelectedQuestion(sender As Object, e As EventArgs)
        Dim r As Integer
        Dim currow As C1.Win.C1FlexGrid.Row
        Dim pnew As String 'prompt section text
        Dim pval As String 'prompt section value

        r = grdCustomQuestions.Row
        If r < 0 Then Return
        currow = grdCustomQuestions.Rows(r)
        ' The old row's values are cleared first so that none are left behind when this row is
        ' missing some of them.
        ClearPromptFields(Nothing, Nothing)

        pval = CStr(grdCustomQuestions(grdCustomQuestions.Row, "SectionID"))
        If pval Is Nothing Then Return
        cmbCustomPromptSections.SelectedValue = pval

        ' Node rows are group headers. Their text looks like "Section: Benefits". `Len("Section:
        ' ")` is 9, so `Mid` starting at position 9 gives " Benefits", and `Trim` leaves
        ' "Benefits".
        If currow.IsNode Then
            pnew = CStr(currow.Node.Data)
            pnew = Mid(pnew, Len("Section: ")).Trim()
            cmbCustomPromptSections.SelectedItem = pnew
            Return
        End If

        chkSectionEnabled.Checked = CBool(currow("sEnabled"))
        cmbCustomPromptSections.SelectedItem = currow("Section")
        numUD.Value = CDec(currow("SectionSeq"))
        txtPromptId.Text = CStr(currow("PromptID"))
        txtCustomPrompt.Text = CStr(currow("Reply"))
        cmbPromptType.SelectedItem = CType(CInt(currow("IType")), UserPrompt.eOnboardingInputTypes)
        chkCustomPromptEnabled.Checked = CBool(currow("Enabled"))
        txtCustomPromptSeq.Text = CStr(currow("Seq"))
        txtUserPromptOptionList.Text = CStr(currow("Options"))
        ' The option list is shown only when the prompt type is `Option_List`.
        ' `UpdateOptionListVisibility` repeats this test when the type changes.
        pnlOptionList.Visible = cmbPromptType.SelectedValue = UserPrompt.eOnboardingInputTypes.Option_List

        pnlpromptbuttons.Enabled = True
        grdCustomQuestions.Row = r

    End Sub
    Private Sub UpdateSectionVisibility(sender As Object, e As EventArgs)
        scCustomQuestions.Enabled = chkCustomPrompts.Checked
    End Sub

    Private Sub UpdateOptionListVisibility(sender As Object, e As EventArgs)
        pnlOptionList.Visible = cmbPromptType.SelectedValue = UserPrompt.eOnboardingInputTypes.Option_List
    End Sub

    Private Sub SelectAttachments(sender As Object, e As EventArgs) Handles btnAddAttachment.Click
        Dim filze As String() 'chosen files
        Dim fpath As String 'the chosen file path
        Dim fname As String 'an attached file
        Dim flen As Int64 'length of all attached files
        Dim maxlen As Int32 = 40000000 '40 MB max
        Dim i As Integer

        Using diag As New OpenFileDialog
            diag.Multiselect = True
            If diag.ShowDialog <> DialogResult.OK Then Exit Sub
            filze = diag.FileNames
        End Using

        flen = 0
        If IsNothing(_files) Then
            _files = New List(Of String)
        End If

        ' Starts the running total from the attachments already listed. Any whose files no longer
        ' exist add nothing.
        For Each fname In _files
            If My.Computer.FileSystem.FileExists(fname) Then
                flen += My.Computer.FileSystem.GetFileInfo(fname).Length
            End If
        Next

        i = 0
        Do While i < filze.Length
            fpath = filze(i)
            ' A path that is already attached is skipped and its size is not counted again.
            If _files.Contains(fpath) Then
                i += 1
                Continue Do
            End If
            flen += My.Computer.FileSystem.GetFileInfo(fpath).Length
            ' A file is accepted only if the new total stays under 40,000,000 bytes and the file
            ' itself is at most 5,000,000 bytes. For example, with 38,000,000 bytes already
            ' attached, a 3,000,000-byte file brings the total to 41,000,000, so it is rejected
            ' and its length is subtracted again.
            If flen < maxlen AndAlso My.Computer.FileSystem.GetFileInfo(fpath).Length <= 5000000 Then
                If Not _files.Contains(fpath) Then _files.Add(fpath)
            Else
                MessageBoxCompat.ShowMessage(Me, fpath & " Is too large.", MsgBoxStyle.OkOnly, Nothing)
                flen -= My.Computer.FileSystem.GetFileInfo(fpath).Length
            End If

            i += 1
        Loop

        Call LoadAttachments()

        If flen > maxlen Then
            ' `maxlen \ 1000000` uses integer division, which gives 40 for the message.
            MessageBoxCompat.ShowMessage(Me, "Total size of attachments exceeds maximum of " & (maxlen \ 1000000).ToString() & " MB. File cannot be attached", MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    Public Sub DelAttachment(sender As Object, e As EventArgs)
        Dim idx As Integer

        ' The Tag holds the full path that `LoadAttachments` stored on the delete icon, so it
        ' matches an entry in `_files`.
        idx = _files.IndexOf(CStr(sender.Tag))
        If idx >= 0 Then _files.RemoveAt(idx)
        Call LoadAttachments()
    End Sub

    Public Sub LoadAttachments()
        Dim i As Integer
        Dim AttchCount As Integer
        Dim fn As String
        Dim pnlAttach As Panel
        Dim lblAttach As LinkLabel
        Dim imgDel As PictureBox

        ' Disposing a control also removes it from `Controls`, so the loop stops once the panel is
        ' empty.
        Do While pnlAttachments.Controls.Count > 0
            pnlAttachments.Controls(0).Dispose()
        Loop
        pnlAttachments.BackColor = Color.White
        AttchCount = _files.Count - 1
        i = 0
        Do While i <= AttchCount
            fn = _files(i)
            ' Paths whose files have gone are not drawn, but they stay in `_files`.
            If My.Computer.FileSystem.FileExists(fn) Then
                pnlAttach = New Panel
                pnlAttachments.Controls.Add(pnlAttach)
                pnlAttach.Dock = DockStyle.Top
                pnlAttach.Height = 20
                imgDel = New PictureBox
                AddHandler imgDel.Click, AddressOf DelAttachment
                imgDel.Image = My.Resources.GreyRemove
                imgDel.Tag = fn
                imgDel.Size = New Size(pnlAttach.Height, pnlAttach.Height)
                imgDel.SizeMode = PictureBoxSizeMode.CenterImage
                pnlAttach.Controls.Add(imgDel)
                ' The icon is docked right at 20 by 20 pixels. `BringToFront` on the label makes
                ' it dock last, so `Fill` takes the width left beside the icon.
                imgDel.Dock = DockStyle.Right
                lblAttach = New LinkLabel
                lblAttach.AutoSize = True
                lblAttach.Dock = DockStyle.Fill
                ' The label shows only the text after the last backslash, while its Tag keeps the
                ' full path for `LLClick`.
                Dim path() As String = fn.Split("\"c)
                Dim fname As String = path(path.Length - 1)
                lblAttach.Text = fname
                lblAttach.Tag = fn
                AddHandler lblAttach.Click, AddressOf LLClick
                pnlAttach.Controls.Add(lblAttach)
                lblAttach.BringToFront()
            End If

            i += 1
        Loop
    End Sub
    Sub LLClick(Sender As Object, e As EventArgs)
        If Sender.Tag IsNot Nothing Then Process.Start(Sender.Tag)
    End Sub
    Private Sub NoOpHandler(sender As Object, e As EventArgs)

    End Sub

    Private Sub SyncReplyToText(sender As Object, e As EventArgs)
        ' Reply-to is filled from the first contact email only while it is empty, so a typed
        ' address is never overwritten.
        If txtReplyTo.Text = "" Then
            txtReplyTo.Text = txtEmpContact1Email.Text
        End If
    End Sub
    Private Sub AddPromptSection(sender As Object, e As EventArgs) Handles btnNewSection.Click
        Dim newsec As String
        Dim replied As Boolean
        ' An empty reply, or "CANCEL" in any letter case, stops without adding anything.
        newsec = SkinModule.PromptInput("Enter a name for the new section", "New Section", "CANCEL")
        If newsec = "" Then Exit Sub
        If newsec.ToUpper = "CANCEL".ToUpper Then Exit Sub
        ' Formal case is applied before the duplicate check, so names are compared in that form. A
        ' name already in `_promptSections` adds nothing.
        newsec = _formatUtils.FormalCase(newsec)
        replied = True
        ClearPromptFields(sender, e)
        If _promptSections.ContainsKey(newsec) Then
            replied = False
        End If
        If Not replied Then Exit Sub
        ' `newsec` now holds the new section's ID, so the dropdown can select the new section once
        ' it is rebuilt.
        newsec = _promptSections.Add(newsec).SectionID
        LoadSectionDropDown(newsec)
        LoadPromptsGrid(_promptSections)
        pnlpromptbuttons.Enabled = True
        btnDeleteSection.Enabled = True
        chkSectionEnabled.Checked = True
        numUD.Value = 1

    End Sub
    ''' <summary>
    ''' Rebinds `cmbCustomPromptSections` to a dictionary of section ID to section text. The text is
    ''' displayed and the ID is the value. Two sections with the same ID would make `Dictionary.Add`
    ''' throw.
    ''' </summary>
    Sub LoadSectionDropDown(Optional ByVal PreserveValue As String = "")
        Dim promptsections As Dictionary(Of String, String)
        Dim numsections, index As Int64
        Dim promptlist As ComboBox

        promptsections = New Dictionary(Of String, String)
        numsections = _promptSections.Count - 1
        index = 0

        Do Until index > numsections

            promptsections.Add(_promptSections.Values(index).SectionID, _promptSections.Values(index).SectionText)

            index += 1
        Loop

        promptlist = cmbCustomPromptSections
        ' The data source is cleared before the member names change, and the new binding is set
        ' only after they are assigned.
        promptlist.DataSource = Nothing
        promptlist.DisplayMember = "Value"
        promptlist.ValueMember = "Key"
        promptlist.DataSource = New BindingSource(promptsections, Nothing)

        ' With the default empty argument, the dropdown keeps whatever item the new binding
        ' selects.
        If PreserveValue <> "" Then
            promptlist.SelectedValue = PreserveValue
        End If

    End Sub

End Class
End Namespace
