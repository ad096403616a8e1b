' Event handlers for the payroll database settings form, which act on the form's payroll format
' and mappings. They open the payroll form that matches the format and enable, clear or hide the
' credential and connection controls as check boxes change. They also write the payroll program's
' column settings to the registry unless those values are already present. Column-order setup can
' first ask for a pay group batch and then hands that name to the column order form.
Namespace WelroDex
Partial Public Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    ' The three parts of the registry key under which the payroll program keeps its column
    ' settings: the software root, the extra segment on a 64-bit system, and the program's own
    ' path. The same key is read through these message ids by the other payroll setup code.
    Private Shared ReadOnly Property Attache_Reg_Intro As String
        Get
            ' The message id is resolved on each access, so the key text always follows the string
            ' table.
            Return StringTable.StringTable.GetMessageText(260792)
        End Get
    End Property

    ''' <summary>
    ''' Despite its name, this returns the extra key segment that is inserted between intro and
    ''' outro on a 64-bit system, not a flag.
    ''' </summary>
    Private Shared ReadOnly Property Is64Bit As String
        Get
            Return StringTable.StringTable.GetMessageText(260852)
        End Get
    End Property

    Private Shared ReadOnly Property Attache_Reg_Outro As String
        Get
            Return StringTable.StringTable.GetMessageText(260880)
        End Get
    End Property

    Private Sub OpenPayrollForm(sender As Object, e As System.EventArgs)

        ' Every other format goes to the second form, which also receives the format so that one
        ' form serves several formats.
        If mPayrollFormat = enmPayrollFormat.ATTACHE_SINGLE_FILE Then
            Dim frm As New frmAttache(mRunningParallel, mMappings)
            frm.ShowDialog(Me)
        Else
            Dim frm As New frmMeridian(mRunningParallel, mPayrollFormat, mMappings)
            frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub RefreshCredentialFields(sender As System.Object, e As System.EventArgs)

        ' The hosted formats keep their credential fields as they are, whatever the prompt box
        ' says.
        If mPayrollFormat = enmPayrollFormat.RECKON_HOSTED OrElse mPayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
            Exit Sub
        End If

        Me.txtUserID.Enabled = Not Me.chkPrompt.Checked
        Me.txtPassword.Enabled = Not Me.chkPrompt.Checked
        ' Clearing the text means no stored user id or password survives once prompting is chosen.
        If Me.chkPrompt.Checked Then
            Me.txtUserID.Text = ""
            Me.txtPassword.Text = ""
        End If
    End Sub

    Private Sub ApplyRegistrySettings(sender As Object, e As EventArgs)

        ' With the flag set, only one value is checked and written, named from the assembly name
        ' plus a message suffix; otherwise the two fixed value names below are handled together.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' GetValue returns "" when the value is absent. A stored DWord 11000 compares equal to
            ' the text "11000", so a value that is already set shows a message and writes nothing.
            If My.Computer.Registry.GetValue(Attache_Reg_Intro & If(Environment.Is64BitOperatingSystem, Is64Bit, "") & Attache_Reg_Outro, My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(261030), "") = "11000" Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(394772), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            Try
                My.Computer.Registry.SetValue(Attache_Reg_Intro & If(Environment.Is64BitOperatingSystem, Is64Bit, "") & Attache_Reg_Outro, My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(261030), 11000, Microsoft.Win32.RegistryValueKind.DWord)
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Setup complete. Please START Attaché Software and allocate position names to the new column. Do this for each of your groups." & My.Application.Info.AssemblyName, MsgBoxStyle.OkOnly, Nothing)
            Catch ex As Exception
                ' Any registry write failure, such as missing access rights, is shown to the user
                ' rather than thrown.
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            End Try
        Else
            ' Both values must already be 11000 to skip; if only one is set, both are written
            ' again.
            If My.Computer.Registry.GetValue(Attache_Reg_Intro & If(Environment.Is64BitOperatingSystem, Is64Bit, "") & Attache_Reg_Outro, "Main - Contractor", "") = "11000" AndAlso My.Computer.Registry.GetValue(Attache_Reg_Intro & If(Environment.Is64BitOperatingSystem, Is64Bit, "") & Attache_Reg_Outro, "BridaTo_Position", "") = "11000" Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(394772), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            Try
                My.Computer.Registry.SetValue(Attache_Reg_Intro & If(Environment.Is64BitOperatingSystem, Is64Bit, "") & Attache_Reg_Outro, "Main - Contractor", 11000, Microsoft.Win32.RegistryValueKind.DWord)
                My.Computer.Registry.SetValue(Attache_Reg_Intro & If(Environment.Is64BitOperatingSystem, Is64Bit, "") & Attache_Reg_Outro, "BridaTo_Position", 11000, Microsoft.Win32.RegistryValueKind.DWord)
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Setup complete. Please START Attaché Software and allocate position names to the new column. Do this for each of your groups." & My.Application.Info.AssemblyName, MsgBoxStyle.OkOnly, Nothing)
            Catch ex As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            End Try
        End If

    End Sub

    Private Sub UpdateXeroAuthControls(sender As Object, e As EventArgs)

        If mPayrollFormat = enmPayrollFormat.MYOB_CLOUD Then
            ' Each control is shown only while the manual check box is clear.
            Me.lblMyMYOBEmail.Visible = Not Me.chkXeroManual.Checked
            Me.txtMyMYOBEmail.Visible = Not Me.chkXeroManual.Checked
            Me.chkStoreCredentialsGlobally.Visible = Not Me.chkXeroManual.Checked

        ElseIf mPayrollFormat = enmPayrollFormat.XERO_API Then
            Me.lblUserId.Visible = Not Me.chkXeroManual.Checked
            Me.lblPassword.Visible = Not Me.chkXeroManual.Checked
            Me.txtUserID.Visible = Not Me.chkXeroManual.Checked
            Me.txtPassword.Visible = Not Me.chkXeroManual.Checked
            Me.chkStoreCredentialsGlobally.Visible = Not Me.chkXeroManual.Checked
            ' Only this branch stores the manual choice in the mappings; the other branch changes
            ' visibility alone.
            Me.mMappings.MYOB.UseManualXeroAuth = Me.chkXeroManual.Checked

        End If
    End Sub

    Private Sub LoadConnectionList(sender As Object, e As EventArgs)

        Me.lblConnect.Enabled = Me.chkEnterprise.Checked
        Me.cboConnect.Enabled = Me.chkEnterprise.Checked

        If Me.chkEnterprise.Checked Then
            ' This drops the blank first entry that the unchecked branch inserts, so a real
            ' connect type must be chosen.
            Me.cboConnect.Items.RemoveAt(0)
            Try
                ' If the stored connect type cannot be set as the text, the catch falls back to
                ' the first entry.
                Me.cboConnect.Text = mMappings.MYOB.PremierConnectType
            Catch ex As Exception
                Me.cboConnect.SelectedIndex = 0
            End Try
        Else
            ' The Contains check keeps repeated unchecking from stacking several blank entries.
            If Not Me.cboConnect.Items.Contains("") Then
                Me.cboConnect.Items.Insert(0, "")
            End If
            Me.cboConnect.SelectedIndex = 0
        End If
    End Sub

    Private Sub ConfigureTimesheetColumns(sender As Object, e As EventArgs)

        Dim batchName As String = ""

        ' Without both batch flags, batchName stays "" and the column order form opens for the
        ' whole current group.
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then
            Dim batchNames As List(Of String) = _comodFiles.GarviDex.GetPayGroupBatchNames()
            Dim items As New List(Of frmPickWithScroll.clsItem)
            For i As Integer = 0 To batchNames.Count - 1
                items.Add(New frmPickWithScroll.clsItem(batchNames(i), batchNames(i)))
            Next

            Dim frmPick As New frmPickWithScroll(StringTable.StringTable.GetMessageText(394530), items, True)
            frmPick.ShowDialog(Me)
            ' Cancelling the batch choice also skips the column order form.
            If frmPick.retCancelled Then Exit Sub

            batchName = frmPick.retChoice

            For j As Integer = 0 To Me.lvwFiles.Items.Count - 1
                ' Each list item's Tag is looked up among the sites; items with no matching site
                ' give -1 and are passed over.
                Dim siteIndex As Integer = _comodFiles.GarviDex.Sites.IndexOf(Me.lvwFiles.Items(j).Tag)
                If siteIndex <> -1 Then
                    Dim siteName = _comodFiles.GarviDex.Sites(siteIndex).SiteName
                    Dim siteBatch = _comodFiles.GarviDex.Sites(siteIndex).PayGroupBatch
                    If _comodFiles.GarviDex.Sites(siteIndex).SeparatePayrollForMainSite <> "" Then
                        Dim mainIndex As Integer = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(siteIndex).SeparatePayrollForMainSite)
                        If mainIndex <> -1 Then
                            Dim mainSiteName = _comodFiles.GarviDex.Sites(mainIndex).SiteName
                            Dim mainSiteBatch = _comodFiles.GarviDex.Sites(mainIndex).PayGroupBatch
                        End If
                    End If
                End If
            Next
        End If

        ' The column order form works on the current group, the chosen batch name, and the same
        ' mappings object the other handlers change.
        Dim frm As New frmTimesheetColumnOrder(_comodFiles.Groups.Current, batchName, mMappings.MYOB)
        frm.ShowDialog(Me)
    End Sub
End Class
End Namespace
