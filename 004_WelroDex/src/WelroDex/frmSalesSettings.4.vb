' Loads and saves the POS sales interface settings, keeping two stores in step: the local options
' in LocOpts and the shared GlobalSettings.POSInterfaceSettings. LoadSettings reads both stores
' and may seed the global POS settings from the older Ralderex fields in LocOpts. It then binds
' the type list through LoadInterfaceTypes and fills the controls. SaveSettings copies the
' controls back into both stores, mirrors GlobalSettings into the user's session settings, writes
' LocOpts and closes the form. For MYOB the server name comes from the company-file combo instead
' of the server text box.
Imports WelroDex.clsGlobalPOSSettings

Namespace WelroDex
Partial Public Class frmSalesSettings
  Inherits System.Windows.Forms.Form

  Private Sub SaveSettings(sender As System.Object, e As System.EventArgs) Handles btnOK.Click

    ' LocOpts is read again before the control values are applied, so values this form does not
    ' touch start from their stored state.
    ReadLocOpts(Me, "", "")
    LocOpts.UsingRalderex = chkLoadExternalSales.Checked

    ' Both UsingRalderex and ProcessSalesOnThisPC follow the same checkbox, so saving always leaves
    ' them equal.
    LocOpts.ProcessSalesOnThisPC = chkLoadExternalSales.Checked
    ' For MYOB the server-name slot stores the selected company file, not the typed server name.
    If Not (cbSalesType.SelectedValue = enmSalesType.MYOB) Then
      LocOpts.RalderexServerName = txtServerName.Text
    Else
      LocOpts.RalderexServerName = SelectedCompanyFileName()
    End If
    LocOpts.RalderexStoreCode = txtPharmacyCode.Text
    LocOpts.RalderexSettingsMoved = True

    LocOpts.SalesType = cbSalesType.SelectedValue

    With GlobalSettings.POSInterfaceSettings
      .PosInterfaceType = cbSalesType.SelectedValue
      If Not (cbSalesType.SelectedValue = enmSalesType.MYOB) Then
        .ServerName = Trim(txtServerName.Text)
        .Credentials.Username = txtUsername.Text
        .Credentials.Password = txtPassword.Text
      Else
        .ServerName = SelectedCompanyFileName()
      End If

      .StoreCode = Trim(txtPharmacyCode.Text)

      GlobalSettings.UsingPOSInterface = chkEnableInterface.Checked

      GlobalSettings.POSInterfaceSettings.UsingAPI = chkUseAPI.Item(False)
      GlobalSettings.POSInterfaceSettings.StoreID = txtStoreID.Text

      ' For DOSHII and HANDL the venue ID replaces the store ID written just above. HANDL also
      ' replaces the username and password with the client ID and secret, so its txtUsername and
      ' txtPassword values are not kept.
      If GlobalSettings.POSInterfaceSettings.PosInterfaceType = enmSalesType.DOSHII Then
        GlobalSettings.POSInterfaceSettings.StoreID = txtVenueID.Text
      ElseIf GlobalSettings.POSInterfaceSettings.PosInterfaceType = enmSalesType.HANDL Then
        GlobalSettings.POSInterfaceSettings.StoreID = txtVenueID.Text
        GlobalSettings.POSInterfaceSettings.Credentials.Username = txtClientID.Text
        GlobalSettings.POSInterfaceSettings.Credentials.Password = txtSecret.Text
      End If
    End With

    Dim lUserPreferences As ObsaTo.Core.UserSettings = Nothing
    Dim lUserSession As ObsaTo.Core.UserSettings = Nothing

    ' The session is converted and written only when the read succeeds. If it fails, LocOpts is
    ' still written and the form still closes.
    If UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Me, Cloud.Session.modSession.Username, lUserPreferences, lUserSession, True, False) Then
      UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclGlobalPOSSettings(lUserSession, GlobalSettings)
      UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, Cloud.Session.modSession.Username, lUserPreferences, lUserSession, True)
    End If

    WriteLocOpts(Me)

    Me.Close()

  End Sub

  ''' <summary>
  ''' Returns "" when nothing is selected, and the item itself when it is a string, as added by
  ''' LoadSettings. Any other item is read through a late-bound property whose name comes from the
  ''' string table.
  ''' </summary>
  Private Function SelectedCompanyFileName() As String
    Dim lItem As Object = cbCompanyFiles.SelectedItem
    If lItem Is Nothing Then
      Return ""
    ElseIf TypeOf lItem Is String Then
      Return CStr(lItem)
    End If
    Return CStr(CallByName(lItem, StringTable.StringTable.GetMessageText(29224), CallType.Get))
  End Function

  Private Sub LoadSettings(sender As Object, e As System.EventArgs)

    If DesignMode Then
      Exit Sub
    End If

    Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

    ReadLocOpts(Me, "", "")

    ' If this read fails, the block is skipped, but the lines after it still fill the controls
    ' from whatever GlobalSettings already holds.
    If ReadGlobalSettings(Me, True, True, True, False) Then

      POSInterfaceSetttings = Clone(Of POSSalesSettings)(GlobalSettings.POSInterfaceSettings)

      ' When the interface is off and the global server name is empty, the Ralderex values in
      ' LocOpts seed the global POS settings. In either inner branch ProcessSalesOnThisPC becomes
      ' True, because UsingRalderex is True here.
      If LocOpts.UsingRalderex Then
        If GlobalSettings.UsingPOSInterface Then
          LocOpts.ProcessSalesOnThisPC = LocOpts.UsingRalderex
        ElseIf GlobalSettings.POSInterfaceSettings.ServerName = "" Then
          GlobalSettings.UsingPOSInterface = GlobalSettings.UsingRalderex
          GlobalSettings.POSInterfaceSettings.ServerName = LocOpts.RalderexServerName
          GlobalSettings.POSInterfaceSettings.StoreCode = LocOpts.RalderexStoreCode
          GlobalSettings.POSInterfaceSettings.PosInterfaceType = LocOpts.SalesType
          LocOpts.ProcessSalesOnThisPC = LocOpts.UsingRalderex
        End If
      End If

      chkLoadExternalSales.Checked = LocOpts.ProcessSalesOnThisPC

      ' Cost centres are used only when both GarviDex flags are True.
      GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.UsesCostCentres = If(GarviDex.UseCostCentres = True AndAlso GarviDex.ForceSalesByCostCentre = True, True, False)

      chkEnableInterface.Checked = GlobalSettings.UsingPOSInterface
      ' Passing the checkbox as sender brings the dependent controls' enabled state into line with
      ' the value just loaded.
      ToggleButtonsEnabled(chkEnableInterface, Nothing)

      If GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.UsesCostCentres Then
        lblDeptdef.Text = Replace(lblDeptdef.Text, StringTable.StringTable.GetMessageText(44968), StringTable.StringTable.GetMessageText(383162))
        lblDeptLink.Text = CStr(lblDeptLink.Text).Replace(StringTable.StringTable.GetMessageText(44968), StringTable.StringTable.GetMessageText(383162))
        tpDeptLinking.Text = Replace(tpDeptLinking.Text, StringTable.StringTable.GetMessageText(44968), StringTable.StringTable.GetMessageText(383162))
      End If

      LoadInterfaceTypes()
    End If

    ' The stored MYOB company file becomes the only combo item and is selected, so saving without
    ' a change returns the same name.
    If GlobalSettings.POSInterfaceSettings.PosInterfaceType = enmSalesType.MYOB Then
      If GlobalSettings.POSInterfaceSettings.ServerName <> "" Then
        cbCompanyFiles.Items.Add(GlobalSettings.POSInterfaceSettings.ServerName)
        cbCompanyFiles.SelectedIndex = 0
      End If
    Else
      txtServerName.Text = GlobalSettings.POSInterfaceSettings.ServerName
      txtUsername.Text = GlobalSettings.POSInterfaceSettings.Credentials.Username
      txtPassword.Text = GlobalSettings.POSInterfaceSettings.Credentials.Password
    End If

    txtPharmacyCode.Text = GlobalSettings.POSInterfaceSettings.StoreCode
    chkUseAPI.Item(False) = GlobalSettings.POSInterfaceSettings.UsingAPI
    txtStoreID.Text = GlobalSettings.POSInterfaceSettings.StoreID

    ' Mirrors the DOSHII and HANDL handling in SaveSettings, so values loaded here save back to
    ' the same fields.
    If GlobalSettings.POSInterfaceSettings.PosInterfaceType = enmSalesType.DOSHII Then
      txtVenueID.Text = GlobalSettings.POSInterfaceSettings.StoreID
    ElseIf GlobalSettings.POSInterfaceSettings.PosInterfaceType = enmSalesType.HANDL Then
      txtVenueID.Text = GlobalSettings.POSInterfaceSettings.StoreID
      txtClientID.Text = GlobalSettings.POSInterfaceSettings.Credentials.Username
      txtSecret.Text = GlobalSettings.POSInterfaceSettings.Credentials.Password
    End If
  End Sub


  Public Overridable Sub LoadInterfaceTypes()

    ' The data source is cleared first, because Items cannot be changed while the combo is bound.
    ' ValueMember and DisplayMember are set before binding so the list picks up Key and Value.
    cbSalesType.DataSource = Nothing
    cbSalesType.Items.Clear()

    cbSalesType.ValueMember = "Key"
    cbSalesType.DisplayMember = "Value"

    cbSalesType.DataSource = POSSalesSettings.SalesInterfaceNames()

    POSSalesSettings.SalesInterfaceNames()

    Try

      cbSalesType.SelectedValue = GlobalSettings.POSInterfaceSettings.PosInterfaceType
    Catch ex As Exception
      Select Case LocOpts.SalesType
        Case enmSalesType.RALDEREX
          cbSalesType.SelectedIndex = 0
        Case enmSalesType.Z_SOFTWARE
          cbSalesType.SelectedIndex = 1
        Case enmSalesType.BRIDATO_API
          cbSalesType.SelectedIndex = 2
        Case enmSalesType.BLUIZE
          cbSalesType.SelectedIndex = 3
        Case enmSalesType.MYOB
          cbSalesType.SelectedIndex = 4
        Case enmSalesType.Z_SOFTWARE Or enmSalesType.MYOB
        Case enmSalesType.BRIDATO_API Or enmSalesType.MYOB
        Case enmSalesType.DOSHII
          cbSalesType.SelectedIndex = 5
        Case enmSalesType.LOTS
          cbSalesType.SelectedIndex = 6
        Case enmSalesType.HANDL
          cbSalesType.SelectedIndex = 7
      End Select
    End Try

  End Sub


End Class
End Namespace
