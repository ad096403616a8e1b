' Gathers everything the payroll database mapping dialog needs and then opens it: which payroll
' system to use, which site or pay group batch, which company file, and the sign-in details.
' Working settings come from _comodFiles through _comodMain.Clone and are switched to the parallel
' payroll configuration when the user picks it. A hidden ListView builds one row per site, holding
' its company file columns, and this table is then used to resolve the company file for the chosen
' batch or site. A cancel in any picker or prompt leaves the method without opening the mapping
' dialog. InitialiseForm resets the view state, reloads the main view and restores the normal
' cursor.
Namespace WelroDex
    Partial Public Class frmNewLookMain
        Inherits Form

        ''' <summary>
        ''' Each dialog runs in a fixed order: parallel payroll chooser, then the batch or site
        ''' picker, then the credential prompt, then frmNewLookSettingsDBMap. A Cancel at any step,
        ''' or a site with no matching company file, ends the method early.
        ''' </summary>
        Private Sub LoadSitesAndPayrollSettings()
            'check to see if they have a Parallel Payroll system
            Dim bFirstRunOK As Boolean = False
            Dim MooGarviDex As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
            Dim MooGlobal As clGlobalSettings
            Dim dlgResult As Windows.Forms.DialogResult
            Dim sParallelPayrollBatch As String
            Dim sSiteCode As String
            Dim strCompanyFileName As String
            Dim sCurrentMYOBUser As String
            Dim sCurrentMYOBPassword As String
            Dim sMyobEmail As String
            Dim sMyobPassword As String
            Dim lvItem As ListViewItem
            Dim iCoFile As Integer
            Dim lstBatchNames As List(Of String)
            Dim lstBatchItems As List(Of frmPickWithScroll.clsItem)
            Dim frmBatchPick As frmPickWithScroll
            Dim lstSiteItems As List(Of frmPickWithScroll.clsItem)
            Dim frmSitePick As frmPickWithScroll
            Dim iSite As Integer
            Dim iMainSite As Integer
            Dim sBatch As String
            Dim iCompanyFile As Integer
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim n As Integer

            ' Settings are read here, before MooGlobal is taken from _comodFiles.GlobalSettings on
            ' the next line.
            _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)

            MooGlobal = _comodMain.Clone(Of clGlobalSettings)(_comodFiles.GlobalSettings)

            ' The chooser's result sets the mode. Cancel aborts, No selects the parallel payroll,
            ' and any other result keeps the primary payroll, leaving bFirstRunOK False.
            If _comodFiles.GarviDex.RunningParallelPayrolls Then
                dlgResult = New frmNewLookParallelPayrollChooser().ShowDialog(Me)
                If dlgResult = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                If dlgResult = Windows.Forms.DialogResult.No Then
                    bFirstRunOK = True
                End If
            End If

            ' In parallel mode, PayrollFormat is replaced on the working MooGarviDex, and
            ' MooGlobal is rebuilt from the parallel form of the global settings. Every lookup
            ' below then uses the parallel company files.
            If bFirstRunOK Then
                MooGarviDex.PayrollFormat = MooGarviDex.ParallelPayrollFormat
                MooGlobal = CType(ToParallelSettings(_comodFiles.GlobalSettings), clGlobalSettings)
            End If

            sParallelPayrollBatch = ""
            sSiteCode = ""
            Try
                ' The Try covers an empty Sites list, where Sites(0) fails and sSiteCode stays "".
                sSiteCode = MooGarviDex.Sites(0).SiteName
            Catch ex As Exception
                sSiteCode = ""
            End Try
            strCompanyFileName = ""

            ' The ListView is never shown. It only holds one row per site so the company file can
            ' be read back later from SubItems(1). Its Tag holds the SiteName used to match rows
            ' to sites.
            Using lvSites As New ListView
                For i = 0 To MooGarviDex.Sites.Count - 1
                    With MooGlobal.MYOB
                        lvItem = lvSites.Items.Add(MooGarviDex.Sites(i).FullSiteName)
                        iCoFile = .IndexOfCompanyFile(MooGarviDex.Sites(i).SiteName)
                        ' A site with no company file of its own borrows the first company file
                        ' only while sSiteCode is still "". Otherwise its three columns stay
                        ' blank.
                        If iCoFile = -1 AndAlso sSiteCode = "" Then
                            If .CompanyFiles.Count > 0 Then
                                lvItem.SubItems.Add(.CompanyFiles(0).CompanyFile)
                                lvItem.SubItems.Add(MooGarviDex.Sites(0).PayGroupBatch)
                                lvItem.SubItems.Add(.CompanyFiles(0).JobNumber)
                            Else
                                lvItem.SubItems.Add("")
                                lvItem.SubItems.Add("")
                                lvItem.SubItems.Add("")
                            End If
                        ElseIf iCoFile <> -1 Then
                            ' Column order depends on the format. For TALDETEC_CROSS_CHARGING,
                            ' SubItems(1) holds the JobNumber rather than the CompanyFile, so the
                            ' later reads of SubItems(1) return the job number for that format.
                            If MooGarviDex.PayrollFormat = modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING Then
                                lvItem.SubItems.Add(.CompanyFiles(iCoFile).JobNumber)
                                lvItem.SubItems.Add(.CompanyFiles(iCoFile).CompanyFile)
                                lvItem.SubItems.Add("")
                            ElseIf _comodMain.UsingXero(bFirstRunOK) Then
                                lvItem.SubItems.Add(.CompanyFiles(iCoFile).CompanyFile)
                                lvItem.SubItems.Add(.CompanyFiles(iCoFile).JobNumber)
                                lvItem.SubItems.Add("")
                            Else
                                lvItem.SubItems.Add(.CompanyFiles(iCoFile).CompanyFile)
                                lvItem.SubItems.Add(MooGarviDex.Sites(i).PayGroupBatch)
                                lvItem.SubItems.Add(.CompanyFiles(iCoFile).JobNumber)
                            End If
                        Else
                            lvItem.SubItems.Add("")
                            lvItem.SubItems.Add("")
                            lvItem.SubItems.Add("")
                        End If
                        lvItem.Tag = MooGarviDex.Sites(i).SiteName
                    End With
                Next

                ' Taken from the first site row, if any. This is the default when no batch or
                ' site choice overrides it.
                If lvSites.Items.Count > 0 Then
                    strCompanyFileName = lvSites.Items(0).SubItems(1).Text
                End If

                ' When company files are split by pay group batch, the user picks a batch name.
                ' Each item uses the name as both its text and its key.
                If MooGarviDex.UsePayGroupBatches AndAlso MooGarviDex.MYOBByBatch Then
                    lstBatchNames = MooGarviDex.GetPayGroupBatchNames()
                    lstBatchItems = New List(Of frmPickWithScroll.clsItem)
                    For j = 0 To lstBatchNames.Count - 1
                        lstBatchItems.Add(New frmPickWithScroll.clsItem(lstBatchNames(j), lstBatchNames(j)))
                    Next
                    frmBatchPick = New frmPickWithScroll("", lstBatchItems, True)
                    frmBatchPick.ShowDialog(Me)
                    If frmBatchPick.retCancelled Then
                        Exit Sub
                    End If
                    sParallelPayrollBatch = frmBatchPick.retChoice

                    ' The first row whose effective batch equals the chosen batch supplies the
                    ' company file. sSiteCode is overwritten on each examined row. If no row
                    ' matches, strCompanyFileName keeps the first row's value.
                    For k = 0 To lvSites.Items.Count - 1
                        iSite = MooGarviDex.Sites.IndexOf(lvSites.Items(k).Tag)
                        If iSite <> -1 Then
                            sSiteCode = MooGarviDex.Sites(iSite).SiteName
                            sBatch = MooGarviDex.Sites(iSite).PayGroupBatch
                            ' A site whose payroll runs under a main site is judged by that main
                            ' site's batch and name. For example, if site B names main site A and
                            ' A's batch is "Weekly", picking "Weekly" matches B's row, and
                            ' sSiteCode becomes A's name.
                            If MooGarviDex.Sites(iSite).SeparatePayrollForMainSite <> "" Then
                                iMainSite = MooGarviDex.Sites.IndexOf(MooGarviDex.Sites(iSite).SeparatePayrollForMainSite)
                                If iMainSite <> -1 Then
                                    sSiteCode = MooGarviDex.Sites(iMainSite).SiteName
                                    sBatch = MooGarviDex.Sites(iMainSite).PayGroupBatch
                                End If
                            End If
                            If sBatch = sParallelPayrollBatch Then
                                strCompanyFileName = lvSites.Items(k).SubItems(1).Text
                                Exit For
                            End If
                        End If
                    Next

                ElseIf MooGarviDex.MYOBBySite Then
                    lstSiteItems = New List(Of frmPickWithScroll.clsItem)
                    For n = 0 To MooGarviDex.Sites.Count - 1
                        ' Only sites without a SeparatePayrollForMainSite are offered. The key is
                        ' the site's index in Sites, stored as text and read back with CInt.
                        If MooGarviDex.Sites(n).SeparatePayrollForMainSite = "" Then
                            lstSiteItems.Add(New frmPickWithScroll.clsItem(MooGarviDex.Sites(n).FullSiteName, CStr(n)))
                        End If
                    Next
                    frmSitePick = New frmPickWithScroll("", lstSiteItems, True)
                    frmSitePick.ShowDialog(Me)
                    If frmSitePick.retCancelled Then
                        Exit Sub
                    End If
                    ' The index came from MooGarviDex.Sites but is applied to
                    ' _comodFiles.GarviDex.Sites, so both lists must keep the same order.
                    iCompanyFile = MooGlobal.MYOB.IndexOfCompanyFile(_comodFiles.GarviDex.Sites(CInt(frmSitePick.retChoiceKey)).SiteName)
                    ' A chosen site with no company file shows a message built from the picked
                    ' site's text and ends the method.
                    If iCompanyFile = -1 Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & frmSitePick.retChoice & "", MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If
                    If MooGarviDex.UsePayGroupBatches Then
                        ' The batch is taken from the chosen site only when pay group batches are
                        ' on. Otherwise sParallelPayrollBatch stays "".
                        sParallelPayrollBatch = MooGarviDex.Sites(CInt(frmSitePick.retChoiceKey)).PayGroupBatch
                    End If
                    sSiteCode = MooGarviDex.Sites(CInt(frmSitePick.retChoiceKey)).SiteName
                    strCompanyFileName = MooGlobal.MYOB.CompanyFiles(iCompanyFile).CompanyFile
                End If
            End Using

            ' Stored credentials are loaded first. The prompt below can replace only the payroll
            ' user and password, never the email or email password.
            sCurrentMYOBUser = DirectCast(GetPayrollUserId(MooGlobal.MYOB), String)
            sCurrentMYOBPassword = _comodMain.GetPasswordForPayrollSystem(MooGlobal.MYOB)
            sMyobEmail = DirectCast(GetMyMyobEmail(MooGlobal.MYOB), String)
            sMyobPassword = DirectCast(GetMyMyobPassword(MooGlobal.MYOB), String)

            ' Credentials are prompted only when PromptCred is set and the format is not one of
            ' the two Reckon hosted formats or QuickBooks.
            If MooGlobal.MYOB.PromptCred AndAlso
               MooGarviDex.PayrollFormat <> modEnums.enmPayrollFormat.RECKON_HOSTED AndAlso
               MooGarviDex.PayrollFormat <> modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE AndAlso
               MooGarviDex.PayrollFormat <> modEnums.enmPayrollFormat.QUICKBOOKS Then
                Dim frmCred As New frmPromptCred(MooGarviDex.PayrollFormat)
                frmCred.ShowDialog(Me)
                If frmCred.retCancelled Then
                    Exit Sub
                End If
                sCurrentMYOBUser = frmCred.retUserID
                sCurrentMYOBPassword = frmCred.retPassword
            End If

            ' The second-to-last argument is True when no RemoteIPAddress is set. The last
            ' argument passes the address itself.
            Dim frm As New frmNewLookSettingsDBMap(bFirstRunOK,
                                                   MooGarviDex.PayrollFormat, MooGlobal, sParallelPayrollBatch, sSiteCode,
                                                   MooGlobal.MYOB.UsePremier, MooGlobal.MYOB.UseEnterprise, DirectCast(GetPremierConnectType(MooGlobal.MYOB), String), MooGlobal.MYOB.Driver,
                                                   sCurrentMYOBUser, sCurrentMYOBPassword, strCompanyFileName, MooGlobal.MYOB.UseManualXeroAuth,
                                                   sMyobEmail, sMyobPassword,
                                                   MooGlobal.MYOB.RemoteIPAddress = "", MooGlobal.MYOB.RemoteIPAddress)
            frm.ShowDialog(Me)

        End Sub

        Private Sub InitialiseForm()

            ' The state is cleared before LoadMainView. Date.MinValue for both dates is passed as
            ' the view's start and end values.
            _currentState = Nothing

            LoadMainView(Date.MinValue, Date.MinValue)

            ' The cursors are reset only after LoadMainView returns, so both the form and its
            ' title bar control keep the wait cursor until loading ends.
            Me.Cursor = Cursors.Default
            DirectCast(GetTitleBarControl(Me), Control).UseWaitCursor = False

        End Sub
    End Class
End Namespace
