' Replaces a form's menu strips with a themed, scrollable set of cards. Each available top-level
' menu entry becomes an ImageCardControl whose header shows the entry's text and whose options
' come from its drop-down items via SkinReportsAddOption. Each card is sized from the options it
' holds, and all cards then share the widest width. SetPanelColors colours the cards, and a
' FlowLayoutPanel holding them fills the form, or the pnlMain of a form whose type is named
' "checkbox". Unless Reskin is set, the form is then resized to fit the cards and the screen.
Namespace WelroDex
    Partial Public Class clsSkin2

        ''' <summary>
        ''' Attempts to fix all reports on the current form, if there are any
        ''' </summary>
        ''' <param name="item">Form to be skinned</param>
        ''' <param name="AlternatePanelColors">Set to true if the rows in the report need to alternate between colours, rather than a gradient</param>
        Public Sub SkinReports(ByRef item As Form, Optional ByVal AlternatePanelColors As Boolean = False, Optional ByVal Reskin As Boolean = False, Optional ByVal IgnoreNoTheme As Boolean = False)
            ' Unless IgnoreNoTheme is passed, a NoTheme default leaves the form untouched.
            If Not IgnoreNoTheme Then
                If GetDefaultColors() = ethemeColors.NoTheme Then
                    Return
                End If
            End If

            Dim headerFontSize As Integer = 14
            Dim optionFontSize As Integer = 10
            Dim cTheme As clTheme = Me.CurrentTheme

            ' ThisForm is assigned only while it is still Nothing, and everything below reads
            ' ThisForm rather than item, so a later call with a different form still works on the
            ' first form stored.
            If TypeOf item Is Form AndAlso item.TopLevel Then
                If ThisForm Is Nothing Then
                    ThisForm = item
                End If
            End If

            ' An exact, case-sensitive match on the runtime type name decides whether the cards go
            ' into pnlMain instead of the form itself.
            Dim IsCheckBox As Boolean = (ThisForm.GetType().Name = "checkbox")
            Dim foreColor As Color? = cTheme.FormBody.ForeColor
            Dim bckcolor As Color? = cTheme.FormBody.BackColor
            Dim sortedbycoltotal As New SortedList

            Dim flp As FlowLayoutPanel
            flp = New FlowLayoutPanel
            ' Naming the panel after the form lets the ContainsKey check further down find and
            ' dispose the panel from an earlier call instead of stacking a second one.
            flp.Name = "flp" & ThisForm.Name
            flp.Margin = New System.Windows.Forms.Padding(10)
            flp.Padding = New System.Windows.Forms.Padding(10)
            flp.BorderStyle = BorderStyle.None
            flp.AutoScroll = True
            flp.AutoScrollMargin = New System.Drawing.Size(10, 10)
            flp.WrapContents = True
            flp.FlowDirection = FlowDirection.TopDown

            ' This is only reachable with IgnoreNoTheme set, because a NoTheme default otherwise
            ' returned above.
            If GetDefaultColors().ToString().StartsWith("NoTheme") Then
                Dim bcktitlecolor As Color? = cTheme.FormTitle.BackColor
                item.BackColor = bcktitlecolor.Value
            End If

            Dim bgPanelList As New List(Of Object)
            Dim maxPanelHeight As Integer = 0
            Dim maxPanelWidth As Integer = 0
            Dim totalHeight As Integer = 0
            ' Starting at 1 and adding one per available entry makes panelCount - 1 the number of
            ' cards when the form width is set.
            Dim panelCount As Integer = 1

            For Each ctrl As Object In ThisForm.Controls
                If TypeOf ctrl Is MenuStrip Then
                    'Every menu entry gets its own BG panel
                    For Each menuItem As Object In ctrl.Items
                        ' A card is created and listed for every entry, even unavailable ones, so
                        ' SetPanelColors receives more cards than are added to flp when some
                        ' entries are hidden.
                        Dim BGPanel As New ImageCardControl
                        bgPanelList.Add(BGPanel)
                        If CBool(menuItem.Available) Then
                            panelCount = panelCount + 1
                            If TypeOf menuItem Is ToolStripMenuItem Then
                                BGPanel.lblHeader.Text = CType(menuItem, ToolStripMenuItem).Text
                            End If

                            Dim newPanel As ImageCardControl = BGPanel
                            newPanel.Name = CStr("pnl" + menuItem.Text)
                            newPanel.Tag = GetDefaultColors()
                            newPanel.BackColor = bckcolor.Value
                            newPanel.ForeColor = foreColor.Value
                            ' Placeholder height, replaced once the options have been measured.
                            newPanel.Height = 600
                            newPanel.lblHeader.Font = MakeFont(headerFontSize, FontStyle.Regular, FontStyle.Regular, "")
                            If TypeOf menuItem Is ToolStripMenuItem Then
                                newPanel.lblHeader.Text = CType(menuItem, ToolStripMenuItem).Text
                            End If
                            newPanel.AutoScroll = False
                            newPanel.AutoScroll = True
                            newPanel = Nothing

                            ' Only ToolStripMenuItem entries have drop-down options to add.
                            If TypeOf menuItem Is ToolStripMenuItem Then
                                ' The sizing loop below reads the controls in rhsPanel, so the
                                ' options must be added before it runs.
                                SkinReportsAddOption(BGPanel, foreColor.Value, optionFontSize, CType(menuItem, ToolStripMenuItem).DropDownItems, 0)
                            End If

                            'Size the panel to the options it holds
                            Dim lastPanel As ImageCardControl = BGPanel
                            ' Starting maxBottom at 10 gives a card with no options a small height
                            ' rather than zero.
                            Dim maxRight As Integer = 0
                            Dim maxBottom As Integer = 10
                            For Each opt As Object In lastPanel.rhsPanel.Controls
                                If maxRight < opt.Width + opt.Left Then
                                    maxRight = CInt(opt.Width + opt.Left)
                                End If
                                If opt.Top + opt.Height > maxBottom Then
                                    maxBottom = CInt(opt.Top + opt.Height)
                                End If
                            Next
                            maxBottom = maxBottom + 10
                            ' Keeps the card tall enough for its header plus 10 pixels even when
                            ' the options are shorter.
                            If lastPanel.lhsHEader.Top + lastPanel.lblHeader.Height + 10 > maxBottom Then
                                maxBottom = lastPanel.lhsHEader.Top + lastPanel.lblHeader.Height + 10
                            End If

                            ' For example, with lhsPanel 120 wide, options reaching 300 and
                            ' maxBottom 200, the card becomes 120 + 330 = 450 wide and 220 high.
                            BGPanel.Width = CInt(lastPanel.lhsPanel.Width + maxRight * 1.1)
                            BGPanel.Height = CInt(maxBottom * 1.1)

                            If maxPanelHeight < BGPanel.Height Then
                                maxPanelHeight = BGPanel.Height
                            End If
                            If maxPanelHeight < BGPanel.lhsHEader.Top + BGPanel.lblHeader.Height Then
                                maxPanelHeight = BGPanel.lhsHEader.Top + BGPanel.lblHeader.Height + 5
                            End If
                            If maxPanelWidth < BGPanel.Width + 5 Then
                                maxPanelWidth = BGPanel.Width + 5
                            End If

                            ' The card is renamed from its header text with spaces removed, so two
                            ' entries with the same text give cards with the same name.
                            BGPanel.Name = Replace(BGPanel.lblHeader.Text, " ", "")
                            lastPanel = Nothing
                            flp.Controls.Add(BGPanel)
                        End If
                    Next
                    ' The menu strip is hidden once its entries have been turned into cards.
                    ctrl.Visible = False
                End If
            Next

            SetPanelColors(bgPanelList, AlternatePanelColors) 'For FRL, sets default BG colours

            Dim maxBottomAll As Integer = 0
            For Each pnl As Object In flp.Controls
                ' maxPanelWidth carries 5 extra pixels, so subtracting them sets every card to the
                ' widest card's width.
                pnl.Width = maxPanelWidth - 5
                If maxBottomAll < pnl.Height Then
                    maxBottomAll = CInt(pnl.Height + pnl.Top + 90)
                End If
                If True Or Not pnl.Name = "pnlHidden" Then
                    ' The summed card heights drive the form height below.
                    totalHeight = CInt(totalHeight + pnl.Height)
                End If
            Next

            If Not Reskin Then
                ' A form whose bottom edge lies beyond the working area height is moved to the
                ' top-left corner.
                If ThisForm.Top + ThisForm.Height > Screen.PrimaryScreen.WorkingArea.Height Then
                    ThisForm.Top = 5
                    ThisForm.Left = 5
                End If
            End If

            flp.Dock = DockStyle.Fill
            flp.BorderStyle = BorderStyle.None

            If IsCheckBox Then
                With CObj(ThisForm).pnlMain
                    .Controls.Clear()
                    .Controls.Add(flp)
                End With
            Else
                ' Disposes the panel left by an earlier call, found by the form-based name.
                If ThisForm.Controls.ContainsKey(flp.Name) Then ThisForm.Controls(flp.Name).Dispose()
                ThisForm.Controls.Add(flp)
            End If

            If Not Reskin Then
                ' With the widest card at 450 (maxPanelWidth 455) and three cards, panelCount is
                ' 4, giving 455 * 3 plus five border widths.
                ThisForm.Width = maxPanelWidth * (panelCount - 1) + _activeBorderWidth * 5
                ThisForm.Height = totalHeight + 110
                ' Height is capped by the primary screen, while width is capped by the screen that
                ' holds the form.
                If ThisForm.Height > Screen.PrimaryScreen.WorkingArea.Height Then
                    ThisForm.Height = Screen.PrimaryScreen.WorkingArea.Height - 10
                End If
                Dim screenWidth As Integer = Screen.FromControl(ThisForm).WorkingArea.Width
                If ThisForm.Width > screenWidth Then
                    ThisForm.Width = screenWidth
                End If
            End If

            ' Raises the panel above the form's remaining controls.
            flp.BringToFront()
        End Sub

    End Class
End Namespace
