' Builds a vertical column of link labels in a card's right-hand panel from a set of menu options,
' one label per option. SkinReportsAddOption now only hands off to AddGroupedMenuOptions.
' SkinReportsAddOptionold first orders the options: top-level leaf items are folded into a single
' group menu, then items with sub-items follow, and the item whose text matches message 29676 goes
' last behind a separator. Each label is then placed below the panel's current last control. Items
' with sub-items recurse through SkinReportsAddOption, 15 pixels further right.
Imports WelroDex.WCRPayrollSERV
Imports WelroDex.WCRAttendanceSERV
Imports WelroDex.WLPayrollServ
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ServiceModel
Imports SolriNia
Imports Renci.SshNet
Imports System.Security.Cryptography
Imports WelroDex.WLCostServSERV
Imports WelroDex.WLSupportSERV
Imports C1.C1Pdf
Imports System.CodeDom.Compiler

Namespace WelroDex
Partial Public Class clsSkin2
    Sub SkinReportsAddOption(ByRef GBPanel As ImageCardControl, ByVal GroupPanelFontColor As System.Drawing.Color, ByVal GroupPanelFontSize As Integer, ByVal OptionList As Object, ByVal llleft As Integer)
        AddGroupedMenuOptions(GBPanel, GroupPanelFontColor, GroupPanelFontSize, OptionList, llleft)
    End Sub
    ''' <summary>
    ''' Options are read late-bound (Text, Enabled, DropDownItems), so OptionList can hold any
    ''' objects exposing those members.
    ''' </summary>
    Sub SkinReportsAddOptionold(ByRef GBPanel As ImageCardControl, ByVal GroupPanelFontColor As System.Drawing.Color, ByVal GroupPanelFontSize As Integer, ByVal OptionList As Object, ByVal llleft As Integer)
        Dim lbltop As Integer
        Dim glstopt As List(Of Object)
        Dim lastItem As Object
        Dim lbtn As LinkLabel
        Dim tsi1 As Control
        Dim active As Boolean
        Dim xhascontents As Boolean
        Dim grpMenu As ToolStripMenuItem

        glstopt = New List(Of Object)
        lastItem = Nothing
        ' The option matching message 29676 is held back so it can be appended at the end. Only
        ' menu items without sub-items go into the leaf list here.
        For Each opt In OptionList
            If opt.Text = StringResources2.StringTable.GetMessageText(29676) Then
                lastItem = opt
            Else
                If TypeOf opt Is ToolStripMenuItem Then
                    If CType(opt, ToolStripMenuItem).DropDownItems.Count = 0 Then
                        glstopt.Add(opt)
                    End If
                End If
            End If
        Next

        'add one menu if list is of menu items first level
        Try
            If glstopt.Count <> 0 Then
                ' Leaf grouping happens only at the top level (llleft = 0). Nested calls keep
                ' their leaves as separate entries. For example, three leaf items under header
                ' "Sales" become one "Sales" menu item holding those three, with message 29638
                ' appended unless the header already ends with resource 29638.
                If llleft = 0 Then
                    grpMenu = New ToolStripMenuItem
                    If GBPanel.lblHeader.Text.EndsWith(GetResourceString(29638)) Then
                        grpMenu.Text = GBPanel.lblHeader.Text
                    Else
                        grpMenu.Text = GBPanel.lblHeader.Text & StringResources2.StringTable.GetMessageText(29638)
                    End If
                    For Each mi In glstopt
                        grpMenu.DropDownItems.Add(mi)
                    Next
                    glstopt.Clear()
                    glstopt.Add(grpMenu)
                End If
            End If
        Catch ex As Exception
        End Try

        ' Items that have sub-items are added after the leaf group, in their original order.
        For Each btn In OptionList
            If TypeOf btn Is ToolStripMenuItem Then
                If DirectCast(btn, ToolStripMenuItem).DropDownItems.Count > 0 Then
                    glstopt.Add(btn)
                End If
            End If
        Next
        If lastItem IsNot Nothing Then
            glstopt.Add(New ToolStripSeparator)
            glstopt.Add(lastItem)
        End If

        ' The first label in an empty panel sits at 10; every later one is placed relative to the
        ' last control added.
        For Each fbtn In glstopt
            If GBPanel.rhsPanel.Controls.Count = 0 Then
                lbltop = 10
            Else
                GBPanel.rhsPanel.AutoScroll = True
                GBPanel.rhsPanel.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
                lbltop = 10
                lbltop = (GBPanel.rhsPanel.Controls.Count - 1) * GBPanel.rhsPanel.Controls(GBPanel.rhsPanel.Controls.Count - 1).Height
                lbltop = lbltop + (10 + GBPanel.rhsPanel.Controls(GBPanel.rhsPanel.Controls.Count - 1).Height * 2)
                tsi1 = GBPanel.rhsPanel.Controls(GBPanel.rhsPanel.Controls.Count - 1)
                ' The value actually used is the bottom edge of the panel's last control.
                lbltop = tsi1.Top + tsi1.Height
            End If
            active = True
            xhascontents = True
            ' If a property is missing on the late-bound option, the Try blocks leave the defaults
            ' at enabled and has-contents.
            Try
                active = fbtn.Enabled
            Catch
            End Try
            Try
                xhascontents = fbtn.HasChildrenActions
            Catch
            End Try
            If xhascontents Then
                lbtn = New LinkLabel
                With GBPanel
                    .rhsPanel.Controls.Add(lbtn)
                End With
                lbtn.Name = StringResources2.StringTable.GetMessageText(29816) & fbtn.Name
                ' The held-back final option is shown bold italic like a group heading; others
                ' start regular.
                If fbtn.Text = StringResources2.StringTable.GetMessageText(29676) Then
                    lbtn.Font = MakeFont(GroupPanelFontSize, FontStyle.Bold, FontStyle.Italic, "")
                Else
                    lbtn.Font = MakeFont(GroupPanelFontSize, FontStyle.Regular, FontStyle.Regular, "")
                End If
                lbtn.ForeColor = GroupPanelFontColor
                lbtn.BackColor = Drawing.Color.Transparent
                lbtn.ActiveLinkColor = lbtn.ForeColor
                lbtn.VisitedLinkColor = lbtn.ForeColor
                lbtn.LinkBehavior = LinkBehavior.HoverUnderline
                lbtn.Text = fbtn.Text
                lbtn.Enabled = True
                lbtn.DisabledLinkColor = Drawing.Color.Gray
                lbtn.ActiveLinkColor = GroupPanelFontColor
                lbtn.VisitedLinkColor = GroupPanelFontColor
                lbtn.LinkColor = GroupPanelFontColor
                lbtn.AutoSize = True
                lbtn.Enabled = active
                ' A separator adds a 10-pixel gap. A group item that isn't first is pushed down by
                ' one extra label height, so nested lists read as separate blocks.
                If TypeOf fbtn Is ToolStripSeparator Then
                    lbtn.Top = lbltop + 10
                Else
                    lbtn.Top = lbltop + lbtn.Height * If((fbtn.DropDownItems.Count > 0) And Not lbltop = 10, 1, 0)
                End If
                lbtn.Left = llleft
                lbltop = lbltop + lbtn.Height
                'Fliter out spacers
                If Not TypeOf fbtn Is ToolStripSeparator Then
                    ' When the type name matches resource 29862 and there are no sub-items, the
                    ' rest of the handling is skipped; the label created above still remains in
                    ' the panel.
                    If (fbtn.GetType.Name = GetResourceString(29862)) And (fbtn.DropDownItems.Count = 0) Then
                        Continue For
                    ElseIf (TypeOf fbtn Is ToolStripMenuItem) And (fbtn.DropDownItems.Count > 0) Then
                        lbtn.Tag = GetResourceString(29728)
                        lbtn.Font = MakeFont(GroupPanelFontSize, FontStyle.Bold, FontStyle.Italic, "")
                        ' Group labels get a tag and bold italic font. Their sub-items are laid
                        ' out by the current SkinReportsAddOption at an indent of 15.
                        SkinReportsAddOption(GBPanel, GroupPanelFontColor, GroupPanelFontSize, fbtn.DropDownItems, llleft + 15)
                    End If
                End If
            End If
        Next
    End Sub
End Class
End Namespace
