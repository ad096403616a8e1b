' Rebuilds the welcome screen on every reload. It first clears the panels and named controls left
' by an earlier load, handing their buttons back to the designer groups. It then fetches the
' user's templates and roster start dates and lays out three card panels (templates, rotating
' rosters and rosters), plus stacks of action buttons along the left and right edges. Template and
' week buttons are not created here; they are moved out of grpTemplate and grpRotate into the
' cards, so ReturnPanelButtons must run before they can be found again. Finalised rosters and
' templates are painted green at the very end, after button flattening.
Imports Msg = StringTable.StringTable

Namespace WelroDex
   Partial Friend Class uctWelcome
      Inherits UserControl

      Public Sub ReloadSkinned()
         Dim skin As New Utils
         ' Returns before anything is torn down, so with no theme the screen from the previous
         ' load stays exactly as it was.
         If GetCurrentThemeColors() = clsSkin2.ethemeColors.NoTheme Then Exit Sub

         Dim skin2 As New clsSkin2(GetCurrentThemeColors(), Helpers2.SkinModule.DisplayStyle, False)
         Dim useThemeColours As Boolean = True
         Dim activeColours As clsSkin2.ethemeColors = Helpers2.SkinModule.ReadActiveColors()
         Dim backColour As Color = skin2.CurrentTheme.FormBody.BackColor.Value
         Dim foreColour As Color = skin2.CurrentTheme.FormBody.ForeColor.Value
         Dim templatePanel As New ImageCardControl
         Dim rotatePanel As New ImageCardControl
         Dim headerFont As Font = clsSkin2.MakeFont(16, FontStyle.Regular, FontStyle.Regular, "")
         ' Each card takes its colours from its own range. The template card uses the colour
         ' GetNextPanelColor picks after the active colours. The roster card uses Teal itself. The
         ' rotating card uses the colour picked after Teal.
         Dim ranges As clsSkin2.clThemeColorRanges = skin2.ColorRanges(GetNextPanelColor(skin2, CInt(activeColours)))
         Dim tealRanges As clsSkin2.clThemeColorRanges = skin2.ColorRanges(clsSkin2.ethemeColors.Teal)
         Dim rotateRanges As clsSkin2.clThemeColorRanges = skin2.ColorRanges(GetNextPanelColor(skin2, CInt(tealRanges.ThemeEnum)))
         Me.BackColor = skin2.CurrentTheme.FormBody.BackColor.Value
         ' The name passed is the prefix plus the group's name, the same name given to the cards
         ' below, so cards from the previous load are found, emptied back into their groups and
         ' disposed.
         ReturnPanelButtons(GetResourceString(1012022) & grpTemplate.Name, grpTemplate)
         ReturnPanelButtons(Msg.GetMessageText(1012022) & grpRotate.Name, grpRotate)
         Dim oldWelcomeCtl As Control = Me.Controls(GetResourceString(1011946))
         If oldWelcomeCtl IsNot Nothing Then oldWelcomeCtl.Dispose()
         Dim maxWidth As Integer = 0

         'Remove controls left over from a previous load
         For i As Integer = Me.Controls.Count - 1 To 0 Step -1
            Dim ctrlName As String = Me.Controls(i).Name
            Select Case ctrlName
               Case Msg.GetMessageText(763708), GetResourceString(1010600), GetResourceString(1011960), Msg.GetMessageText(1011992), GetResourceString(1011522), Msg.GetMessageText(30152)
                  If Not Me.Controls(i).Name.StartsWith(Msg.GetMessageText(25222)) Then
                     Me.Controls.RemoveAt(i)
                  End If
            End Select
         Next

         Dim rosterDates As New List(Of String)
         Dim templateNames As New List(Of String)
         Dim lists As ObsaTo.Core.Lists = Nothing
         ' Get fills lists through its ByRef argument. Only when it returns True are templates and
         ' rosters read. Otherwise both lists stay empty: slot 1 becomes the add-template button
         ' and the roster card shows only the new-roster button.
         If ListUtilsv2_0.modAPIListv2_0.Get(DirectCast(Me.Parent, Form), Cloud.Session.modSession.Username, True, False, True, False, False, lists, True) Then
            For templateIndex As Integer = 0 To lists.Templates.Count - 1
               templateNames.Add(GetTemplateName(lists.Templates(templateIndex)))
            Next
            Dim startDates As New List(Of Date)
            For rosterIndex As Integer = 0 To lists.Rosters.Count - 1
               startDates.Add(lists.Rosters(rosterIndex).StartDate)
            Next
            ' Sorting ascending and then reading backwards stores the dates newest first. For
            ' example 1, 8 and 15 March become 15, 8, 1. They are kept as strings and turned back
            ' into dates with CDate further down.
            startDates.Sort()
            For dateIndex As Integer = startDates.Count - 1 To 0 Step -1
               Try
                  rosterDates.Add(CStr(startDates(dateIndex)))
               Catch
               End Try
            Next
         End If

         'Templates panel
         Dim tplGroup As ImageCardControl = templatePanel
         ' tplGroup and templatePanel are the same card, so settings made through either name
         ' apply to the one control.
         tplGroup.lblHeader.Font = headerFont
         tplGroup.Name = GetResourceString(1012022) & grpTemplate.Name
         tplGroup.rhsPanel.AutoScroll = True
         tplGroup.rhsPanel.Width = 200
         tplGroup.Top = grpTemplate.Top
         ' Walks backwards because adding a button to the card re-parents it, which removes it
         ' from grpTemplate.Controls and shrinks that collection. Every child of grpTemplate must
         ' be a Button, or DirectCast throws.
         For ctlIndex As Integer = grpTemplate.Controls.Count - 1 To 0 Step -1
            Dim moveBtn As Button = DirectCast(grpTemplate.Controls(ctlIndex), Button)
            tplGroup.rhsPanel.Controls.Add(moveBtn)
         Next
         tplGroup.lblHeader.Text = grpTemplate.Text
         grpTemplate.Visible = False
         Me.Controls.Add(tplGroup)
         tplGroup.Height = grpTemplate.Height + 10

         maxWidth = 90
         ' Slots 1 to 16 are found by prefix plus number. A slot is shown only when a template
         ' exists for it. AutoSize is switched on to measure the caption's natural width and
         ' switched off again. Hidden slots are measured too, and maxWidth never drops below 90.
         For templateNo As Integer = 1 To 16
            Dim templateBtn As Button = DirectCast(templatePanel.rhsPanel.Controls(GetResourceString(1012034) & templateNo.ToString()), Button)
            If templateBtn IsNot Nothing Then
               templateBtn.Visible = (templateNo <= templateNames.Count)
               If templateNo <= templateNames.Count Then
                  templateBtn.Text = templateNames(templateNo - 1)
               End If
               templateBtn.AutoSize = True
               maxWidth = Math.Max(maxWidth, templateBtn.Width)
               templateBtn.AutoSize = False
            End If
         Next

         ' Reads one property of each button by late binding. When that value starts with the
         ' template-button prefix, maxWidth is passed into another property.
         For Each item As Object In templatePanel.rhsPanel.Controls
            If TypeOf item Is Button Then
               If CallByName(item, GetResourceString(26222), CallType.Get).ToString().StartsWith(Msg.GetMessageText(1012034)) Then
                  CallByName(item, GetResourceString(29364), CallType.Let, maxWidth)
               End If
            End If
         Next

         ' The first free slot after the last template becomes the add button. For example, 5
         ' templates show slot 6 with the add caption; with 16 templates there is no add button.
         ' From here on templateCount includes that extra button.
         Dim templateCount As Integer = templateNames.Count
         If templateCount < 16 Then
            templateCount += 1
            Dim addTemplateBtn As Button = DirectCast(templatePanel.rhsPanel.Controls(Msg.GetMessageText(1012034) & templateCount.ToString()), Button)
            If addTemplateBtn IsNot Nothing Then
               addTemplateBtn.Visible = True
               addTemplateBtn.Text = GetResourceString(779682)
            End If
         End If
         templatePanel.lhspanel.Width = 115
         ' Up to 8 buttons fit in one column. Height is 325 - 37 * (8 - n), but never below 128: n
         ' = 3 gives 140, n = 1 gives 66 and so 128. With 9 or more, the right panel holds two
         ' columns of maxWidth + 10 at a fixed height of 325 and scrolls.
         If templateCount < 9 Then
            templatePanel.Width = templatePanel.lhspanel.Width + maxWidth + 15
            templatePanel.Height = Math.Max(128, 325 - 37 * (8 - templateCount))
         Else
            templatePanel.rhsPanel.Width = (maxWidth + 10) * 2
            templatePanel.rhsPanel.Height = 325
            templatePanel.Width = templatePanel.lhspanel.Width + (maxWidth + 10) * 2 + 10
            templatePanel.Height = 325
         End If

         ' useThemeColours is set True above, so the card's colours come from its range rather
         ' than from the form body.
         If useThemeColours Then
            backColour = ranges.FormTitleBackColor
            foreColour = ranges.FormTitleForeColor
         Else
            tplGroup.BackColor = backColour
            tplGroup.ForeColor = foreColour
         End If
         tplGroup.BackColor = backColour
         tplGroup.ForeColor = foreColour
         ' Applies the chosen back and fore colours through the skin, each under its own resource
         ' key.
         skin2.Colorise(tplGroup, backColour, Msg.GetMessageText(23612))
         skin2.Colorise(tplGroup, foreColour, GetResourceString(32774))
         modRosterPublishing.DoCatchUp(Cloud.Session.modSession.Username, rosterDates, App.RosterHelpers.CurrentStaff)

         'Rotating rosters panel
         Dim rotGroup As ImageCardControl = rotatePanel
         rotGroup.lblHeader.Font = headerFont
         rotGroup.lblHeader.AutoSize = False
         rotGroup.lblHeader.Dock = DockStyle.Fill
         rotGroup.Name = Msg.GetMessageText(1012022) & grpRotate.Name
         rotGroup.Top = grpRotate.Top
         rotGroup.Height = grpRotate.Height
         rotGroup.rhsPanel.AutoScroll = True
         rotGroup.rhsPanel.Width = 200
         ' Starts the card lhspanel.Width - 10 to the left of grpRotate. When rotating rosters are
         ' in use, Left is set again below so the card sits flush against the right edge.
         rotGroup.Left = grpRotate.Left - rotGroup.lhspanel.Width + 10
         If useThemeColours Then
            backColour = rotateRanges.FormTitleBackColor
            foreColour = rotateRanges.FormTitleForeColor
         Else
            rotGroup.BackColor = backColour
            rotGroup.ForeColor = foreColour
         End If
         rotGroup.BackColor = backColour
         rotGroup.ForeColor = foreColour
         skin2.Colorise(rotGroup, backColour, GetResourceString(23612))
         skin2.Colorise(rotGroup, foreColour, GetResourceString(32774))
         Me.Controls.Add(rotGroup)

         ' Moves week buttons 1 to 12 from grpRotate into the card, captioned for fortnightly or
         ' weekly rosters. Setting the colours to Nothing (Color.Empty) makes them take the card's
         ' colours. maxWidth keeps the template width and only grows here.
         For weekNo As Integer = 1 To 12
            Dim weekBtn As Button = DirectCast(grpRotate.Controls(GetResourceString(1012052) & weekNo.ToString()), Button)
            If weekBtn IsNot Nothing Then
               If _comodFiles.GarviDex.FortnightlyRoster Then
                  weekBtn.Text = GetResourceString(246902) & weekNo.ToString()
               Else
                  weekBtn.Text = GetResourceString(246926) & weekNo.ToString()
               End If
               weekBtn.BackColor = Nothing
               weekBtn.ForeColor = Nothing
               rotGroup.rhsPanel.Controls.Add(weekBtn)
               If maxWidth < weekBtn.Width Then
                  maxWidth = weekBtn.Width
               End If
            End If
         Next
         rotGroup.lblHeader.Text = grpRotate.Text
         rotGroup.Height = grpRotate.Height + 10
         grpRotate.Visible = False

         For rotNo As Integer = 1 To 12
            Dim rotBtn As Button = DirectCast(rotatePanel.rhsPanel.Controls(GetResourceString(1012052) & rotNo.ToString()), Button)
            If rotBtn IsNot Nothing Then
               If _comodFiles.GarviDex.FortnightlyRoster Then
                  rotBtn.Text = Msg.GetMessageText(246902) & rotNo.ToString()
               Else
                  rotBtn.Text = Msg.GetMessageText(246926) & rotNo.ToString()
               End If
            End If
         Next

         ' Shows only as many week buttons as WeekCount. All 12 must exist in the card, or the
         ' DirectCast result is Nothing and setting Visible throws.
         If _comodFiles.SiteSettings.RotatingRosters.Use Then
            rotatePanel.Visible = True
            For weekIndex As Integer = 1 To 12
               DirectCast(rotatePanel.rhsPanel.Controls(Msg.GetMessageText(1012052) & weekIndex.ToString()), Button).Visible = (weekIndex <= _comodFiles.SiteSettings.RotatingRosters.WeekCount)
            Next
            ' With 7 or more weeks the panel is widened to 2.3 times maxWidth, for example 100
            ' gives 230. With fewer it stays 95 wide and its height is 248 - 37 * (6 - n), so 4
            ' weeks give 174.
            If _comodFiles.SiteSettings.RotatingRosters.WeekCount >= 7 Then
               rotatePanel.rhsPanel.Width = CInt(maxWidth * 2.3)
               rotatePanel.Width = CInt(rotatePanel.lhspanel.Width + maxWidth * 2.3)
               rotatePanel.rhsPanel.Height = 248
            Else
               rotatePanel.rhsPanel.Width = 95
               rotatePanel.rhsPanel.Height = 248 - 37 * (6 - _comodFiles.SiteSettings.RotatingRosters.WeekCount)
            End If
            rotatePanel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' Right-anchored, 5 pixels in from this control's right edge, so it stays there when
            ' the screen resizes.
            rotatePanel.Left = Me.Width - rotatePanel.Width - 5
         Else
            rotatePanel.Visible = False
         End If

         Me.BringToFront()
         Me.BackgroundImage = Nothing
         ' A red background takes priority over the background image. It applies when inactive
         ' items are shown and server changes are not disabled.
         If App.RosterHelpers.ShowInactive AndAlso Not Cloud.Session.modSession.DisableChangesToDataOnServer Then
            Me.BackColor = Color.Red
         ElseIf Not _comodFiles.LocOpts.Roster.DisableBGImage Then
            Me.BackgroundImage = DirectCast(GetBackgroundPicture(Me), Control).BackgroundImage
         End If
         ApplyPendingLayout(Me)

         'Rosters panel
         Dim rosterPanel As New ImageCardControl
         With rosterPanel
            .Name = GetResourceString(1012070)
            .lblHeader.Font = headerFont
            If useThemeColours Then
               backColour = tealRanges.FormTitleBackColor
               foreColour = tealRanges.FormTitleForeColor
            Else
               .BackColor = backColour
               .ForeColor = foreColour
            End If
            .BackColor = backColour
            .ForeColor = foreColour
         End With

         ' The helpdesk control docks to the bottom of the roster card, and the designer's
         ' pnlHelpdesk is hidden.
         Dim helpdesk As New ucthd3
         rosterPanel.Controls.Add(helpdesk)
         pnlHelpdesk.Visible = False
         helpdesk.Dock = DockStyle.Bottom

         Dim flpRosters As New FlowLayoutPanel
         flpRosters.BackColor = backColour
         flpRosters.ForeColor = foreColour
         flpRosters.AutoScroll = True
         flpRosters.Dock = DockStyle.Fill
         rosterPanel.rhsPanel.Controls.Add(flpRosters)
         rosterPanel.Width = 400
         rosterPanel.lblHeader.Text = Msg.GetMessageText(217932)
         skin2.Colorise(rosterPanel, backColour, Msg.GetMessageText(23612))
         skin2.Colorise(rosterPanel, foreColour, Msg.GetMessageText(32774))
         rosterPanel.rhsPanel.Padding = New Padding(3, 16, 16, 16)

         ' The new-roster button shares btnRoster_Click with the date buttons built below.
         Dim newRosterBtn As Button = CreatePanelButton(Msg.GetMessageText(1012096), GetResourceString(1012122), WELCOME_SCREEN_BUTTONS_LEFT, WELCOME_SCREEN_BUTTONS_TOP, WELCOME_SCREEN_BUTTONS_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         AddHandler newRosterBtn.Click, AddressOf btnRoster_Click
         flpRosters.Controls.Add(newRosterBtn)

         Dim lblGroup1 As New Label
         Dim lblGroup2 As New Label
         Dim lblGroup3 As New Label
         Dim labelFont As New Font(Msg.GetMessageText(28060), 18.0F)
         Dim group1Buttons As New List(Of Control)
         Dim group2Buttons As New List(Of Control)
         Dim group3Buttons As New List(Of Control)
         lblGroup1.Font = labelFont
         lblGroup2.Font = labelFont
         lblGroup3.Font = labelFont
         lblGroup1.Text = Msg.GetMessageText(1012146)
         lblGroup2.Text = GetResourceString(917826)
         lblGroup3.Text = Msg.GetMessageText(1012180)
         group1Buttons.Add(newRosterBtn)

         lblGroup1.BorderStyle = BorderStyle.None
         lblGroup1.AutoSize = True
         lblGroup1.TextAlign = ContentAlignment.BottomLeft
         lblGroup1.Margin = New Padding(0, 10, 0, 0)
         lblGroup1.Padding = New Padding(0)
         lblGroup1.Height = labelFont.Height

         lblGroup2.BorderStyle = BorderStyle.None
         lblGroup2.AutoSize = True
         lblGroup2.TextAlign = ContentAlignment.BottomLeft
         lblGroup2.Margin = New Padding(0, 10, 0, 0)

         lblGroup3.BorderStyle = BorderStyle.None
         lblGroup3.AutoSize = True
         lblGroup3.TextAlign = ContentAlignment.BottomLeft
         lblGroup3.Margin = New Padding(0, 10, 0, 0)

         newRosterBtn.Margin = New Padding(10, 0, 0, 6)

         ' Each caption is the start date, a separator, then the end date and the week text. The
         ' end date is 13 days on for fortnightly rosters and 6 days on otherwise: a fortnight
         ' starting 1 March ends 14 March. Tag keeps the Date for the finalised check at the end.
         For dateNo As Integer = 0 To rosterDates.Count - 1
            Dim startDate As Date = CDate(rosterDates(dateNo))
            Dim rosterBtn As Button = CreatePanelButton(GetResourceString(1012208) & CStr(dateNo + 1), Format(startDate, Msg.GetMessageText(22826)) & GetResourceString(5448) & Format(startDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), GetResourceString(22826)) & GetResourceString(4824) & GetWeekText(startDate), WELCOME_SCREEN_BUTTONS_LEFT, WELCOME_SCREEN_BUTTONS_TOP + 63 * (dateNo + 1), WELCOME_SCREEN_BUTTONS_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
            rosterBtn.Margin = New Padding(10, 0, 0, 6)
            rosterBtn.Tag = startDate
            ' Grouping depends only on text found in the caption. A button can match several
            ' groups or none. If several buttons match the first group's text, the last one
            ' becomes ThisRosterButton.
            If rosterBtn.Text.Contains(GetResourceString(918132)) Then
               ThisRosterButton = rosterBtn
               group1Buttons.Add(rosterBtn)
            End If
            If rosterBtn.Text.Contains(GetResourceString(445176)) Or rosterBtn.Text.Contains(GetResourceString(1012232)) Then
               group2Buttons.Add(rosterBtn)
            End If
            If rosterBtn.Text.Contains(GetResourceString(1012246)) Or rosterBtn.Text.Contains(GetResourceString(918162)) Then
               group3Buttons.Add(rosterBtn)
            End If
            AddHandler rosterBtn.Click, AddressOf btnRoster_Click
         Next

         ' Clear also removes the new-roster button, which is added back first through
         ' group1Buttons. A date button that matched no group is not put back, so it does not
         ' appear.
         flpRosters.Controls.Clear()
         If group1Buttons.Count > 0 Then
            flpRosters.Controls.Add(lblGroup1)
            flpRosters.SetFlowBreak(lblGroup1, True)
            Dim lastBtn1 As Button = Nothing
            For Each ctl1 As Control In group1Buttons
               flpRosters.Controls.Add(ctl1)
               lastBtn1 = DirectCast(ctl1, Button)
            Next
            ' A flow break after each group's last button makes the next group's label start on a
            ' new line. A group with no buttons is skipped, label included.
            flpRosters.SetFlowBreak(lastBtn1, True)
         End If
         If group2Buttons.Count > 0 Then
            flpRosters.Controls.Add(lblGroup2)
            flpRosters.SetFlowBreak(lblGroup2, True)
            Dim lastBtn2 As Button = Nothing
            For Each ctl2 As Control In group2Buttons
               flpRosters.Controls.Add(ctl2)
               lastBtn2 = DirectCast(ctl2, Button)
            Next
            flpRosters.SetFlowBreak(lastBtn2, True)
         End If
         If group3Buttons.Count > 0 Then
            flpRosters.Controls.Add(lblGroup3)
            flpRosters.SetFlowBreak(lblGroup3, True)
            Dim lastBtn3 As Button = Nothing
            For Each ctl3 As Control In group3Buttons
               flpRosters.Controls.Add(ctl3)
               lastBtn3 = DirectCast(ctl3, Button)
            Next
            flpRosters.SetFlowBreak(lastBtn3, True)
         End If

         rosterPanel.Parent = Me
         Me.Controls.Add(rosterPanel)
         ' Placed to the right of the template card. It reaches the rotating card when that is
         ' visible, and otherwise stops short of the right-hand button column. Ten pixels are then
         ' taken off as a gap.
         rosterPanel.Top = templatePanel.Top
         rosterPanel.Height = CInt(Me.Height * 0.98)
         rosterPanel.Left = templatePanel.Width + 10
         If rotatePanel.Visible Then
            rosterPanel.Width = rotatePanel.Left - rosterPanel.Left
         Else
            rosterPanel.Width = Me.Width - EXIT_BUTTON_WIDTH - 20 - rosterPanel.Left
         End If
         rosterPanel.Width -= 10
         ' Turns docking off and back on with a small height, so the flow panel is docked to fill
         ' the card at its new size.
         flpRosters.Dock = DockStyle.None
         flpRosters.Height = 10
         flpRosters.Dock = DockStyle.Fill
         rosterPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
         flpRosters.Invalidate()
         rosterPanel.Invalidate()
         rosterPanel.Margin = New Padding(0, 0, 0, 10)
         helpdesk.BackColor = Color.AliceBlue

         'Buttons on the left
         Dim setupBtn As Button = CreatePanelButton(Msg.GetMessageText(1012258), GetResourceString(27388), 20, Me.Height - WELCOME_SCREEN_BUTTONS_HEIGHT - 22, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         setupBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
         AddHandler setupBtn.Click, AddressOf btnSetup_Click

         Dim changeLogBtn As Button = CreatePanelButton(GetResourceString(1012278), GetResourceString(752414), 20, setupBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         changeLogBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
         AddHandler changeLogBtn.Click, AddressOf btnChangeLog_Click

         Dim availabilityBtn As Button = CreatePanelButton(GetResourceString(1012306), Msg.GetMessageText(676450), 20, changeLogBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         availabilityBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
         AddHandler availabilityBtn.Click, AddressOf btnAvailability_Click

         ' The leave caption depends on whether the combined leave form is used. The separate
         ' availability button is hidden in that case.
         Dim leaveBtn As Button = CreatePanelButton(Msg.GetMessageText(1012340), CStr(If(_comodFiles.SiteSettings.UseCombinedLeaveForm, GetResourceString(1012360), Msg.GetMessageText(78944))), 20, availabilityBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         leaveBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
         AddHandler leaveBtn.Click, AddressOf btnLeave_Click
         availabilityBtn.Visible = Not _comodFiles.SiteSettings.UseCombinedLeaveForm

         Dim sites As List(Of clAccess.Site) = Nothing
         _comodMain.GetAccessibleSites(Me.ParentForm, sites, False, False)
         ' The switch-sites button appears only when more than one site is accessible. It takes
         ' the slot above leave, pushing alerts and admin up one place. btnAlerts is a field, so
         ' LoadAlerts and other members can reach it.
         If sites.Count > 1 Then
            Dim switchSitesBtn As Button = CreatePanelButton(Msg.GetMessageText(1012390), GetResourceString(1012422), 20, leaveBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
            switchSitesBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            AddHandler switchSitesBtn.Click, AddressOf btnSwitchSites_Click

            btnAlerts = CreatePanelButton(GetResourceString(776272), GetResourceString(676434), 20, switchSitesBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
            btnAlerts.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            AddHandler btnAlerts.Click, AddressOf btnAlerts_Click

            Dim adminBtn As Button = CreatePanelButton(GetResourceString(1012450), GetResourceString(597052), 20, btnAlerts.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
            adminBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            AddHandler adminBtn.Click, AddressOf btnAdmin_Click
         Else
            btnAlerts = CreatePanelButton(Msg.GetMessageText(776272), GetResourceString(676434), 20, leaveBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
            btnAlerts.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            AddHandler btnAlerts.Click, AddressOf btnAlerts_Click

            Dim adminBtn As Button = CreatePanelButton(GetResourceString(1012450), Msg.GetMessageText(597052), 20, btnAlerts.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
            adminBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            AddHandler adminBtn.Click, AddressOf btnAdmin_Click
         End If

         ' Qualifications and alerts are loaded only after btnAlerts has been created, and leave
         ' visibility is set after the button exists. The leave and availability buttons are kept
         ' in properties.
         _comodSerialise.ReadQualifications(Nothing, False, True, True)
         LoadAlerts()
         leaveBtn.Visible = IsLeaveBookingEnabled()
         LeaveButton = leaveBtn
         AvailabilityButton = availabilityBtn
         If IsSitePortalLive(modSportal.SiteCodeForSportal()) Then
            SetTimerEnabled(GetSportalTimerCheck(Me), True)
         End If

         ' Each limit is the smaller of its default and the space available. For example, setupTop
         ' 600 with a 250-high grpTemplate gives 335, so heightLimit stays 300.
         Dim setupTop As Integer = setupBtn.Top
         Dim widthLimit As Integer = 500
         Dim heightLimit As Integer = 300
         If WELCOME_SCREEN_BUTTONS_LEFT - 20 < widthLimit Then
            widthLimit = WELCOME_SCREEN_BUTTONS_LEFT - 20
         End If
         If setupTop - grpTemplate.Height - 15 < heightLimit Then
            heightLimit = setupTop - grpTemplate.Height - 15
         End If

         'Buttons on the right
         Dim exitBtn As Button = CreatePanelButton(GetResourceString(233106), Msg.GetMessageText(29676), Me.Width - EXIT_BUTTON_WIDTH - 20, Me.Height - WELCOME_SCREEN_BUTTONS_HEIGHT - 22, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         exitBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
         AddHandler exitBtn.Click, AddressOf btnExit_Click

         Dim aboutBtn As Button = CreatePanelButton(Msg.GetMessageText(1012470), Msg.GetMessageText(1012490), Me.Width - EXIT_BUTTON_WIDTH - 20, exitBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         aboutBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
         AddHandler aboutBtn.Click, AddressOf btnAbout_Click

         Dim helpBtn As Button = CreatePanelButton(Msg.GetMessageText(1012504), Msg.GetMessageText(1012522), Me.Width - EXIT_BUTTON_WIDTH - 20, aboutBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         helpBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
         AddHandler helpBtn.Click, AddressOf btnHelp_Click

         Dim smsBtn As Button = CreatePanelButton(GetResourceString(784462), Msg.GetMessageText(747470), Me.Width - EXIT_BUTTON_WIDTH - 20, helpBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         smsBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
         AddHandler smsBtn.Click, AddressOf btnSMS_Click

         Dim publishBtn As Button = CreatePanelButton(Msg.GetMessageText(691332), GetResourceString(784574), Me.Width - EXIT_BUTTON_WIDTH - 20, smsBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         publishBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
         AddHandler publishBtn.Click, AddressOf btnPublish_Click

         Dim themeBtn As Button = CreatePanelButton(GetResourceString(1012534), Msg.GetMessageText(42252), Me.Width - EXIT_BUTTON_WIDTH - 20, publishBtn.Top - 53, EXIT_BUTTON_WIDTH, WELCOME_SCREEN_BUTTONS_HEIGHT)
         themeBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
         AddHandler themeBtn.Click, AddressOf btntheme_Click

         MoveRosterButtonsAndScrollbar()
         ' The template card is brought to the front last, so where cards overlap it is drawn
         ' above the rotating card, and both are above the roster card.
         rotatePanel.Parent = Me
         templatePanel.Parent = Me
         rotatePanel.BringToFront()
         templatePanel.BringToFront()

         ' Flattening uses a skin built from the active colours. Any exception it throws is
         ' ignored, so the screen still finishes loading.
         Dim flatSkin As New clsSkin2(Helpers2.SkinModule.ReadActiveColors(), Helpers2.SkinModule.DisplayStyle, False)
         Try
            flatSkin.FlattenButtons(GetFlattenTarget(Me))
         Catch
         End Try

         'Keep the current roster button's colours readable
         Try
            If ThisRosterButton IsNot Nothing Then
               Dim btnColour As Color = ThisRosterButton.BackColor
               Dim themeColour As clsSkin2.ethemeColors = GetCurrentThemeColors()
               ' When the theme's name starts with the resource prefix, the current roster button
               ' takes the form body colour and turns white on hover. Otherwise its normal and
               ' hover colours are swapped.
               If themeColour.ToString().StartsWith(GetResourceString(35724)) Then
                  btnColour = flatSkin.CurrentTheme.FormBody.BackColor.Value
                  ThisRosterButton.BackColor = btnColour
                  ThisRosterButton.FlatAppearance.MouseOverBackColor = Color.White
               Else
                  ThisRosterButton.BackColor = ThisRosterButton.FlatAppearance.MouseOverBackColor
                  ThisRosterButton.FlatAppearance.MouseOverBackColor = btnColour
               End If
            End If
         Catch
         End Try

         'Mark finalised rosters
         For Each rosterCtl As Control In flpRosters.Controls
            ' Buttons whose Tag date appears among the finalised rosters turn green. The check is
            ' skipped entirely when FinalisedRosters is Nothing.
            If TypeOf rosterCtl Is Button Then
               If _comodFiles.FinalisedRosters IsNot Nothing Then
                  If HasFinalisedRosterDate(_comodFiles.FinalisedRosters, CDate(rosterCtl.Tag)) Then
                     rosterCtl.BackColor = Color.Green
                  End If
               End If
            End If
         Next

         'Mark finalised templates
         For Each templateCtl As Control In templatePanel.rhsPanel.Controls
            ' Template buttons are matched by their caption text, so a renamed or add button
            ' matches only if its text is among the finalised entries.
            If TypeOf templateCtl Is Button Then
               If _comodFiles.FinalisedRosters IsNot Nothing Then
                  If HasFinalisedTemplate(_comodFiles.FinalisedRosters, templateCtl.Text) Then
                     templateCtl.BackColor = Color.Green
                  End If
               End If
            End If
         Next
      End Sub

      ''' <summary>
      ''' Moves the buttons of a panel built by an earlier load back into their original group, and
      ''' releases that panel, which this load builds anew.
      ''' </summary>
      Private Sub ReturnPanelButtons(panelName As String, target As Control)
         ' Does nothing when no card of that name exists, as on the first load.
         Dim oldPanel As ImageCardControl = TryCast(Me.Controls(panelName), ImageCardControl)
         If oldPanel Is Nothing Then Exit Sub
         ' Walks backwards because adding a control to target re-parents it and removes it from
         ' the card's collection. The card is disposed only after it is emptied, so the buttons
         ' moved out are not disposed with it.
         For i As Integer = oldPanel.rhsPanel.Controls.Count - 1 To 0 Step -1
            target.Controls.Add(oldPanel.rhsPanel.Controls(i))
         Next
         oldPanel.Dispose()
      End Sub
   End Class
End Namespace
