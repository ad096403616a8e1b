' Edits per-user API access on this form. It rebuilds the selected user's entry in the user combo
' from given defaults and filters the combo by the chosen site. It also edits a site's department
' links through a dialog, toggles every editable site grid cell, and clears or sets up MFA for the
' selected user. The user combo and the sites grid are the shared state. CopyUserInfo writes into
' cboUsers at _selectedUserIndex, which OnSitesSelectedIndexChanged resets to -1 after rebuilding
' the list.
Imports WelroDex.SecurityUtilsv2_0.modAPISecurityv2_0

Namespace WelroDex
Partial Public Class frmAccess_API
  Inherits System.Windows.Forms.Form

  Private Sub CopyUserInfo(ByVal defaults As UserInfo)
    Dim default_ As UserInfo
    Dim l As Integer
    Dim ok As SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails.Item
    Dim ni As SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails.Item

    IsBusy = True

    chkMFA.Checked = defaults.ForceMFA

    ' Builds a new UserInfo rather than editing defaults. It keeps the MFA flag from defaults but
    ' takes the currently selected email, and copies only Name, IsAdmin and Desktop for each item.
    default_ = New UserInfo(New SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails)
    default_.ForceMFA = defaults.ForceMFA
    default_.Email = SelectedEmail

    For l = 0 To defaults.Items.Count - 1
      ok = defaults.Items(l)

      ni = New SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails.Item
      ni.Name = ok.Name
      ni.Permissions.IsAdmin = ok.Permissions.IsAdmin
      ni.Permissions.Desktop = ok.Permissions.Desktop
      default_.Items.Add(ni)
      ok = Nothing
    Next

    ' Replaces the combo entry in place, so _selectedUserIndex must be a valid index at this
    ' point.
    cboUsers.Items(_selectedUserIndex) = default_

    IsBusy = False
  End Sub

  Private Sub EditCellDepartments(ByVal c As Integer, ByVal r As Integer)
    Dim adminName As String
    Dim tmp2 As List(Of String)
    Dim dc As frmAccess_API_Departments
    Dim allDepartments As Boolean

    ' Only the PanelWidth column of a real row reacts. Rows whose ErrorCode cell is true are
    ' refused with a message.
    If c <> PanelWidth Then Exit Sub
    If r = -1 Then Exit Sub
    If CBool(CType(grdSites(ErrorCode, r), uctGrid.cellInfo).Value) Then
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The main site always has all users allocated to it, " &
                      "so there is no need to change this setting at all.", MsgBoxStyle.OkOnly, Nothing)
      Exit Sub
    End If

    adminName = CStr(grdSites.usrRows(r).Tag)

    ' Departments are looked up by the name held in the row Tag. If there are none, editing is
    ' refused, and the column 0 value is appended straight after the message text.
    tmp2 = GetDepartmentsForSite(adminName)
    If tmp2.Count = 0 Then
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr("The main site has no departments set up. " &
                      "You must set them up before you can link sub sites to use them." & CType(grdSites(0, r), uctGrid.cellInfo).Value), MsgBoxStyle.OkOnly, Nothing)
      Exit Sub
    End If

    ' A read-only cell means the dialog is still shown, but its result is discarded.
    allDepartments = CType(grdSites(c, r), uctGrid.cellInfo).ReadOnly

    dc = New frmAccess_API_Departments(CStr(CType(grdSites(0, r), uctGrid.cellInfo).Value), CType(CType(grdSites(c, r), uctGrid.cellInfo).Tag, List(Of String)), tmp2, allDepartments)
    dc.ShowDialog(Me)
    If allDepartments Then Exit Sub
    If dc.retCancelled Then Exit Sub

    ' The chosen list is stored in the cell Tag. The visible text switches between two
    ' message-table strings depending on whether that list is empty.
    CType(grdSites(c, r), uctGrid.cellInfo).Tag = dc.retDepts
    CType(grdSites(c, r), uctGrid.cellInfo).Value = If(dc.retDepts.Count = 0, StringTable.StringTable.GetMessageText(211802), StringTable.StringTable.GetMessageText(211816))

  End Sub

  Private Sub OnSiteRefreshRequested(ByVal sender As Object, ByVal e As System.EventArgs)
    AutoSizeColumns()
  End Sub

  Private Sub OnSelectDeselectAllClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim r As Integer, c As Integer

    ' EmailChanged serves as the toggle state. Each click flips it and writes the new value to
    ' every editable cell, skipping column 0 and the third-from-last column.
    EmailChanged = Not EmailChanged
    For r = 0 To grdSites.usrRows.Count - 1
      For c = 1 To grdSites.usrColumns.Count - 1
        If c <> grdSites.usrColumns.Count - 3 Then
          If Not CType(grdSites(c, r), uctGrid.cellInfo).ReadOnly Then
            CType(grdSites(c, r), uctGrid.cellInfo).Value = EmailChanged
          End If
        End If
      Next
    Next
  End Sub

  Private Sub OnSitesSelectedIndexChanged(sender As Object, e As EventArgs)
    Dim uList As List(Of UserInfo)
    Dim u As Integer, s As Integer
    Dim ip As Integer
    Dim siteFound As Boolean

    _selectedUserIndex = -1

    uList = New List(Of UserInfo)
    For u = 0 To UserList.Items.Count - 1
      siteFound = False
      ' Choosing the entry matching message 211430 skips the site scan and includes every user.
      If Not cboSites.SelectedItem = StringTable.StringTable.GetMessageText(211430) Then
        For s = 0 To UserList.Items(u).Items.Count - 1
          ' Each item name is treated as a site code, and codes not found in Sites are skipped. A
          ' user matches when any code maps to the selected site name.
          ip = _comodFiles.Access.IndexOfSiteCode(UserList.Items(u).Items(s).Name)
          If ip = -1 Then Continue For
          If cboSites.SelectedItem = _comodFiles.Access.Sites(ip).Name Then
            siteFound = True
            Exit For
          End If
        Next
      End If

      ' A user is also kept when the main site is selected, or when its email equals the
      ' masqueraded identity if one is set, else the logged-in user name.
      If siteFound OrElse cboSites.SelectedItem = StringTable.StringTable.GetMessageText(211430) OrElse
         cboSites.SelectedItem = _comodFiles.Access.MainSiteName OrElse
         UserList.Items(u).Email = If(_comodFiles.Access.PureAPIMasqueradingAs <> "", _comodFiles.Access.PureAPIMasqueradingAs, _comodFiles.Access.UserName) Then
        uList.Add(New UserInfo(UserList.Items(u)))
      End If
    Next

    PopulateUsers(uList)

    cboUsers.SelectedIndex = -1

  End Sub

  Private Sub btnMFA_Click(sender As Object, e As EventArgs)
    Dim obj As UserInfo
    Dim t As String
    Dim d As String
    Dim n As Integer
    Dim o As String
    Dim bc As frmNewLookMFA
    Dim setup As frmNewLookMFASetup

    obj = CType(cboUsers.SelectedItem, UserInfo)

    ' The button caption picks the action: a caption equal to message 212762 clears MFA, and any
    ' other runs setup.
    If btnMFA.Text.ToUpper = StringTable.StringTable.GetMessageText(212762) Then
      d = ""
      ' Clearing first needs a code from frmNewLookMFA for the logged-in credentials. Any failure
      ' text from ClearMFAKey comes back in d.
      bc = New frmNewLookMFA(_comodFiles.Access.UserName, _comodFiles.Access.Password, True)
      bc.ShowDialog(Me)
      If bc.retCancelled Then Exit Sub

      If Not SecurityUtilsv2_0.modAPISecurityv2_0.ClearMFAKey(_comodMain.BridaToAPIv2_0, _comodFiles.Access.UserName, _comodFiles.Access.Password, obj.Email, bc.retCode, d) Then
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, d, MsgBoxStyle.OkOnly, Nothing)
        Exit Sub
      End If

      LoadLocationSettings()
      ' Settings are loaded before and written after so the removal persists. The loop runs
      ' backwards so RemoveAt never shifts entries not yet checked.
      For n = _comodFiles.AppCredentials.rawMFATokens.Count - 1 To 0 Step -1
        If _comodFiles.AppCredentials.rawMFATokens(n).Email = obj.Email Then
          _comodFiles.AppCredentials.rawMFATokens.RemoveAt(n)
        End If
      Next
      _comodSerialise.WriteLocationSettings()

      ' When the cleared user is the logged-in one, the live session token is blanked too.
      If obj.Email = _comodFiles.Access.UserName Then
        _comodMain.BridaToAPIv2_0.SetMFAToken("", Now)
      End If
      obj.MFAIsSetUp = False
      t = StringTable.StringTable.GetMessageText(211108)
      ' Captions are upper-cased while a capture is in progress, in line with the ToUpper
      ' comparison above.
      If AppSettings.ControlHelpers.CaptureInProgress Then t = t.ToUpper
      btnMFA.Text = t
    Else
      ' Setup runs with the logged-in credentials. Here the selected user is only flagged locally
      ' as set up.
      setup = New frmNewLookMFASetup(_comodFiles.Access.UserName, _comodFiles.Access.Password)
      setup.ShowDialog(Me)
      If setup.retCancelled Then Exit Sub

      obj.MFAIsSetUp = True
      o = StringTable.StringTable.GetMessageText(211564)
      If AppSettings.ControlHelpers.CaptureInProgress Then o = o.ToUpper
      btnMFA.Text = o
    End If
  End Sub

End Class
End Namespace
