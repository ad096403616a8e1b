' Checks the payroll connection settings on this form and then opens the mapping dialog for a
' chosen pay group batch or site. GetLogin validates according to mPayrollFormat. For MYOB it
' requires a driver, for the ATTACHE formats it requires every listed file to exist, and for the
' cloud formats it logs in to each company file in turn. OnChooseSiteClick runs GetLogin first,
' then works out the site name and company file and gathers credentials before constructing
' frmSettingsDBMap. Each lvwFiles item holds its path in sub-item 1 and a site lookup value in its
' Tag. RefreshConnectionCombo keeps cboConnect and butPickSite in step with chkPremier.
Imports WelroDex.MYOB

Namespace WelroDex
Partial Public Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows a message and returns False at the first failed check. Formats not named in the Select
    ''' Case skip all checks and return True.
    ''' </summary>
    Private Function GetLogin(sForm As Form) As Boolean
        Dim bGoodLogin As Boolean
        Dim f As modEnums.enmPayrollFormat = mPayrollFormat
        Dim sUserName As String, sPassWord As String
        Dim iThisCompany As Integer
        Dim sError As String
        Dim sFileNames As String
        Dim iFile As Integer

        Select Case f
            Case modEnums.enmPayrollFormat.MYOB
                If mPayrollFormat = modEnums.enmPayrollFormat.MYOB Then
                    If cboDriver.Text.Trim() = "" Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookUpById(394326)), MsgBoxStyle.OkOnly, Nothing)
                        bGoodLogin = False
                        Return bGoodLogin
                    End If
                End If

            Case modEnums.enmPayrollFormat.ATTACHE, modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE
                sFileNames = ""
                ' Each listed path is checked on disk. For ATTACHE a suffix from LookUpById is
                ' appended to the path, while ATTACHE_SINGLE_FILE uses the path as it is. The
                ' display text of each missing file is appended after a separator string.
                For iFile = 0 To lvwFiles.Items.Count - 1
                    If Not My.Computer.FileSystem.FileExists(CStr(lvwFiles.Items(iFile).SubItems(1).Text & IIf(mPayrollFormat = modEnums.enmPayrollFormat.ATTACHE, LookUpById(394386), ""))) Then
                        sFileNames = sFileNames & CStr(LookUpById(4824)) & lvwFiles.Items(iFile).Text
                    End If
                Next
                ' All missing files are reported together in one message rather than one at a
                ' time.
                If sFileNames <> "" Then
                    lvwFiles.Focus()
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookUpById(394416)) & msPayFormat & StringTable.StringTable.GetMessageText(394458) & sFileNames, MsgBoxStyle.OkOnly, Nothing)
                    bGoodLogin = False
                    Return bGoodLogin
                End If

            Case modEnums.enmPayrollFormat.MYOB_CLOUD, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                ' Login details are registered before the loop below, because SelectCompanyFile is
                ' then called for each file. The IP text is passed only when chkMYOBIP is checked,
                ' and the negated checkbox is passed as its own argument.
                modMYOBAPI.SetLoginDetails(sForm, mPayrollFormat, txtMyMYOBEmail.Text, txtMyMYOBPassword.Text, chkMYOBIP.Checked = False, chkXeroManual.Checked, chkPrompt.Checked, CInt(updMaxTimeoutMYOB.Value), If(chkMYOBIP.Checked, txtMYOBIP.Text, ""))

                sUserName = txtUserID.Text
                sPassWord = txtPassword.Text
                ' When prompting is on, the dialog's credentials replace the ones typed on this
                ' form. Cancelling the dialog fails the login.
                If chkPrompt.Checked Then
                    Dim f0 As New frmPromptCred(mPayrollFormat)
                    f0.ShowDialog(Me)
                    If f0.retCancelled Then
                        bGoodLogin = False
                        Return bGoodLogin
                    End If
                    sUserName = f0.retUserID
                    sPassWord = f0.retPassword
                End If

                ' Company files are selected in list order, and the last argument is True only for
                ' the final item. The first failure stops the loop and shows the error text that
                ' SelectCompanyFile produced.
                For iThisCompany = 0 To lvwFiles.Items.Count - 1
                    sError = ""
                    If Not modMYOBAPI.SelectCompanyFile(Me, mPayrollFormat, lvwFiles.Items(iThisCompany).SubItems(1).Text, sUserName, sPassWord, sError, iThisCompany = lvwFiles.Items.Count - 1) Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, sError, MsgBoxStyle.OkOnly, Nothing)
                        bGoodLogin = False
                        Return bGoodLogin
                    End If
                Next
        End Select

        bGoodLogin = True
        Return bGoodLogin
    End Function

    Private Sub OnChooseSiteClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim sBatch As String
        Dim sName As String
        Dim sCompanyFile As String
        Dim sUserName As String
        Dim sPassWord As String
        Dim frm As frmPickWithScroll
        Dim frmSites As frmPickWithScroll
        Dim frmLogin As frmPromptCred
        Dim iIndex As Integer
        Dim iNewIndex As Integer
        Dim sBatchName As String

        ' Nothing else runs unless the format checks and logins in GetLogin succeed.
        If Not GetLogin(Me) Then Return

        sBatch = ""
        sName = ""
        ' The first site's name is the default, and an empty site list leaves the name empty.
        Try
            sName = _comodFiles.GarviDex.Sites(0).SiteName
        Catch
            sName = ""
        End Try
        sCompanyFile = ""
        ' The first file's path is the default company file, and it stays in use if no batch or
        ' site choice replaces it.
        If lvwFiles.Items.Count > 0 Then sCompanyFile = lvwFiles.Items(0).SubItems(1).Text

        ' Batch mode is checked first, so it wins when both batch and site modes are on.
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then
            Dim saBatches As List(Of String)
            saBatches = _comodFiles.GarviDex.GetPayGroupBatchNames

            Dim lstItems As New List(Of frmPickWithScroll.clsItem)
            For i As Integer = 0 To saBatches.Count - 1
                lstItems.Add(New frmPickWithScroll.clsItem(saBatches(i), saBatches(i)))
            Next

            ' Batch names serve as both the display text and the key.
            frm = New frmPickWithScroll("Choose Pay Group Batch", lstItems, True)
            frm.ShowDialog(Me)
            If frm.retCancelled Then Return
            sBatch = frm.retChoice

            'need to find a company file whose site matches this batch...
            For i As Integer = 0 To lvwFiles.Items.Count - 1
                ' Each list item's Tag is resolved to a site index through a member called by
                ' name, and items that resolve to -1 are skipped.
                iIndex = CInt(CallByName(_comodFiles.GarviDex.Sites, CStr(LookUpById(16690)), CallType.Get, lvwFiles.Items(i).Tag))
                If iIndex <> -1 Then
                    sName = _comodFiles.GarviDex.Sites(iIndex).SiteName
                    sBatchName = _comodFiles.GarviDex.Sites(iIndex).PayGroupBatch
                    ' A site with SeparatePayrollForMainSite set takes its main site's name and
                    ' batch. For example, a site pointing to main site A, whose batch is North,
                    ' matches when North is chosen. If the main site is not found, the site keeps
                    ' its own values.
                    If _comodFiles.GarviDex.Sites(iIndex).SeparatePayrollForMainSite <> "" Then
                        'this is a fake site... need to get the main site!
                        iNewIndex = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(iIndex).SeparatePayrollForMainSite)
                        If iNewIndex <> -1 Then
                            sName = _comodFiles.GarviDex.Sites(iNewIndex).SiteName
                            sBatchName = _comodFiles.GarviDex.Sites(iNewIndex).PayGroupBatch
                        End If
                    End If
                    ' The first match wins. With no match the company file stays the default, but
                    ' sName holds the last site examined.
                    If sBatchName = sBatch Then
                        sCompanyFile = lvwFiles.Items(i).SubItems(1).Text
                        Exit For
                    End If
                End If
            Next
        ElseIf _comodFiles.GarviDex.MYOBBySite Then
            Dim lstSites As New List(Of frmPickWithScroll.clsItem)
            For i As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                'if this has a separate payroll for main site, skip it here...
                If _comodFiles.GarviDex.Sites(i).SeparatePayrollForMainSite <> "" Then Continue For
                ' The key is the site's index as text, which is converted back with CInt below.
                lstSites.Add(New frmPickWithScroll.clsItem(_comodFiles.GarviDex.Sites(i).FullSiteName, CStr(i)))
            Next

            frmSites = New frmPickWithScroll("Choose Site", lstSites, True)
            frmSites.ShowDialog(Me)
            If frmSites.retCancelled Then Return

            Dim sCompany As String = ""
            Dim oAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced = Nothing
            ' The site name changes to the chosen site once its company is resolved.
            If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, mMappings.MYOB, _comodFiles.GarviDex.Sites(CInt(frmSites.retChoiceKey)).SiteName, sCompanyFile, sCompany, False, False, oAdvanced) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookUpById(394592)) & frmSites.retChoice & StringTable.StringTable.GetMessageText(17374), MsgBoxStyle.OkOnly, Nothing)
                Return
            End If
            sName = _comodFiles.GarviDex.Sites(CInt(frmSites.retChoiceKey)).SiteName
        End If

        ' Credentials are gathered again here, separately from the prompt in GetLogin, so they can
        ' reach the mapping form.
        sUserName = txtUserID.Text
        sPassWord = txtPassword.Text
        If chkPrompt.Checked Then
            frmLogin = New frmPromptCred(mPayrollFormat)
            frmLogin.ShowDialog(Me)
            If frmLogin.retCancelled Then Return
            sUserName = frmLogin.retUserID
            sPassWord = frmLogin.retPassword
        End If

        ' The batch, site name, company file, credentials and connection options gathered above
        ' are all passed to the mapping form, and it is shown only if it has not already been
        ' disposed.
        Dim frmDB As New frmSettingsDBMap(mRunningParallel, mPayrollFormat, mMappings, sBatch, sName, chkPremier.Checked, chkEnterprise.Checked, cboConnect.Text, cboDriver.Text, sUserName, sPassWord, sCompanyFile, chkXeroManual.Checked, txtMyMYOBEmail.Text, txtMyMYOBPassword.Text, chkMYOBIP.Checked = False, If(chkMYOBIP.Checked, txtMYOBIP.Text, ""))
        If Not frmDB.IsDisposed Then frmDB.ShowDialog(Me)

    End Sub

    Private Sub OnRefreshSettings(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvwFiles.DoubleClick
        LoadCompanySelection()
    End Sub

    Private Sub RefreshConnectionCombo(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The site picker and the connection combo are usable only while Premier is checked.
        butPickSite.Enabled = chkPremier.Checked

        cboConnect.Enabled = chkPremier.Checked

        ' Makes sure the LookUpById(150000) entry sits at index 0, inserting it only once.
        If Not cboConnect.Items.Contains(LookUpById(150000)) Then
            cboConnect.Items.Insert(0, LookUpById(150000))
        End If

        ' With Premier off, the saved connect type is restored. If that throws, the index 0 entry
        ' ensured above is selected instead.
        If Not chkPremier.Checked Then
            Try
                cboConnect.Text = mMappings.MYOB.PremierConnectType
            Catch
                cboConnect.SelectedIndex = 0
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reloads the company selection the same way a double-click on the file list does.
    ''' </summary>
    Private Sub OnReloadSettings(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        LoadCompanySelection()
    End Sub

End Class
End Namespace
