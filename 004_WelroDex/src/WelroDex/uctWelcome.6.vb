' Rebuilds the welcome control's buttons when no skin is active; when a skin is ready it hands the
' work to ReloadSkinned instead. Every child control is removed except six controls whose names
' come from the string table, and the background is reset. Template and roster lists are then
' fetched for the current user. Roster buttons are stacked downward from the top, newest first,
' and at most six are made. Action buttons are stacked upward from both bottom corners, each
' placed 53 pixels above the last, so the order they are created in fixes their position.
' MoveRosterButtonsAndScrollbar finishes the layout.
#If NIMBUS = False Then
#If ALTISS = False Then
#If Not IRIS Then
Imports System.Collections.Generic
Imports WelroDex.Cloud.Arrange
Imports WelroDex.Cloud.Alerts
Imports WelroDex.Cloud.Classes
Imports WelroDex.Cloud.Session
Imports WelroDex.ListUtilsv2_0

Namespace WelroDex
Partial Friend Class uctWelcome
  Inherits UserControl

  Public Sub Reload()
    Dim i As Integer, Lists As ObsaTo.Core.Lists = Nothing, Rosters As List(Of String), Templates As List(Of String)
    Dim btnRotate As Button, btnSetup As Button, btnChangeLog As Button, btnAvailability As Button, btnLeave As Button
    Dim btnSwitchSites As Button, Sites As List(Of clAccess.Site), btnAdmin As Button
    Dim btnExit As Button, btnAbout As Button, btnHelp As Button, btnSMS As Button, btnPublish As Button, btnTheme As Button
    Dim indx As Integer, CtrlName As String, RosterList As List(Of DateTime)
    Dim TotalTemplates As Integer, TemplateIndex As Integer, TotalRosters As Integer, CurrentRoster As Integer, RosterIndex As Integer
    Dim LastRosterPos As Integer, RosterPos As Integer, RosterDate As DateTime, RosterButton As Button

    ' When the skin is ready, ReloadSkinned handles everything and nothing below runs.
    If Helpers2.SkinModule.IsSkinReady Then
      ReloadSkinned()
      Exit Sub
    End If

    Me.SuspendLayout()
    Me.BackgroundImage = Nothing

    ' Each of the twelve rotate buttons must exist under its built name, or setting Text on the
    ' missing one throws.
    For i = 1 To 12
      btnRotate = CType(CType(GetRotateGroup(Me), Control).Controls(StringResources2.StringTable.GetMessageText(1012052) & i.ToString()), Button)
      If _comodFiles.GarviDex.FortnightlyRoster Then
        btnRotate.Text = StringResources2.StringTable.GetMessageText(246902) & i.ToString()
      Else
        btnRotate.Text = StringResources2.StringTable.GetMessageText(246926) & i.ToString()
      End If
    Next

    ' The loop runs backward so RemoveAt never shifts the index of a control not yet visited.
    ' vsbMain is detached but not disposed, because it is added back below when there are more
    ' than six rosters.
    For indx = Me.Controls.Count - 1 To 0 Step -1
      CtrlName = Me.Controls(indx).Name
      Select Case CtrlName
        Case StringResources2.StringTable.GetMessageText(763708), StringResources2.StringTable.GetMessageText(1010600), StringResources2.StringTable.GetMessageText(1011960), StringResources2.StringTable.GetMessageText(1011992), StringResources2.StringTable.GetMessageText(1011522), StringResources2.StringTable.GetMessageText(30152)
        Case Else
          Dim RemovedCtrl As Control = Me.Controls(indx)
          Me.Controls.RemoveAt(indx)
          If RemovedCtrl IsNot vsbMain Then RemovedCtrl.Dispose()
      End Select
    Next

    ' The background image was cleared above, so no image remains when the red branch applies or
    ' the image option is disabled.
    If App.RosterHelpers.ShowInactive AndAlso Not modSession.DisableChangesToDataOnServer Then
      Me.BackColor = Color.Red
    ElseIf Not _comodFiles.LocOpts.Roster.DisableBGImage Then
      Me.BackgroundImage = CType(GetBackgroundPicture(Me), Control).BackgroundImage
    End If

    ApplyPendingLayout(Me)
    SetupRotatingRosters()

    Rosters = New List(Of String)
    Lists = Nothing

    ' Lists is filled by reference. On a False result, SetupTemplates is skipped and Rosters stays
    ' empty, so only the leading roster button is created.
    If modAPIListv2_0.Get(CType(Me.Parent, Form), modSession.Username, True, False, True, False, False, Lists, True) Then
      Templates = New List(Of String)
      TotalTemplates = Lists.Templates.Count - 1
      For TemplateIndex = 0 To TotalTemplates
        Templates.Add(CStr(GetTemplateName(Lists.Templates(TemplateIndex))))
      Next
      SetupTemplates(Templates)

      RosterList = New List(Of DateTime)
      TotalRosters = Lists.Rosters.Count - 1
      For CurrentRoster = 0 To TotalRosters
        RosterList.Add(GetRosterStartDate(Lists.Rosters(CurrentRoster)))
      Next
      ' The dates are sorted ascending and then read backward, so the newest comes first: for
      ' start dates 3, 10 and 17 March, Rosters holds 17, 10, 3.
      RosterList.Sort()

      For RosterIndex = RosterList.Count - 1 To 0 Step -1
        Try
          ' Dates are stored as strings and converted back with CDate below. An entry whose
          ' conversion fails is skipped by the empty Catch.
          Rosters.Add(CStr(RosterList(RosterIndex)))
        Catch ex As Exception
        End Try
      Next
    End If

    ' This leading button takes the first slot, so roster buttons start one 63-pixel step below
    ' WELCOME_SCREEN_BUTTONS_TOP. It shares btnRoster_Click with the roster buttons.
    AddHandler CreatePanelButton(StringResources2.StringTable.GetMessageText(1012096), StringResources2.StringTable.GetMessageText(1012122), WELCOME_SCREEN_BUTTONS_LEFT, WELCOME_SCREEN_BUTTONS_TOP, WELCOME_SCREEN_BUTTONS_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT).Click, AddressOf btnRoster_Click

    LastRosterPos = Rosters.Count - 1
    For RosterPos = 0 To LastRosterPos
      ' The skin check is always False here, since the skinned case has already exited, so only
      ' positions 0 to 5 get buttons.
      If Not Helpers2.SkinModule.IsSkinReady AndAlso RosterPos > 5 Then Exit For

      RosterDate = CDate(Rosters(RosterPos))
      ' The end date is the start date plus 13 days for fortnightly rosters, otherwise plus 6: a 3
      ' March start shows 16 March or 9 March. The top is TOP + 63 × (pos + 1), so position 5 sits
      ' at TOP + 378.
      RosterButton = CreatePanelButton(StringResources2.StringTable.GetMessageText(1012208) & CStr(RosterPos + 1), Format(RosterDate, StringResources2.StringTable.GetMessageText(22826)) & StringResources2.StringTable.GetMessageText(5448) & Format(RosterDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), StringResources2.StringTable.GetMessageText(22826)) & StringResources2.StringTable.GetMessageText(4824) & GetWeekText(RosterDate), WELCOME_SCREEN_BUTTONS_LEFT, WELCOME_SCREEN_BUTTONS_TOP + 63 * (RosterPos + 1), WELCOME_SCREEN_BUTTONS_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
      ' Tag holds the start date, which the finalised check below reads back.
      RosterButton.Tag = RosterDate
      RosterButton.BackColor = SystemColors.Control
      RosterButton.ForeColor = Color.Green

      ' Finalised rosters get a green background with black text. All others keep the control
      ' colour with green text.
      If _comodFiles.FinalisedRosters IsNot Nothing AndAlso _comodFiles.FinalisedRosters.ContainsDate(CDate(RosterButton.Tag)) Then
        RosterButton.BackColor = Color.Green
        RosterButton.ForeColor = Color.Black
      End If

      AddHandler RosterButton.Click, AddressOf btnRoster_Click
    Next

    ' The left column is anchored bottom-left and starts 22 pixels above the bottom edge. Each
    ' later button goes 53 pixels above the one before: Changelog, Availability, Leave, an
    ' optional site switch, Alerts and an optional Admin.
    btnSetup = CreatePanelButton(StringResources2.StringTable.GetMessageText(1012258), StringResources2.StringTable.GetMessageText(27388), 20, Me.Height - WELCOME_SCREEN_BUTTONS_HEIGHT - 22, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    btnSetup.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    AddHandler btnSetup.Click, AddressOf btnSetup_Click

    btnChangeLog = CreatePanelButton(StringResources2.StringTable.GetMessageText(1012278), StringResources2.StringTable.GetMessageText(752414), 20, btnSetup.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    btnChangeLog.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    AddHandler btnChangeLog.Click, AddressOf btnChangeLog_Click

    btnAvailability = CreatePanelButton(StringResources2.StringTable.GetMessageText(1012306), StringResources2.StringTable.GetMessageText(509984), 20, btnChangeLog.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    btnAvailability.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    AddHandler btnAvailability.Click, AddressOf btnAvailability_Click

    btnLeave = CreatePanelButton(StringResources2.StringTable.GetMessageText(1012340), StringResources2.StringTable.GetMessageText(78944), 20, btnAvailability.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    btnLeave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    AddHandler btnLeave.Click, AddressOf btnLeave_Click
    ' Availability is hidden when the site uses the combined leave form.
    btnAvailability.Visible = Not _comodFiles.SiteSettings.UseCombinedLeaveForm

    Sites = Nothing
    ' Sites is filled by reference, and its Count is read with no Nothing check.
    _comodMain.GetAccessibleSites(Me.ParentForm, Sites, False, False)

    ' The site-switch button appears only when more than one site is accessible. Alerts is stacked
    ' above whichever button ends up on top.
    If Sites.Count > 1 Then
      btnSwitchSites = CreatePanelButton(StringResources2.StringTable.GetMessageText(1012390), StringResources2.StringTable.GetMessageText(1012422), 20, btnLeave.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
      btnSwitchSites.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
      AddHandler btnSwitchSites.Click, AddressOf btnSwitchSites_Click
      btnAlerts = CreatePanelButton(StringResources2.StringTable.GetMessageText(776272), StringResources2.StringTable.GetMessageText(676434), 20, btnSwitchSites.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    Else
      btnAlerts = CreatePanelButton(StringResources2.StringTable.GetMessageText(776272), StringResources2.StringTable.GetMessageText(676434), 20, btnLeave.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    End If
    btnAlerts.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    AddHandler btnAlerts.Click, AddressOf btnAlerts_Click

    ' Or evaluates both the engineer check and the portal check every time.
    If _comodFiles.Access.LoggedInAsSystemEngineer() Or modSportal.SiteUsingPortal(modSportal.SiteCodeForSportal()) Then
      btnAdmin = CreatePanelButton(StringResources2.StringTable.GetMessageText(1012450), StringResources2.StringTable.GetMessageText(597052), 20, btnAlerts.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
      btnAdmin.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
      AddHandler btnAdmin.Click, AddressOf btnAdmin_Click
    End If

    _comodSerialise.ReadQualifications(Nothing, False, True, True)
    LoadAlerts()

    ' The later assignment from gLeaveBookingEnabled overwrites this, so that call alone decides
    ' whether Leave is visible.
    If Not _comodFiles.Access.LoggedInAsSystemEngineer() Then
      btnLeave.Visible = False
    End If

    ' The right column is anchored bottom-right and mirrors the left one. Exit sits at the bottom,
    ' with About, Help, SMS, Publish and Theme each 53 pixels higher.
    btnExit = CreatePanelButton(StringResources2.StringTable.GetMessageText(233106), StringResources2.StringTable.GetMessageText(29676), Me.Width - EXIT_BUTTON_WIDTH - 20, Me.Height - WELCOME_SCREEN_BUTTONS_HEIGHT - 22, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    btnExit.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    AddHandler btnExit.Click, AddressOf btnExit_Click

    btnAbout = CreatePanelButton(StringResources2.StringTable.GetMessageText(1012470), StringResources2.StringTable.GetMessageText(1012490), Me.Width - EXIT_BUTTON_WIDTH - 20, btnExit.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    btnAbout.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    AddHandler btnAbout.Click, AddressOf btnAbout_Click

    btnHelp = CreatePanelButton(StringResources2.StringTable.GetMessageText(1012504), StringResources2.StringTable.GetMessageText(1012522), Me.Width - EXIT_BUTTON_WIDTH - 20, btnAbout.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    btnHelp.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    AddHandler btnHelp.Click, AddressOf btnHelp_Click

    btnSMS = CreatePanelButton(StringResources2.StringTable.GetMessageText(784462), StringResources2.StringTable.GetMessageText(747470), Me.Width - EXIT_BUTTON_WIDTH - 20, btnHelp.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    btnSMS.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    AddHandler btnSMS.Click, AddressOf btnSMS_Click

    btnPublish = CreatePanelButton(StringResources2.StringTable.GetMessageText(691332), StringResources2.StringTable.GetMessageText(784574), Me.Width - EXIT_BUTTON_WIDTH - 20, btnSMS.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    btnPublish.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    AddHandler btnPublish.Click, AddressOf btnPublish_Click

    btnLeave.Visible = _comodMain.gLeaveBookingEnabled()
    ' These fields keep references to the Leave and Availability buttons for use elsewhere in the
    ' class.
    LeaveButton = btnLeave
    AvailabilityButton = btnAvailability

    ' The timer is only switched on here, never off, so it stays as it was when the portal is not
    ' live.
    If modSportal.SitePortalIsLive(modSportal.SiteCodeForSportal()) Then
      CType(GetSportalTimerCheck(Me), Timer).Enabled = True
    End If

    btnTheme = CreatePanelButton(StringResources2.StringTable.GetMessageText(1012534), StringResources2.StringTable.GetMessageText(42252), Me.Width - EXIT_BUTTON_WIDTH - 20, btnPublish.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
    btnTheme.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    AddHandler btnTheme.Click, AddressOf btntheme_Click

    ' A scrollbar is needed only when there are more rosters than the six buttons shown. With 10
    ' rosters, Maximum is 10 and LargeChange is 6, so a WinForms scrollbar's highest reachable
    ' Value is 10 − 6 + 1 = 5.
    If Rosters.Count > 6 Then
      vsbMain.Name = StringResources2.StringTable.GetMessageText(1012554)
      vsbMain.Left = WELCOME_SCREEN_BUTTONS_LEFT + WELCOME_SCREEN_BUTTONS_WIDTH + 20
      Me.Controls.Add(vsbMain)
      AddHandler vsbMain.ValueChanged, AddressOf vsbMain_ValueChanged
      vsbMain.Top = WELCOME_SCREEN_BUTTONS_TOP
      vsbMain.Height = 422
      vsbMain.Minimum = 1
      vsbMain.SmallChange = 1
      vsbMain.LargeChange = 6
      vsbMain.Maximum = Rosters.Count
    End If

    ' Positioning of the roster buttons and scrollbar is done here after every button exists.
    MoveRosterButtonsAndScrollbar()
  End Sub

End Class
End Namespace
#End If
#End If
#End If
