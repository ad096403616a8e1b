' Turns a list of menu items into a column of link labels inside a card's right-hand panel, in a
' fixed order: items without sub-items first, then items with sub-items, then a separator and one
' specially matched item last. The first pass builds that order in a local list. The second pass
' walks it, adding an optional bold header label and one link per visible item. Items with
' sub-items become bold headings and hand their sub-items to SkinReportsAddOption with a 15-pixel
' deeper indent. Plain items of the type named by message 29862 get click handlers.
Imports MessageStrings = StringTable.StringTable

Namespace WelroDex
Partial Public Class clsSkin2

#Region "Skin Options"

#Region "Reports"

    ''' <summary>
    ''' The running vertical position is subtop; subheaderfound ensures at most one header label is
    ''' added per call.
    ''' </summary>
    Public Sub AddGroupedMenuOptions(ByRef GBPanel As ImageCardControl, ByVal GroupPanelFontColor As System.Drawing.Color, ByVal GroupPanelFontSize As Integer, ByVal OptionList As Object, ByVal llleft As Integer)
        Dim subtop As Integer
        Dim subheader As Label
        Dim header As String
        Dim subheaderfound As Boolean
        Dim item As Object
        Dim ctrl As System.Windows.Forms.Control
        Dim lnk As LinkLabel
        Dim linkEnabled As Boolean
        Dim linkVisible As Boolean
        Dim binder As MenuItemClickBinder
        Dim colorder As New List(Of Object)
        Dim matchedItem As Object = Nothing

        ' Leaf menu items are queued in source order. An item whose looked-up property equals
        ' message 29676 is held back instead. If several match, only the last is kept. Entries
        ' that are not ToolStripMenuItem are skipped unless they match.
        For Each opt As Object In OptionList
            If CallByName(opt, MessageStrings.GetMessageText(27414), CallType.Get) = MessageStrings.GetMessageText(29676) Then
                matchedItem = opt
            ElseIf TypeOf opt Is ToolStripMenuItem AndAlso CType(opt, ToolStripMenuItem).DropDownItems.Count = 0 Then
                colorder.Add(opt)
            End If
        Next

        ' A second pass appends the items with sub-items, so they always follow the leaf items.
        For Each opt As Object In OptionList
            If TypeOf opt Is ToolStripMenuItem Then
                If CType(opt, ToolStripMenuItem).DropDownItems.Count > 0 Then
                    colorder.Add(opt)
                End If
            End If
        Next

        ' The held-back item goes at the end, preceded by a new separator that draws no line here
        ' and is only turned into a link.
        If matchedItem IsNot Nothing Then
            colorder.Add(New ToolStripSeparator)
            colorder.Add(matchedItem)
        End If

        subheaderfound = False

        For Each item In colorder

            ' Once the panel has controls, subtop becomes the bottom of the control at the last
            ' index. The earlier assignments are overwritten. Because each added control is
            ' brought to the front (index 0), the last index is the one at the back of the
            ' z-order.
            If GBPanel.rhsPanel.Controls.Count <> 0 Then
                GBPanel.rhsPanel.AutoScroll = True
                GBPanel.rhsPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink
                subtop = 10
                subtop = (GBPanel.rhsPanel.Controls.Count - 1) * GBPanel.rhsPanel.Controls(GBPanel.rhsPanel.Controls.Count - 1).Height
                subtop = subtop + (10 + GBPanel.rhsPanel.Controls(GBPanel.rhsPanel.Controls.Count - 1).Height * 2)
                ctrl = GBPanel.rhsPanel.Controls(GBPanel.rhsPanel.Controls.Count - 1)
                subtop = ctrl.Top + ctrl.Height
            ElseIf TypeOf item Is ToolStripMenuItem AndAlso CallByName(CallByName(item, MessageStrings.GetMessageText(29688), CallType.Get), MessageStrings.GetMessageText(26208), CallType.Get) = 0 Then
                If Not subheaderfound Then
                    subtop = 10
                    subheader = New Label
                    subheader.Padding = New System.Windows.Forms.Padding(llleft, 10, 0, 3)
                    subheader.Dock = DockStyle.Top
                    GBPanel.rhsPanel.Controls.Add(subheader)
                    ' With DockStyle.Top, bringing the control to the front docks it below the
                    ' controls added before it.
                    subheader.BringToFront()
                    subheader.Name = MessageStrings.GetMessageText(29718) & GBPanel.Name
                    subheader.Tag = MessageStrings.GetMessageText(29728)
                    subheader.AutoSize = True
                    subheader.Font = MakeFont(GroupPanelFontSize, FontStyle.Bold, FontStyle.Italic, "")
                    header = GBPanel.lblHeader.Text

                    ' The header is suffixed with message 29638 unless it already ends with it or
                    ' with message 29670, or equals message 29658.
                    If GBPanel.lblHeader.Text.EndsWith(MessageStrings.GetMessageText(29638)) OrElse GBPanel.lblHeader.Text = MessageStrings.GetMessageText(29658) OrElse header.EndsWith(MessageStrings.GetMessageText(29670)) Then
                        subheader.Text = GBPanel.lblHeader.Text
                    Else
                        subheader.Text = GBPanel.lblHeader.Text & MessageStrings.GetMessageText(29638)
                    End If

                    subheader.Top = subtop
                    subheader.Left = llleft
                    ' Example: a font height of 15 gives subtop = CInt(10 + 18) = 28.
                    subtop = CInt(10 + subheader.Font.Height * 1.2)
                    subheaderfound = True
                End If
            ElseIf Not subheaderfound Then
                subheaderfound = True
            End If

            linkEnabled = True
            linkVisible = True

            ' Both flags default to True, so an item lacking either property, or throwing while it
            ' is read, still shows as an enabled link.
            Try
                linkEnabled = CBool(CallByName(item, MessageStrings.GetMessageText(29776), CallType.Get))
            Catch ex As System.Exception
            End Try

            Try
                linkVisible = CBool(CallByName(item, MessageStrings.GetMessageText(29794), CallType.Get))
            Catch ex As System.Exception
            End Try

            If linkVisible Then
                lnk = New LinkLabel
                lnk.Dock = DockStyle.Top
                lnk.Padding = New System.Windows.Forms.Padding(llleft, 1, 0, 0)
                GBPanel.rhsPanel.Controls.Add(lnk)
                lnk.BringToFront()
                lnk.Name = CStr(MessageStrings.GetMessageText(29816) & CallByName(item, MessageStrings.GetMessageText(26222), CallType.Get))

                If CallByName(item, MessageStrings.GetMessageText(27414), CallType.Get) = MessageStrings.GetMessageText(29676) Then
                    lnk.Font = MakeFont(GroupPanelFontSize, FontStyle.Bold, FontStyle.Italic, "")
                Else
                    lnk.Font = MakeFont(GroupPanelFontSize, FontStyle.Regular, FontStyle.Regular, "")
                End If

                lnk.ForeColor = GroupPanelFontColor
                lnk.BackColor = System.Drawing.Color.Transparent
                lnk.ActiveLinkColor = lnk.ForeColor
                lnk.VisitedLinkColor = lnk.ForeColor
                lnk.LinkBehavior = Windows.Forms.LinkBehavior.HoverUnderline

                ' Count = 1 means this link is the panel's only control. Unless the property at
                ' 29826 is true, the link shows the card header text instead of the item text, and
                ' subtop moves up by 10.
                If GBPanel.rhsPanel.Controls.Count = 1 AndAlso Not CallByName(item, MessageStrings.GetMessageText(29826), CallType.Get) Then
                    If GBPanel.lblHeader.Text.EndsWith(MessageStrings.GetMessageText(29638)) OrElse GBPanel.lblHeader.Text = MessageStrings.GetMessageText(29658) Then
                        lnk.Text = GBPanel.lblHeader.Text
                    Else
                        lnk.Text = GBPanel.lblHeader.Text & MessageStrings.GetMessageText(29638)
                    End If
                    subtop = subtop - 10
                Else
                    lnk.Text = CStr(CallByName(item, MessageStrings.GetMessageText(27414), CallType.Get))
                End If

                lnk.Enabled = True
                lnk.DisabledLinkColor = System.Drawing.Color.Gray
                lnk.ActiveLinkColor = GroupPanelFontColor
                lnk.VisitedLinkColor = GroupPanelFontColor
                lnk.LinkColor = GroupPanelFontColor
                lnk.AutoSize = True
                ' The link is enabled above only to set its colors. The item's own Enabled value
                ' is applied last.
                lnk.Enabled = linkEnabled

                If TypeOf item Is ToolStripSeparator Then
                    lnk.Top = subtop + 10
                Else
                    ' The multiplier is 1 only when the item has sub-items and subtop is not 10.
                    ' Example: subtop 40 and height 20 give Top 60. A leaf item gives Top 40.
                    lnk.Top = subtop + lnk.Height * If(CBool(CallByName(CallByName(item, MessageStrings.GetMessageText(29688), CallType.Get), MessageStrings.GetMessageText(26208), CallType.Get) > 0 And subtop <> 10), 1, 0)
                End If

                lnk.Left = llleft
                subtop = subtop + lnk.Height

                If Not TypeOf item Is ToolStripSeparator Then
                    If item.GetType().Name = MessageStrings.GetMessageText(29862) And CallByName(CallByName(item, MessageStrings.GetMessageText(29688), CallType.Get), MessageStrings.GetMessageText(26208), CallType.Get) = 0 Then
                        AddHandler lnk.Click, AddressOf SendBridaToAudit
                        ' The click first goes to SendBridaToAudit and then to the binder, which
                        ' is given the original menu item.
                        binder = New MenuItemClickBinder(binder)
                        binder.Item = CType(item, ToolStripItem)
                        AddHandler lnk.Click, AddressOf binder.OnClick
                    ElseIf TypeOf item Is ToolStripMenuItem And CallByName(CallByName(item, MessageStrings.GetMessageText(29688), CallType.Get), MessageStrings.GetMessageText(26208), CallType.Get) > 0 Then
                        lnk.Tag = MessageStrings.GetMessageText(29728)
                        lnk.Font = MakeFont(GroupPanelFontSize, FontStyle.Bold, FontStyle.Italic, "")
                        lnk.Padding = New System.Windows.Forms.Padding(llleft, 10, 0, 3)
                        SkinReportsAddOption(GBPanel, GroupPanelFontColor, GroupPanelFontSize, CallByName(item, MessageStrings.GetMessageText(29688), CallType.Get), llleft + 15)
                    End If
                End If
            End If

        Next

    End Sub

#End Region

#End Region

End Class
End Namespace
