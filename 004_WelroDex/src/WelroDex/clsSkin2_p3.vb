' Rebuilds a form of group boxes and buttons into a themed card layout, with redraw locked while
' it works. Top-level visible buttons are restyled and moved, in order of their X position, into a
' bottom panel docked to the form. Each group box with buttons becomes an ImageCardControl: its
' visible buttons move into the card's holder panel, and a link label, sorted by the button's Top,
' stands in for each one. The cards go into a scrolling FlowLayoutPanel inside a fill panel, all
' sized to the largest card. The form is then sized for three cards per row and three rows,
' centered, and its panels colored.
Namespace WelroDex
Partial Public Class clsSkin2

    Public Sub SkinControlMain(ByRef Item As Form, Optional AlternatePanelColors As Boolean = False)
        Dim hdrFontSize As Integer
        Dim lnkFontSize As Integer
        Dim textColor As Color?
        Dim fontcolor As Color?
        Dim bodyBackColor As Color?
        Dim bx As SortedList
        Dim mainpanel As Panel
        Dim flp1 As FlowLayoutPanel
        Dim p1 As Panel
        Dim pnlX As Integer
        Dim pnlY As Integer
        Dim pnlW As Integer
        Dim btnHeights As Integer
        Dim brect As ucsizerpanel
        Dim ctlIndx As Integer
        Dim cntrl As Control
        Dim grbut As Control
        Dim xx As Integer
        Dim grpList As SortedList
        Dim bpanel As Panel
        Dim btnItem As Object
        Dim grpCtl As Control
        Dim p_GB As ImageCardControl
        Dim p_gb2 As ImageCardControl
        Dim lastGB As ImageCardControl
        Dim sc2np As SortedList
        Dim rowCounter As Integer
        Dim ctlZ As Integer
        Dim b_rel As ControlRef
        Dim c_bg As ButtonClickHandler
        Dim lnkSync As LinkLabelSync
        Dim ib As LinkLabel
        Dim maxLen As Integer
        Dim tempmaxLen As Integer
        Dim ncntrl As Object
        Dim gbItem As Object
        Dim thedrawingpnl As Object
        Dim tlist As List(Of Object)
        Dim theme As clsSkin2.clTheme
        Dim strHead As ucthd3

        ' With no theme selected the form is left exactly as it was.
        If CurrentThemeEnum = clsSkin2.ethemeColors.NoTheme Then
            Exit Sub
        End If

        ' Header and link font sizes are fixed here rather than taken from the theme.
        hdrFontSize = 16
        lnkFontSize = 12
        theme = CurrentTheme
        textColor = theme.FormBody.ForeColor
        fontcolor = theme.FormBody.ForeColor
        bodyBackColor = theme.FormBody.BackColor
        bx = New SortedList

        mainpanel = New Panel
        mainpanel.BackColor = Color.Transparent
        mainpanel.Name = StringResources2.StringTable.GetMessageText(29496) & ThisForm.Name
        mainpanel.Dock = DockStyle.Fill
        mainpanel.BorderStyle = BorderStyle.None
        mainpanel.Padding = New Padding(0)
        mainpanel.Margin = New Padding(0)

        flp1 = New FlowLayoutPanel
        flp1.Margin = New Padding(0)
        flp1.Padding = New Padding(10)
        flp1.BorderStyle = BorderStyle.None
        flp1.AutoScroll = True
        flp1.AutoScrollMargin = New Size(10, 10)
        flp1.WrapContents = True

        p1 = Nothing
        pnlX = 2
        pnlY = 0
        pnlW = 0
        btnHeights = 0

        flp1.FlowDirection = FlowDirection.LeftToRight
        flp1.Width = ThisForm.Width
        flp1.Height = ThisForm.Height
        ' The flow panel and the bottom button panel use the title back color, while cards use the
        ' body back color, so cards stand out against the background.
        flp1.BackColor = theme.FormTitle.BackColor.Value
        flp1.Dock = DockStyle.Fill
        flp1.Name = StringResources2.StringTable.GetMessageText(29512)

        ThisForm.FormBorderStyle = FormBorderStyle.None
        ' Window redraw stays locked until the final LockWindowUpdate(0) at the end, so the many
        ' intermediate moves and resizes are not painted.
        Helpers2.SkinModule.LockWindowUpdate(ThisForm.Handle.ToInt32())

        tlist = New List(Of Object)
        brect = Nothing

        'collect the bottom buttons and measure the group boxes
        ctlIndx = ThisForm.Controls.Count - 1
        ' Walking from the last index down lets RemoveAt drop a sizer panel without shifting the
        ' indices still to be visited.
        Do While ctlIndx >= 0
            cntrl = ThisForm.Controls(ctlIndx)
            If TypeOf cntrl Is ucsizerpanel Then
                brect = CType(cntrl, ucsizerpanel)
                ThisForm.Controls.RemoveAt(ctlIndx)
            End If

            ' pnlY keeps the largest total height of visible buttons found in any single group
            ' box; it becomes the starting card height below.
            If TypeOf cntrl Is GroupBox Then
                btnHeights = 0
                For Each grbut In cntrl.Controls
                    If TypeOf grbut Is Button Then
                        If grbut.Visible Then
                            btnHeights = btnHeights + grbut.Height
                        End If
                    End If
                Next
                If btnHeights > pnlY Then
                    pnlY = btnHeights
                End If
            ElseIf (TypeOf cntrl Is Button And cntrl.Visible) Then
                ' The bottom panel's height is 1.5 times the tallest button after this +3 but
                ' before the later ×1.1. For example, a 23 px button becomes 26, giving a 39 px
                ' panel, and is then resized to CInt(28.6) = 29.
                cntrl.Height = cntrl.Height + 3
                If p1 Is Nothing Then
                    p1 = New Panel
                    p1.Height = 1
                    p1.BorderStyle = BorderStyle.None
                End If
                If p1.Height < cntrl.Height * 1.5 Then
                    p1.Height = CInt(cntrl.Height * 1.5)
                End If
                p1.Name = StringResources2.StringTable.GetMessageText(30110)

                ' Buttons are keyed by X so they can be laid out left to right. On a clash the key
                ' is bumped past any run of taken keys: with 100 and 101 taken, a button at X =
                ' 100 is stored under 102, after the earlier ones.
                xx = CType(cntrl, Button).Location.X
                If bx.ContainsKey(xx) Then
                    Do While bx.ContainsKey(xx + 1)
                        xx = xx + 1
                    Loop
                    bx.Add(xx + 1, cntrl)
                Else
                    bx.Add(xx, cntrl)
                End If

                cntrl.Top = 5
                cntrl.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                pnlX = pnlX + (cntrl.Width + 2)
                CType(cntrl, Button).FlatStyle = FlatStyle.Flat
                CType(cntrl, Button).Font = MakeFont(cntrl.Font.Size, FontStyle.Regular, FontStyle.Regular, "")
                CType(cntrl, Button).UseVisualStyleBackColor = True
                cntrl.BackColor = theme.Button.BackColor.Value
                cntrl.ForeColor = theme.Button.ForeColor.Value
                cntrl.Height = CInt(cntrl.Height * 1.1)
                CType(cntrl, Button).FlatAppearance.BorderColor = theme.Button.ForeColor.Value
                CType(cntrl, Button).FlatAppearance.MouseOverBackColor = theme.Button.HoverBackColor.Value
            End If

            ctlIndx = ctlIndx - 1
        Loop

        pnlX = 5
        ' Without any visible top-level button, no group box is converted and the method returns
        ' here.
        If p1 Is Nothing Then
            Exit Sub
        End If

        'lay out the buttons in the bottom panel from left to right
        For Each btnItem In bx.Values
            CallByName(btnItem, StringResources2.StringTable.GetMessageText(29976), CallType.Let, pnlX)
            p1.Controls.Add(CType(btnItem, Control))
            CallByName(btnItem, StringResources2.StringTable.GetMessageText(30136), CallType.Let, 5)
            pnlX = CInt(pnlX + (CallByName(btnItem, StringResources2.StringTable.GetMessageText(29456), CallType.Get) + 5))
        Next

        p1.BackColor = theme.FormTitle.BackColor.Value
        p1.Dock = DockStyle.Bottom
        p1.BringToFront()
        ' The form grows by the bottom panel's height before the panel docks, so the existing
        ' content keeps its room. The sizer panel removed earlier is put back after it.
        ThisForm.Height += p1.Height
        ThisForm.Controls.Add(p1)
        If brect IsNot Nothing Then
            ThisForm.Controls.Add(brect)
        End If

        ' Cards start 40 px taller than the tallest button stack. Three visible 25 px buttons in
        ' one group give 75, so 115.
        pnlY = pnlY + 40
        grpList = New SortedList
        bpanel = Nothing

        'turn each group box into a panel with link labels
        For Each grpCtl In ThisForm.Controls
            If Left(grpCtl.Name, 1) <> StringResources2.StringTable.GetMessageText(25222) Then
                If grpCtl.Name = StringResources2.StringTable.GetMessageText(30152) Then
                    bpanel = CType(grpCtl, Panel)
                End If
                If grpCtl.Name = StringResources2.StringTable.GetMessageText(30178) Then
                    grpCtl.Name = grpCtl.Name
                End If

                If TypeOf grpCtl Is GroupBox Then
                    p_GB = New ImageCardControl
                    tlist.Add(p_GB)
                    p_gb2 = p_GB
                    p_gb2.Name = StringResources2.StringTable.GetMessageText(29960) & grpCtl.Name
                    p_gb2.Tag = Helpers2.SkinModule.ReadActiveColors()
                    p_gb2.BackColor = bodyBackColor.Value
                    p_gb2.ForeColor = fontcolor.Value
                    p_gb2.Height = pnlY
                    CType(GetHeaderLabel(p_gb2), Control).Font = MakeFont(hdrFontSize, FontStyle.Regular, FontStyle.Regular, "")
                    CType(GetHeaderLabel(p_gb2), Label).Text = grpCtl.Text

                    sc2np = New SortedList
                    rowCounter = 10
                    ctlZ = grpCtl.Controls.Count - 1
                    ' Adding a button to the card's holder panel removes it from the group box's
                    ' Controls. Iterating downward keeps the remaining indices valid while that
                    ' happens.
                    Do While ctlZ >= 0
                        ' Each ControlRef, LinkLabelSync and ButtonClickHandler is built from the
                        ' instance made in the previous pass.
                        b_rel = New ControlRef(b_rel)
                        b_rel.Control = grpCtl.Controls(ctlZ)
                        If TypeOf b_rel.Control Is Button Then
                            If b_rel.Control.Visible Then
                                lnkSync = New LinkLabelSync(lnkSync)
                                lnkSync.Source = b_rel
                                lnkSync.Link = New LinkLabel
                                CType(GetHolderPanel(p_gb2), Control).Controls.Add(lnkSync.Source.Control)
                                ' Links are keyed by their button's Top. Two visible buttons in
                                ' one group box with the same Top make SortedList.Add throw.
                                sc2np.Add(lnkSync.Source.Control.Top, lnkSync.Link)
                                lnkSync.Link.Enabled = True

                                ' A click on the link goes to a handler whose Target is the
                                ' original button. The button's TextChanged and VisibleChanged
                                ' events are routed to the sync object, which also holds the link.
                                c_bg = New ButtonClickHandler(c_bg)
                                c_bg.Target = CType(lnkSync.Source.Control, Button)
                                AddHandler lnkSync.Link.Click, AddressOf c_bg.OnClick
                                AddHandler CType(lnkSync.Source.Control, Button).TextChanged, AddressOf lnkSync.OnSourceTextChanged
                                AddHandler CType(lnkSync.Source.Control, Button).VisibleChanged, AddressOf lnkSync.OnSourceVisibleChanged

                                lnkSync.Link.Text = lnkSync.Source.Control.Text
                                lnkSync.Link.Name = StringResources2.StringTable.GetMessageText(29816) & lnkSync.Source.Control.Name
                                lnkSync.Link.Font = MakeFont(lnkFontSize, FontStyle.Regular, FontStyle.Regular, "")
                                lnkSync.Link.ForeColor = fontcolor.Value
                                lnkSync.Link.BackColor = Color.Transparent
                                lnkSync.Link.ActiveLinkColor = lnkSync.Link.ForeColor
                                lnkSync.Link.VisitedLinkColor = lnkSync.Link.ForeColor
                                lnkSync.Link.LinkBehavior = LinkBehavior.HoverUnderline
                                lnkSync.Link.Enabled = lnkSync.Source.Control.Enabled
                                lnkSync.Link.DisabledLinkColor = Color.Gray
                                lnkSync.Link.ActiveLinkColor = fontcolor.Value
                                lnkSync.Link.VisitedLinkColor = fontcolor.Value
                                lnkSync.Link.LinkColor = fontcolor.Value
                                lnkSync.Link.AutoSize = True
                                lnkSync.Link.Left = 0
                                lnkSync.Link.Top = rowCounter
                                ' These positions are provisional; the links are repositioned
                                ' below in Top order.
                                rowCounter = lnkSync.Link.Top + lnkSync.Link.Height

                                ' The right-hand panel widens to 110% of the widest link, e.g. a
                                ' 120 px link makes it 132 px. pnlW tracks the widest card seen
                                ' across all groups.
                                If lnkSync.Link.Width * 1.1 >= p_gb2.rhsPanel.Width Then
                                    p_gb2.rhsPanel.Width = CInt(lnkSync.Link.Width * 1.1)
                                End If
                                If pnlW < p_gb2.lhspanel.Width + p_gb2.rhsPanel.Width Then
                                    pnlW = p_gb2.lhspanel.Width + p_gb2.rhsPanel.Width
                                    p_GB.Width = pnlW + 10
                                    p_GB.Height = pnlY
                                End If
                            End If
                        End If
                        ctlZ = ctlZ - 1
                    Loop

                    ' Links are stacked in the vertical order of their buttons, 4 px apart,
                    ' starting at 10. Three 17 px links land at 10, 31 and 52.
                    rowCounter = 10
                    For Each ib In sc2np.Values
                        ib.Top = rowCounter
                        p_gb2.rhsPanel.Controls.Add(ib)
                        rowCounter = rowCounter + (ib.Height + 4)
                    Next

                    p_gb2 = Nothing
                    ' The group box is hidden, not removed, and its card is keyed by TabIndex, so
                    ' cards later appear in tab order. Two group boxes with the same TabIndex make
                    ' Add throw.
                    grpCtl.Visible = False
                    If TypeOf grpCtl Is GroupBox Then
                        grpList.Add(grpCtl.TabIndex, p_GB)
                    End If

                    lastGB = p_GB
                    maxLen = 0
                    tempmaxLen = 10
                    ' The width comes from the largest late-bound sum found among the link labels.
                    ' The height sums a late-bound value over every control in the panel, between
                    ' 10 px margins, and then adds 20%. For example, three controls yielding 17
                    ' each give 10 + 51 + 10 = 71, and CInt(85.2) = 85.
                    For Each ncntrl In lastGB.rhsPanel.Controls
                        If TypeOf ncntrl Is LinkLabel Then
                            If maxLen < CallByName(ncntrl, StringResources2.StringTable.GetMessageText(29456), CallType.Get) Then
                                maxLen = CInt(CallByName(ncntrl, StringResources2.StringTable.GetMessageText(29456), CallType.Get) + CallByName(ncntrl, StringResources2.StringTable.GetMessageText(29976), CallType.Get))
                            End If
                        End If
                        tempmaxLen = CInt(tempmaxLen + CallByName(ncntrl, StringResources2.StringTable.GetMessageText(29988), CallType.Get))
                    Next
                    tempmaxLen = tempmaxLen + 10

                    lastGB.Width = CInt(lastGB.lhspanel.Width + maxLen * 1.1)
                    lastGB.Height = CInt(tempmaxLen * 1.2)
                    If pnlY < lastGB.Height Then
                        pnlY = lastGB.Height
                    End If
                    If pnlW < lastGB.Width + 5 Then
                        pnlW = lastGB.Width + 5
                    End If
                    lastGB = Nothing
                End If
            End If
        Next

        ' Cards with no links are never shown.
        For Each gbItem In grpList.Values
            If CType(gbItem, ImageCardControl).rhsPanel.Controls.Count > 0 Then
                flp1.Controls.Add(CType(gbItem, Control))
            End If
        Next

        ' Every card gets the same size, the largest height and width met in any group.
        For Each ctlItem As Control In flp1.Controls
            ctlItem.Height = pnlY
            ctlItem.Width = pnlW
        Next

        ' A panel found by name is hidden but still passed to SetPanelColors through tlist. A
        ' header control twice the card width takes its place, and SetFlowBreak makes anything
        ' added after it start a new row.
        If bpanel IsNot Nothing Then
            strHead = New ucthd3
            strHead.HeaderText.Text = StringResources2.StringTable.GetMessageText(30200)
            bpanel.Visible = False
            tlist.Add(bpanel)
            strHead.Name = StringResources2.StringTable.GetMessageText(30220)
            strHead.BackColor = bodyBackColor.Value
            strHead.ForeColor = fontcolor.Value
            strHead.Height = pnlY
            strHead.Width = pnlW * 2 + 5
            strHead.HeaderText.Font = MakeFont(hdrFontSize, FontStyle.Regular, FontStyle.Regular, "")
            bpanel.Visible = False
            flp1.Controls.Add(strHead)
            flp1.SetFlowBreak(strHead, True)
        End If

        ' Only cards are resized again, so the header keeps its double width.
        For Each thedrawingpnl In flp1.Controls
            If TypeOf thedrawingpnl Is ImageCardControl Then
                CType(thedrawingpnl, Control).Height = pnlY
                CType(thedrawingpnl, Control).Width = pnlW
            End If
        Next

        ' Docked controls at the back of the z-order claim their edges first. Sending the bottom
        ' panel and sizer back, and bringing the fill panel forward, lets the flow area take only
        ' the remaining space.
        If p1 IsNot Nothing Then
            p1.SendToBack()
        End If
        If brect IsNot Nothing Then
            brect.SendToBack()
        End If

        flp1.Padding = New Padding(0, 0, 0, 0)
        mainpanel.Padding = New Padding(0, 0, 0, 0)
        mainpanel.BorderStyle = BorderStyle.None
        mainpanel.Controls.Add(flp1)
        flp1.BringToFront()
        mainpanel.SendToBack()
        flp1.Dock = DockStyle.Fill
        ThisForm.Controls.Add(mainpanel)
        flp1.Dock = DockStyle.Fill

        ' The form is sized for a grid of three by three cards. With pnlW = 200 it is 620 px wide
        ' plus five border widths; with pnlY = 130 the fill panel is 420 px high.
        ThisForm.FormBorderStyle = FormBorderStyle.Sizable
        ThisForm.Width = pnlW * 3 + 20
        mainpanel.BringToFront()
        mainpanel.Height = pnlY * 3 + 30
        ThisForm.Height = pnlY * 3 + p1.Height + mainpanel.Top + 75
        ThisForm.Width += _activeBorderWidth * 5
        ThisForm.FormBorderStyle = FormBorderStyle.None

        'center the form on the first screen
        ThisForm.Top = (Screen.AllScreens(0).WorkingArea.Height - ThisForm.Height) \ 2
        ThisForm.Left = (Screen.AllScreens(0).WorkingArea.Width - ThisForm.Width) \ 2

        If _borderEnabled Then
            ThisForm.BackColor = Color.Red
        End If

        ' Colors are applied to the cards and the hidden panel collected in tlist, optionally
        ' alternating. Only then is the redraw lock released so everything paints once.
        SetPanelColors(tlist, AlternatePanelColors)
        Helpers2.SkinModule.LockWindowUpdate(0)
    End Sub

End Class
End Namespace
