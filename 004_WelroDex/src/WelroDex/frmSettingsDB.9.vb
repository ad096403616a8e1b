' Lets the user edit the connection details of the row selected in the settings file list, then
' writes the edited values back into that row. LoadCompanySelection reads format-specific values
' from fixed sub-item columns. For MYOB cloud, KeyPay and Reckon One it first fetches the
' available company files. It then hands everything to a company dialog and stores the dialog's
' results in the same columns it read from. A Viewpoint secret is kept in SettingValues under the
' row's Tag instead of in a visible column. ApplyMyobCloudDefaults sets or clears chkNoNegOne
' depending on whether MYOB cloud is in use.
Imports AppSettings
Imports MessageDialogs
Imports Payroll.Integration

Namespace WelroDex
Partial Public Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    Private Sub LoadCompanySelection()

        ' With no selected row, the method shows a message and returns before reading any column.
        If lvwFiles.SelectedItems.Count <= 0 Then
            MessageBoxCompat.ShowMessage(Me, CStr(LookUpById(394654)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim strCompanyURL As String = ""
        Dim strAuthID As String = ""
        Dim strAuthSecret As String = ""

        ' MYOB Advanced API rows keep the URL, auth ID and secret in columns 2 to 4, so column 3
        ' is also read below as the job number.
        If mPayrollFormat = enmPayrollFormat.MYOB_ADVANCED_API Then
            strCompanyURL = lvwFiles.SelectedItems(0).SubItems(2).Text
            strAuthID = lvwFiles.SelectedItems(0).SubItems(3).Text
            strAuthSecret = lvwFiles.SelectedItems(0).SubItems(4).Text
        End If

        Dim strFileName As String = lvwFiles.SelectedItems(0).SubItems(1).Text
        Dim strJobNumber As String = ""
        ' SAASU rows never supply a job number, so it stays empty; the write-back also stops
        ' before column 3 for SAASU.
        If mPayrollFormat <> enmPayrollFormat.SAASU Then
            strJobNumber = lvwFiles.SelectedItems(0).SubItems(3).Text
        End If

        Dim strPassword As String = ""

        ' These branches override the defaults read above, and only the first one that matches
        ' applies, so Taldetec is tested before Xero.
        If mPayrollFormat = enmPayrollFormat.TALDETEC_CROSS_CHARGING Then
            strFileName = lvwFiles.SelectedItems(0).SubItems(2).Text
            strJobNumber = lvwFiles.SelectedItems(0).SubItems(1).Text
        ElseIf _comodMain.UsingXero(mRunningParallel) Then
            strFileName = lvwFiles.SelectedItems(0).SubItems(1).Text
            strJobNumber = lvwFiles.SelectedItems(0).SubItems(2).Text
        ElseIf mPayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
            strPassword = lvwFiles.SelectedItems(0).SubItems(4).Text
        ElseIf mPayrollFormat = enmPayrollFormat.COMPANION_SOFTWARE Then
            strJobNumber = lvwFiles.SelectedItems(0).SubItems(2).Text
            ' Column 3 is cleared as soon as the dialog is prepared, so it stays empty even if the
            ' user later cancels.
            lvwFiles.SelectedItems(0).SubItems(3).Text = ""
        ElseIf mPayrollFormat = enmPayrollFormat.VIEWPOINT Then
            strCompanyURL = lvwFiles.SelectedItems(0).SubItems(1).Text
            strAuthID = lvwFiles.SelectedItems(0).SubItems(2).Text
            ' A missing key leaves the secret empty, as it is for a row that has never been saved.
            If SettingValues.ContainsKey(CStr(lvwFiles.SelectedItems(0).Tag)) Then
                strAuthSecret = SettingValues(CStr(lvwFiles.SelectedItems(0).Tag))
            End If
        End If

        ' The list stays empty for formats that do not fetch one, and it is passed to the dialog
        ' either way.
        Dim mMYOBCompanyFiles As New List(Of MYOB._CompanyFileList.Item)

        If _comodMain.UsingMYOBCloud(mRunningParallel) Then

            ' Login details must be set before GetCompanyFileList is called. The IP text is sent
            ' only when chkMYOBIP is checked, and the inverse of that box is passed as a separate
            ' flag.
            MYOB.SetLoginDetails(Me, mPayrollFormat, DirectCast(GetMyobEmailBox(Me), TextBox).Text, txtMyMYOBPassword.Text, Not chkMYOBIP.Checked, chkXeroManual.Checked, DirectCast(GetMaxTimeoutCheck(Me), uctGroupCheck).Checked, Convert.ToInt32(DirectCast(GetMaxTimeoutUpDown(Me), NumericUpDown).Value), If(chkMYOBIP.Checked, DirectCast(GetMyobIpBox(Me), TextBox).Text, ""))

            Dim strError As String = ""
            If Not (MYOB.GetCompanyFileList(Me, mPayrollFormat, strError, True)) Then
                MessageBoxCompat.ShowMessage(Me, strError, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            ' Takes the list that GetCompanyFileList has just filled.
            mMYOBCompanyFiles = MYOB.CompanyFiles

        ElseIf mPayrollFormat = enmPayrollFormat.KEYPAY OrElse mPayrollFormat = enmPayrollFormat.KEYPAY_TIMES Then

            Dim strUserID As String = DirectCast(GetUserIdBox(Me), TextBox).Text

            ' When prompting is on, the dialog's user ID replaces the typed one; cancelling there
            ' abandons the edit with the row unchanged.
            If DirectCast(GetPromptCheck(Me), CheckBox).Checked Then
                'Get credentials
                Dim frmPromptCred As New frmPromptCred(mPayrollFormat)
                frmPromptCred.ShowDialog(Me)

                If frmPromptCred.retCancelled Then Exit Sub

                strUserID = frmPromptCred.retUserID
            End If

            'Retrieve all businesses with this user included
            Dim strError As String = ""
            ' A non-empty return is error text; an empty string means the company info was
            ' accepted.
            strError = KeyPay.SetCompanyInfo(Me, strUserID, "", chkXeroManual.Checked)
            If strError <> "" Then
                ShowMessageBox(Me, strError, LookUpById(5122))
                Exit Sub
            End If

            If Not KeyPay.GetBusinesses(Me, strError, mMYOBCompanyFiles) Then
                MessageBoxCompat.ShowMessage(Me, strError, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

        ElseIf mPayrollFormat = enmPayrollFormat.RECKON_ONE Then

            Dim strUserID As String = DirectCast(GetMyobEmailBox(Me), TextBox).Text
            ' The password always comes from the text box; the prompt dialog only replaces the
            ' user ID.
            Dim strReckonPassword As String = txtMyMYOBPassword.Text

            If DirectCast(GetPromptCheck(Me), CheckBox).Checked Then
                'Get credentials
                Dim frmPromptCred As New frmPromptCred(mPayrollFormat)
                frmPromptCred.ShowDialog(Me)

                If frmPromptCred.retCancelled Then Exit Sub

                strUserID = frmPromptCred.retUserID
            End If

            Dim strError As String = ""
            ' The token is ensured before SetCompanyInfo and GetBooks use it.
            ReckonApiBridge.EnsureReckonToken(Me, "")

            'Get list of company files
            strError = Reckon_One.SetCompanyInfo(Me, strUserID, strReckonPassword, "", chkXeroManual.Checked)
            If strError <> "" Then
                ShowMessageBox(Me, strError, LookUpById(5122))
                Exit Sub
            End If

            If Not Reckon_One.GetBooks(Me, strError, mMYOBCompanyFiles) Then
                MessageBoxCompat.ShowMessage(Me, strError, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

        End If

        Dim frmCompany As frmSettingsDBCompany
        ' Both dialog classes receive the same values, but the new-look dialog takes the row text
        ' as its first argument.
        If ControlHelpers.CaptureInProgress Then
            frmCompany = New frmNewLookSettingsDBCompany(lvwFiles.SelectedItems(0).Text, mRunningParallel, mPayrollFormat, mMappings.MYOB, strFileName, strJobNumber, strCompanyURL, strAuthID, strAuthSecret, strPassword, mMYOBCompanyFiles, chkMYOBIP.Checked, CStr(lvwFiles.SelectedItems(0).Tag))
        Else
            frmCompany = New frmSettingsDBCompany(mRunningParallel, mPayrollFormat, mMappings.MYOB, lvwFiles.SelectedItems(0).Text, strFileName, strJobNumber, strCompanyURL, strAuthID, strAuthSecret, strPassword, mMYOBCompanyFiles, chkMYOBIP.Checked, CStr(lvwFiles.SelectedItems(0).Tag))
        End If
        frmCompany.ShowDialog(Me)

        ' On cancel, the row and SettingValues keep their old values.
        If frmCompany.retCancelled Then Exit Sub

        ' Taldetec keeps the job number in column 1 and the file name in column 2, the reverse of
        ' most formats.
        If mPayrollFormat = enmPayrollFormat.TALDETEC_CROSS_CHARGING Then
            lvwFiles.SelectedItems(0).SubItems(1).Text = frmCompany.retJobNumber
            lvwFiles.SelectedItems(0).SubItems(2).Text = frmCompany.retFileName
        ElseIf _comodMain.UsingXero(mRunningParallel) Then
            lvwFiles.SelectedItems(0).SubItems(1).Text = frmCompany.retFileName
            lvwFiles.SelectedItems(0).SubItems(2).Text = frmCompany.retJobNumber
        ElseIf mPayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
            lvwFiles.SelectedItems(0).SubItems(1).Text = frmCompany.retFileName
            lvwFiles.SelectedItems(0).SubItems(3).Text = frmCompany.retJobNumber
        ElseIf mPayrollFormat = enmPayrollFormat.COMPANION_SOFTWARE Then
            lvwFiles.SelectedItems(0).SubItems(2).Text = frmCompany.retJobNumber
        ElseIf mPayrollFormat = enmPayrollFormat.MYOB_ADVANCED_API Then
            lvwFiles.SelectedItems(0).SubItems(1).Text = frmCompany.retFileName
            lvwFiles.SelectedItems(0).SubItems(2).Text = frmCompany.retCompanyURL
            lvwFiles.SelectedItems(0).SubItems(3).Text = frmCompany.retAuthID
            lvwFiles.SelectedItems(0).SubItems(4).Text = frmCompany.retAuthSecret
        ElseIf mPayrollFormat = enmPayrollFormat.VIEWPOINT Then
            lvwFiles.SelectedItems(0).SubItems(1).Text = frmCompany.retCompanyURL
            lvwFiles.SelectedItems(0).SubItems(2).Text = frmCompany.retAuthID
            ' The Viewpoint secret is not shown in column 3; it is stored only in SettingValues
            ' under the row's Tag.
            lvwFiles.SelectedItems(0).SubItems(3).Text = ""

            If Not SettingValues.ContainsKey(CStr(lvwFiles.SelectedItems(0).Tag)) Then
                ' An empty entry is added for a new Tag so the assignment below always finds the
                ' key.
                SettingValues.Add(CStr(lvwFiles.SelectedItems(0).Tag), "")
            End If
            SettingValues(CStr(lvwFiles.SelectedItems(0).Tag)) = frmCompany.retAuthSecret
        Else
            lvwFiles.SelectedItems(0).SubItems(1).Text = frmCompany.retFileName
            ' SAASU rows update only the file name.
            If mPayrollFormat = enmPayrollFormat.SAASU Then Exit Sub
            lvwFiles.SelectedItems(0).SubItems(3).Text = frmCompany.retJobNumber
        End If

    End Sub

    ''' <summary>
    ''' For MYOB cloud, the option is forced on and locked. When chkMYOBIP is checked, it is left
    ''' untouched. Otherwise it is unchecked, but it is not re-enabled here.
    ''' </summary>
    Private Sub ApplyMyobCloudDefaults(ByVal sender As Object, ByVal e As EventArgs)
        If _comodMain.UsingMYOBCloud(mRunningParallel) Then
            chkNoNegOne.Checked = True
            chkNoNegOne.Enabled = False
        ElseIf chkMYOBIP.Checked Then
        Else
            chkNoNegOne.Checked = False
        End If
    End Sub
End Class
End Namespace
