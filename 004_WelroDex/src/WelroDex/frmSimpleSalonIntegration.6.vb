' Validates SimpleSalon credentials for each site mapping row in grdExtIntSiteMappings, saves
' those mappings, and controls cell editing in the grid. ValidateCredentials builds a site list
' with BuildSiteinfoListFromGrid and matches each site to its grid row by site code. For each
' matched site it checks the stored auth token, then fetches the operators list with retries, then
' fetches the roster list. It writes each result into the row's check columns and message column.
' SaveSiteMappings builds the same list, copies the roster option checkboxes and the master-site
' settings onto every site, hands the list to RosterSync2.RunSiteUpdateScript and reloads the form
' after a successful save. The grid columns are addressed through the column names held in the
' shared _siteMapping object.
Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

#Region "Form Code"

    ''' <summary>
    ''' Runs on the UI thread. Application.DoEvents lets the grid repaint between sites. Each retry
    ''' pause blocks the form, so one site can hold it for about 15 seconds.
    ''' </summary>
    Public Sub ValidateCredentials()
        Dim siteList As List(Of SimpleSalonAPI.SimpleSalonSiteInfo)
        Dim lastRow, rowIdx, lastSite, siteIdx As Integer
        Dim site As SimpleSalonAPI.SimpleSalonSiteInfo
        Dim siteCodeCol, foundRow As Integer
        Dim row As C1.Win.C1FlexGrid.Row
        Dim tokenItem As SimpleSalonAPI.AuthTokenRes
        Dim retries As Integer
        Dim ssErr As SimpleSalonAPI.SSError
        Dim operatorsResult, rosterResult As Object
        Dim ds As SimpleSalonAPI

        grdExtIntSiteMappings.Redraw = True
        Dim tokens As New SortedList(Of String, SimpleSalonAPI.AuthTokenInfo)
        Dim useDomeCred As Boolean = chkUseDomeCred(False)
        SaveDomeInfoFirst()
        Dim domeUser As String = txtDomeUsername.Text
        Dim domePassword As String = txtDomePassword.Text
        Dim domeId As String = txtDomeID.Text
        Dim masterSiteCode As String = CStr(cboSiteMappingsiteList.SelectedValue)
        siteList = BuildSiteinfoListFromGrid()
        lastRow = grdExtIntSiteMappings.Rows.Count - 1

        ' Set all Verify Status to false for now
        For rowIdx = 1 To lastRow
            Dim gridRow As C1.Win.C1FlexGrid.Row = grdExtIntSiteMappings.Rows(rowIdx)
            gridRow(_siteMapping.col_Name_SSOPERATORS) = False
            gridRow(_siteMapping.col_Name_VERIFIED) = False
            gridRow(_siteMapping.col_Name_SSROSTERS) = False
            gridRow(_siteMapping.col_Name_SSMESSAGES) = ""
        Next
        grdExtIntSiteMappings.AutoSizeCols()

        ' Loop through sites 1 at a time
        If siteList IsNot Nothing Then
            lastSite = siteList.Count - 1
            For siteIdx = 0 To lastSite
                site = siteList(siteIdx)
                ' FindRow searches the site code column from row 1 and returns -1 when no row
                ' matches. A site without a matching row is skipped and gets no message.
                siteCodeCol = grdExtIntSiteMappings.Cols(_siteMapping.col_Name_SITECODE).SafeIndex
                foundRow = grdExtIntSiteMappings.FindRow(CObj(site.SiteCode), 1, siteCodeCol, False)
                If foundRow >= 0 Then
                    row = grdExtIntSiteMappings.Rows(foundRow)
                    row.UserData = site
                    tokenItem = site.LastAuthToken.TokenItem
                    row(_siteMapping.col_Name_SSOPERATORS) = False
                    row(_siteMapping.col_Name_VERIFIED) = False
                    row(_siteMapping.col_Name_SSROSTERS) = False
                    row(_siteMapping.col_Name_SSMESSAGES) = StringTable.StringTable.GetMessageText(669918)
                    grdExtIntSiteMappings.Row = row.Index
                    Application.DoEvents()

                    ' Outcomes for each site. With no token, the row keeps its cleared flags and
                    ' progress text, and the code breaks into the debugger only when one is
                    ' attached. With no company IDs, an explanatory message is shown. With a
                    ' successful token, the site is marked verified and the API calls follow. Any
                    ' other token result shows the token's own message in the error style.
                    If tokenItem Is Nothing Then
                        If Debugger.IsAttached Then
                            Debugger.Break()
                        End If
                    ElseIf site.CompanyIDs.Count = 0 Then
                        row(_siteMapping.col_Name_SSMESSAGES) = StringTable.StringTable.GetMessageText(669946)
                    ElseIf tokenItem.success AndAlso site.CompanyIDs.Count > 0 Then
                        row(_siteMapping.col_Name_VERIFIED) = True
                        ' A new API object is created for each site from that site's info and the
                        ' _comodFiles.GarviDex value.
                        ds = New SimpleSalonAPI(site, _comodFiles.GarviDex)

                        ' retries is checked only after a failed call, so there are at most six
                        ' calls. For example, the call made with retries = 5 is the last one,
                        ' which allows five 3-second sleeps (15 s) in total.
                        retries = 0
                        Do
                            row.Style = grdExtIntSiteMappings.Styles(StringTable.StringTable.GetMessageText(32746))
                            ssErr = Nothing
                            operatorsResult = ds.getSSOperatorsList(ssErr, True)
                            Dim operatorsOk As Boolean
                            ' Only an SSoperators result counts. Its success is read late-bound
                            ' from the property named by message 100492. Nothing or any other type
                            ' counts as a failure.
                            If operatorsResult IsNot Nothing AndAlso TypeOf operatorsResult Is SimpleSalonAPI.SSoperators Then
                                operatorsOk = CBool(CallByName(operatorsResult, StringTable.StringTable.GetMessageText(100492), CallType.Get))
                            Else
                                operatorsOk = False
                            End If

                            If operatorsOk Then
                                row(_siteMapping.col_Name_SSMESSAGES) = StringTable.StringTable.GetMessageText(669990)
                                row(_siteMapping.col_Name_SSOPERATORS) = True
                                Exit Do
                            End If

                            ' On giving up, the message includes the API error code and text when
                            ' ssErr was filled, and generic text otherwise. The verified flag set
                            ' earlier is also cleared.
                            If retries >= 5 Then
                                row(_siteMapping.col_Name_SSOPERATORS) = False
                                If ssErr Is Nothing Then
                                    row(_siteMapping.col_Name_SSMESSAGES) = StringTable.StringTable.GetMessageText(670080)
                                Else
                                    row(_siteMapping.col_Name_SSMESSAGES) = StringTable.StringTable.GetMessageText(670020) & ssErr.error.code & StringTable.StringTable.GetMessageText(654998) & ssErr.error.message
                                End If
                                row.Style = grdExtIntSiteMappings.Styles(StringTable.StringTable.GetMessageText(5122))
                                row(_siteMapping.col_Name_VERIFIED) = False
                                Exit Do
                            End If

                            retries += 1
                            System.Threading.Thread.Sleep(3000)
                        Loop

                        ' The roster check runs only when the last operators call left ssErr as
                        ' Nothing. That covers success, and also six failures that reported no
                        ' error.
                        If ssErr Is Nothing Then
                            ' Requests rosters for the 14 days up to the present moment.
                            rosterResult = ds.getSSRosterList(Now.AddDays(-14), Now, True)
                            Dim rostersOk As Boolean
                            ' Success is judged the same late-bound way as for operators, but only
                            ' for an SSRosterList result.
                            If rosterResult IsNot Nothing AndAlso TypeOf rosterResult Is SimpleSalonAPI.SSRosterList Then
                                rostersOk = CBool(CallByName(rosterResult, StringTable.StringTable.GetMessageText(100492), CallType.Get))
                            Else
                                rostersOk = False
                            End If

                            If rostersOk Then
                                ' Appends to the operators message, so both outcomes show in one
                                ' cell.
                                row(_siteMapping.col_Name_SSMESSAGES) = row(_siteMapping.col_Name_SSMESSAGES) & StringTable.StringTable.GetMessageText(670148)
                                row(_siteMapping.col_Name_SSROSTERS) = True
                            Else
                                row(_siteMapping.col_Name_SSROSTERS) = False
                                ' An SSError returned in place of the roster list supplies its
                                ' code and message. Any other failure gets fixed text.
                                If rosterResult IsNot Nothing AndAlso TypeOf rosterResult Is SimpleSalonAPI.SSError Then
                                    row(_siteMapping.col_Name_SSMESSAGES) = row(_siteMapping.col_Name_SSMESSAGES) & (StringTable.StringTable.GetMessageText(670178) & DirectCast(rosterResult, SimpleSalonAPI.SSError).error.code & StringTable.StringTable.GetMessageText(654998) & DirectCast(rosterResult, SimpleSalonAPI.SSError).error.message)
                                Else
                                    row(_siteMapping.col_Name_SSMESSAGES) = row(_siteMapping.col_Name_SSMESSAGES) & StringTable.StringTable.GetMessageText(670236)
                                End If
                                row.Style = grdExtIntSiteMappings.Styles(StringTable.StringTable.GetMessageText(5122))
                                row(_siteMapping.col_Name_VERIFIED) = False
                            End If
                        End If
                    Else
                        row(_siteMapping.col_Name_VERIFIED) = False
                        row(_siteMapping.col_Name_SSMESSAGES) = tokenItem.ssMessage
                        row.Style = grdExtIntSiteMappings.Styles(StringTable.StringTable.GetMessageText(5122))
                        grdExtIntSiteMappings.SetCellStyle(row.Index, grdExtIntSiteMappings.Cols(_siteMapping.col_Name_SSMESSAGES).Index, grdExtIntSiteMappings.Styles(StringTable.StringTable.GetMessageText(5122)))
                    End If

                    ' Scrolls the row into view and refits the message column before the next
                    ' site, so progress is visible while the loop runs.
                    grdExtIntSiteMappings.TopRow = foundRow
                    grdExtIntSiteMappings.AutoSizeCol(grdExtIntSiteMappings.Cols(_siteMapping.col_Name_SSMESSAGES).Index)
                    Application.DoEvents()
                End If
            Next
        End If

        ' Sets the message width after AutoSizeCols so the fixed 300 overrides the automatic
        ' width. AutoSizeRows then sizes the rows against that width.
        grdExtIntSiteMappings.TopRow = 1
        grdExtIntSiteMappings.AutoSizeCols()
        grdExtIntSiteMappings.Cols(_siteMapping.col_Name_SSMESSAGES).Width = 300
        grdExtIntSiteMappings.AutoSizeRows()
        grdExtIntSiteMappings.Redraw = True
    End Sub

    ''' <summary>
    ''' Applies the three roster option checkboxes to every site. When master credentials are
    ''' chosen, each non-master site loses its stored token, and every site points to the site code
    ''' selected in cboSiteMappingsiteList. configmodified is reset whether or not the update script
    ''' succeeds.
    ''' </summary>
    Private Sub SaveSiteMappings(ByVal sender As System.Object, ByVal e As EventArgs)
        Dim alwaysSave As Boolean = True
        If _siteMapping.configmodified Or alwaysSave Then
            Dim siteInfo As List(Of SimpleSalonAPI.SimpleSalonSiteInfo) = BuildSiteinfoListFromGrid()
            Dim useMaster As Boolean = chkUseDomeCred(False)
            Dim algorithm As String = CStr(cboSiteMappingsiteList.SelectedValue)
            Dim cc As Integer
            For cc = 0 To siteInfo.Count - 1
                Dim x As SimpleSalonAPI.SimpleSalonSiteInfo = siteInfo(cc)
                x.RosterOptions.KeepExistingShiftsforNonSimpleSalonOperators = chkKeepExistingShiftsforNonSimpleSalonOperators.Checked
                x.RosterOptions.CreateShiftForUnknownStaffasUnassignedShift = chkCreateShiftForUnknownStaffasUnassignedShift.Checked
                x.RosterOptions.DoNotImportShiftForOperatorsWithBlankNames = chkIgnoreopsWithBlankNames.Checked
                If useMaster Then
                    If Not x.IsMasterSite Then
                        x.LastAuthToken = Nothing
                    End If
                    x.SiteCodeForMasterSite = algorithm
                    x.UseMasterSiteAuthentication = True
                End If
                ' Dont clear the roster list or the operators list. (This may need revisiting
                ' but at the moment I see no reason to reset existing settings.
                x = Nothing
            Next
            ' Only when the update script reports success is the confirmation shown and the form
            ' reloaded through LoadInfo.
            If BridaToSync.RosterSync2.RunSiteUpdateScript(siteInfo) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(309414), MsgBoxStyle.OkOnly, Nothing)
                LoadInfo()
            End If
            _siteMapping.configmodified = False
        End If
    End Sub

    ''' <summary>
    ''' Only closes the form. No grid refresh happens here.
    ''' </summary>
    Private Sub RefreshSiteGrid(ByVal sender As System.Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub OnValidateCredentialsClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnValidate.Click
        ValidateCredentials()
    End Sub

#End Region

    ''' <summary>
    ''' Starts editing the current cell only when every guard passes: the mapping is initialised and
    ''' loading, the current row is below the fixed rows, the column is past column 0, and that
    ''' column allows editing.
    ''' </summary>
    Private Sub UpdateGridRowState(ByVal sender As System.Object, ByVal e As EventArgs)
        If Not _siteMapping.Initialised Then Exit Sub
        If Not _siteMapping.Loading Then Exit Sub
        If grdExtIntSiteMappings.Row < grdExtIntSiteMappings.Rows.Fixed Then Exit Sub
        If grdExtIntSiteMappings.Col <= 0 Then Exit Sub
        If Not grdExtIntSiteMappings.Cols(grdExtIntSiteMappings.Col).AllowEditing Then Exit Sub
        grdExtIntSiteMappings.StartEditing()
    End Sub

End Class
End Namespace
