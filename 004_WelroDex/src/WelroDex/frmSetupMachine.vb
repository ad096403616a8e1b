' Runs a two-step machine setup dialog. The first panel signs the user in to the cloud service,
' handling multi-factor prompts and a choice of site, and the second panel picks a new or existing
' location. The caption of btnNext records which step is showing, so one click handler routes to
' GoToNext on the first panel and to CheckNext on the second, and GoToPrev restores the first-step
' caption. GoToNext keeps the chosen site's API username, key and secret in private fields, which
' CheckNext later copies into retLoc. Callers read retLoc and Cancelled after the form closes.
Imports AppSettings
Imports ColorImaging
Imports Helpers2
Imports MessageDialogs

Namespace WelroDex
Public Class frmSetupMachine
  Private sUsername As String
  Private sInstallCode As String
  Private sAPIUsername As String
  Private sAPIKey As String
  Private sAPISecret As String
  ''' <summary>
  ''' Settings handed back to the caller. The parameterised constructor replaces this with the
  ''' result of Clone on the settings passed in.
  ''' </summary>
  Public retLoc As New clLocation
  ''' <summary>
  ''' Starts True and is cleared only at the end of CheckNext, so closing through Cancel, the close
  ''' box or any early exit reports a cancel.
  ''' </summary>
  Public Cancelled As Boolean = True

  Public Sub New(useLocationSettings As clLocation)
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    retLoc = Clone(useLocationSettings)
  End Sub

  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  Private Sub frmSetupMachine_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    Dim lngIndex As Integer
    Dim loForm As Form

    ' Skips loading settings and skinning when the form is hosted in the designer.
    If UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

    ReadLocationSettings()
    ReadLocOpts(Me, "", "")
    ' Prefills display name and email from the saved login whose email or display name equals the
    ' last username. The first match wins, and nothing is filled when no entry matches.
    If _comodFiles.LocOpts.LastUsername <> "" Then
      'Show Log-in details that were last typed in
      For lngIndex = 0 To _comodFiles.LocOpts.APILogins.Count - 1
        If _comodFiles.LocOpts.APILogins.Item(lngIndex).Email = _comodFiles.LocOpts.LastUsername OrElse _comodFiles.LocOpts.APILogins.Item(lngIndex).DisplayName = _comodFiles.LocOpts.LastUsername Then
          Me.txtDisplayName.Text = _comodFiles.LocOpts.APILogins.Item(lngIndex).DisplayName
          Me.txtEmail.Text = _comodFiles.LocOpts.APILogins.Item(lngIndex).Email
          Exit For
        End If
      Next
    End If

    sUsername = retLoc.Username
    sInstallCode = retLoc.InstallCode

    loForm = Me
    SkinModule.SkinFormAndFitScreen(loForm, True)
    ' Setting TopMost on and then off raises the window to the front without leaving it pinned
    ' above other windows.
    Me.TopMost = True
    Me.TopMost = False
  End Sub

  Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
    ' The two captions tested here are the ones GoToNext sets when it shows the second panel. Any
    ' other caption, such as those set by GoToPrev, means the login panel is showing.
    If btnNext.Text = StringTable.StringTable.GetMessageText(228914) OrElse btnNext.Text = StringTable.StringTable.GetMessageText(228930) Then
      CheckNext()
    Else
      GoToNext()
    End If
  End Sub

  Private Sub CheckNext()
    Dim lsEmail As String
    Dim lbCreate As Boolean
    Dim lngLocID As Long
    Dim lngC As Integer, lngCount As Integer

    ' Email is trimmed and lowercased the same way as in GoToNext before the session login details
    ' are forced.
    lsEmail = Me.txtEmail.Text.Trim.ToLower
    'LogIn to Cloud
    Cloud.Session.modSession.ForceLoginDetails("", lsEmail, txtPassword.Text, True)
    ' Defaults assume a new location with no known ID, so Create receives -1 as the location ID
    ' for a new name.
    lbCreate = True
    lngLocID = -1

    If optNew.Checked Then
      If Me.txtLocation.Text.Trim = "" Then
        MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(228942), MsgBoxStyle.OkOnly, Nothing)
        Me.txtLocation.Focus()
        Exit Sub
      End If

      ' Rejects a new name that matches an existing one once both sides are trimmed and
      ' lowercased. For example, " Shop " clashes with an existing "shop". Items compare through
      ' ComboItem.ToString.
      lngCount = Me.cboExist.Items.Count - 1
      For lngC = 0 To lngCount
        If Me.cboExist.Items.Item(lngC).ToString.ToLower.Trim = Me.txtLocation.Text.ToLower.Trim Then
          MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(229030), MsgBoxStyle.OkOnly, Nothing)
          Exit Sub
        End If
      Next

      Me.retLoc.LocationName = Me.txtLocation.Text.Trim
    ElseIf optReinstall.Checked Then
      If Me.cboExist.Text = "" Then
        MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(229110), MsgBoxStyle.OkOnly, Nothing)
        Me.cboExist.Focus()
        Exit Sub
      End If

      Me.retLoc.LocationName = Me.cboExist.Text
      ' The selected ComboItem supplies the location ID. APILocId is overwritten unless the user
      ' is an end user whose chosen ID already equals the current credentials' ID.
      lngLocID = CType(Me.cboExist.SelectedItem, ComboItem).LocationId
      If lngLocID <> _comodFiles.AppCredentials.APILocId OrElse _comodFiles.Access.UserType <> SecurityUtilsv2_0.UserType.END_USER Then
        Me.retLoc.APILocId = lngLocID
      End If
      ' An existing location is reused, so Create is not called for it.
      lbCreate = False
    End If

    ' Creation uses the site API username chosen in GoToNext, so CheckNext relies on GoToNext
    ' having run first.
    If lbCreate Then
      LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.Create(Me, sAPIUsername, Me.retLoc.LocationName, lngLocID, Me.retLoc.APILocId, True, False)
    End If

    ' The credentials chosen in GoToNext reach retLoc only after validation and any creation have
    ' passed.
    Me.retLoc.Server = StringTable.StringTable.GetMessageText(188698)
    Me.retLoc.Username = sAPIUsername
    Me.retLoc.APIKey = sAPIKey
    Me.retLoc.APISecret = sAPISecret

    Cancelled = False
    Me.Close()
  End Sub

  Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
    GoToPrev()
  End Sub

  ''' <summary>
  ''' Only swaps panels back and restores a first-step caption. Values filled in by GoToNext are
  ''' left as they are.
  ''' </summary>
  Private Sub GoToPrev()
    pnlStep2.Visible = False
    pnlStep1.Visible = True
    btnPrev.Enabled = False
    If ControlHelpers.CaptureInProgress Then
      btnNext.Text = StringTable.StringTable.GetMessageText(229556)
    Else
      btnNext.Text = StringTable.StringTable.GetMessageText(228192)
    End If
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

  Private Sub lnkResetPassword_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkResetPassword.LinkClicked
    Dim lsEmail As String = Me.txtEmail.Text.Trim.ToLower
    Dim lsResetRet As String = ""
    ' Exits quietly when the reset request fails, so the confirmation below appears only after a
    ' successful request.
    If Not SecurityUtilsv2_0.modAPISecurityv2_0.RequestPasswordReset(Me, lsEmail, lsResetRet, True, False) Then Exit Sub

    MessageBoxCompat.ShowMessage(Me, "A password reset has been sent to the registered email address: " & vbLf & vbLf & lsEmail & vbCrLf & "Follow the instructions in this email to reset your password.", MsgBoxStyle.OkOnly, Nothing)
  End Sub

  Private Sub GoToNext()
    Dim b As Boolean, sEmail As String, sName As String, fsKey As Boolean
    Dim lbMFASetup As Boolean, lbMFA As Boolean
    Dim lsMFAUser As String, lsMFAKey As String
    Dim loList As List(Of ObsaTo.Core.LocationOptions)
    Dim lngItem As Integer, lngItems As Integer
    Dim lsToken As String
    Dim loSites As List(Of frmSelectSite.clSite)
    Dim lngSelected As Integer, lngSites As Integer, lngS As Integer
    Dim loNewSelect As frmNewLookSelectSite
    Dim loSelect As frmSelectSite
    Dim lngIDMax As Integer, lngO As Integer
    Dim loDetails As clLocOpts.clAPILoginEntry

    ' Trimmed and lowercased so the address matches saved login entries, which are stored in this
    ' same form further down.
    sEmail = Me.txtEmail.Text.Trim.ToLower
    If Not CheckEmailAddress(sEmail, False) Then
      MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(229228), MsgBoxStyle.OkOnly, Nothing)
      Me.txtEmail.Focus()
      Me.txtEmail.SelectAll()
      Exit Sub
    End If

    ' Outside testing mode, an address ending with the first suffix is accepted only if it also
    ' ends with one of the two other suffixes. Other addresses with that ending are refused.
    If Not gbTestingMode Then
      If sEmail.EndsWith(StringTable.StringTable.GetMessageText(229302)) Then
        If Not sEmail.EndsWith(StringTable.StringTable.GetMessageText(229338)) Then
          If Not sEmail.EndsWith(StringTable.StringTable.GetMessageText(229384)) Then
            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(229430), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
          End If
        End If
      End If
    End If

    ' b records whether this email already has a saved login entry. The display name is required
    ' only when there is none.
    b = False
    ReadLocOpts(Me, "", "")
    lngItems = _comodFiles.LocOpts.APILogins.Count - 1
    For lngItem = 0 To lngItems
      If _comodFiles.LocOpts.APILogins.Item(lngItem).Email = sEmail Then
        b = True
        Exit For
      End If
    Next

    sName = Me.txtDisplayName.Text.Trim
    If Not b AndAlso sName = "" Then
      Me.txtDisplayName.Focus()
      Me.txtDisplayName.SelectAll()
      MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(216476), MsgBoxStyle.OkOnly, Nothing)
      Exit Sub
    End If

    ' Holding Ctrl and Shift while clicking sets a flag that is passed to the login call.
    fsKey = My.Computer.Keyboard.CtrlKeyDown AndAlso My.Computer.Keyboard.ShiftKeyDown

    lbMFASetup = False
    lbMFA = False
    lsMFAUser = ""
    lsMFAKey = ""

    'Log into Cloud:
    If Not CreateAccessFromUserLogin(Me, Me.txtEmail.Text, Me.txtPassword.Text, sName, fsKey, False, True, lbMFASetup, lbMFA, gbAllowMax24HoursMFAToken, lsMFAUser, lsMFAKey) Then Exit Sub

    ' When MFA applies and the last token set in this run was for a different MFA user, a stored
    ' token is reused if present; otherwise the MFA dialog is shown. If the last token was for the
    ' same user, no prompt is made. MFA setup is shown only when MFA itself is not active.
    If lbMFA Then
      If gsLastMFATokenWasFor <> lsMFAUser Then
        lsToken = If(_comodFiles.AppCredentials IsNot Nothing, _comodFiles.AppCredentials(lsMFAUser).Token, "")
        If lsToken = "" Then
          Using loMFA As New frmNewLookMFA(lsMFAUser, lsMFAKey, False)
            loMFA.ShowDialog(Me)
            If loMFA.retCancelled Then Exit Sub
          End Using
          gsLastMFATokenWasFor = lsMFAUser
        Else
          BridaToAPIv2_0.SetMFAToken(lsToken, _comodFiles.AppCredentials(lsMFAUser).UTCExpiry)
        End If
      End If
    ElseIf lbMFASetup AndAlso Not lbMFA Then
      Using loMFASetup As New frmNewLookMFASetup(lsMFAUser, lsMFAKey)
        loMFASetup.ShowDialog(Me)
        If loMFASetup.retCancelled Then Exit Sub
      End Using
    End If

    ' Only end users may create a new location. Other user types are forced onto reinstalling an
    ' existing one.
    optNew.Enabled = (_comodFiles.Access.UserType = SecurityUtilsv2_0.UserType.END_USER)
    If _comodFiles.Access.UserType <> SecurityUtilsv2_0.UserType.END_USER Then
      optReinstall.Checked = True
    End If

    ' With no extra sites, the main app credentials are used directly and no site prompt is shown.
    If _comodFiles.Access.Sites.Count = 0 Then
      sAPIUsername = _comodFiles.AppCredentials.Username
      sAPIKey = _comodFiles.AppCredentials.APIKey
      sAPISecret = _comodFiles.AppCredentials.APISecret
    Else
      ' Site entries carry 0 for the main site, which is added only for end users, and n+1 for
      ' Sites(n). Below, a returned index of 0 maps to the main credentials, and any other value k
      ' maps to Sites(k-1), so 2 selects Sites(1).
      loSites = New List(Of frmSelectSite.clSite)
      If _comodFiles.Access.UserType = SecurityUtilsv2_0.UserType.END_USER Then
        loSites.Add(New frmSelectSite.clSite(_comodFiles.Access.MainSiteName, 0, _comodFiles.AppCredentials.Username))
      End If
      lngSites = _comodFiles.Access.Sites.Count - 1
      For lngS = 0 To lngSites
        loSites.Add(New frmSelectSite.clSite(_comodFiles.Access.Sites(lngS).Name, lngS + 1, _comodFiles.Access.Sites(lngS).Username))
      Next

      lngSelected = -1
      ' The dialog style follows the capture flag, matching the captions chosen for btnNext.
      If ControlHelpers.CaptureInProgress Then
        loNewSelect = New frmNewLookSelectSite(loSites)
        Using loNewSelect
          loNewSelect.ShowDialog(Me)
          If loNewSelect.retCancelled Then Exit Sub
          lngSelected = loNewSelect.retIndex
        End Using
      Else
        loSelect = New frmSelectSite(loSites)
        Using loSelect
          loSelect.ShowDialog(Me)
          If loSelect.retCancelled Then Exit Sub
          lngSelected = loSelect.retIndex
        End Using
      End If

      If lngSelected = 0 Then
        sAPIUsername = _comodFiles.AppCredentials.Username
        sAPIKey = _comodFiles.AppCredentials.APIKey
        sAPISecret = _comodFiles.AppCredentials.APISecret
      Else
        sAPIUsername = _comodFiles.Access.Sites(lngSelected - 1).Username
        sAPIKey = _comodFiles.Access.Sites(lngSelected - 1).APIKey
        sAPISecret = _comodFiles.Access.Sites(lngSelected - 1).APISecret
      End If
    End If

    loList = Nothing
    ' Lists locations for the chosen site's API user with a two-entry filter. On failure the form
    ' stays on the login panel.
    If Not LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.List(Me, sAPIUsername, (New String() {StringTable.StringTable.GetMessageText(229504), StringTable.StringTable.GetMessageText(229532)}).ToList(), loList, True, False) Then Exit Sub

    Me.cboExist.Items.Clear()
    lngIDMax = loList.Count - 1
    For lngO = 0 To lngIDMax
      ' Superseded locations are left out of the existing-location list.
      If Not loList(lngO).Superseded Then
        Me.cboExist.Items.Add(New ComboItem(loList(lngO).LocationName, loList(lngO).Mongo_Id))
      End If
    Next

    ' Reinstall is offered only when at least one location is listed, and non-end users get the
    ' first one preselected.
    If Me.cboExist.Items.Count = 0 Then
      optReinstall.Enabled = False
    Else
      optReinstall.Enabled = True
    End If

    If _comodFiles.Access.UserType <> SecurityUtilsv2_0.UserType.END_USER Then
      If Me.cboExist.Items.Count > 0 Then
        Me.cboExist.SelectedIndex = 0
      End If
    End If

    ' After the panel switch, the second-step caption is what routes the next click to CheckNext.
    pnlStep1.Visible = False
    pnlStep2.Visible = True
    btnPrev.Enabled = True
    txtLocation.Focus()
    If ControlHelpers.CaptureInProgress Then
      btnNext.Text = StringTable.StringTable.GetMessageText(228930)
    Else
      btnNext.Text = StringTable.StringTable.GetMessageText(228914)
    End If

    ' Settings are reloaded before the new login entry and last username are added, then written
    ' back, so a later Shown prefills this login.
    ReadLocOpts(Me, "", "")
    If Not b Then
      'Create a new dropdown entry for storage of login details
      loDetails = New clLocOpts.clAPILoginEntry
      loDetails.Email = sEmail
      loDetails.DisplayName = sName
      _comodFiles.LocOpts.APILogins.Add(loDetails)
    End If
    _comodFiles.LocOpts.LastUsername = sEmail
    WriteLocOpts(Me)
  End Sub

  ''' <summary>
  ''' Combo entry pairing a location name with its ID. ToString returns the name, which the combo
  ''' displays and which CheckNext compares new names against.
  ''' </summary>
  Private Class ComboItem
    Public Text As String
    Public LocationId As Long

    Public Sub New(lsText As String, lngLocationId As Long)
      Text = lsText
      LocationId = lngLocationId
    End Sub

    Public Overrides Function ToString() As String
      Return Text
    End Function
  End Class
End Class
End Namespace
