' Applies theme colours to panels and their child controls, and builds a menu panel from a
' ToolStripMenuItem tree. SetPanelColors reads colours from CurrentTheme, or from ColorSchemes
' when alternating, and hands ImageCardControl items to SetLLForeColors, which walks down to the
' LinkLabels. MakeMenuPanel calls itself for each drop-down item and passes one ImageCardControl
' down, so every item lands in the same panel's right side. Colorise sets one colour across a
' whole control subtree by late binding. SendBridaToAudit forwards the sender's type and text,
' with part of the executable path, to Send_BridaToAudit.
Imports System.Runtime.CompilerServices

Namespace WelroDex
Partial Public Class clsSkin2

    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub SetPanelColors(ByRef ListOfPanels As List(Of Object), Optional ByVal AlternatePanelColors As Boolean = False)
        Dim PnlColor As Color?
        Dim PnlTextColor As Color?
        ' The level is raised before each use and drops back to 0 when ColorRanges has no such
        ' key. With keys 0 to 2, panels get levels 1, 2, 0, 1, and so on.
        Dim level As Integer = 0
        With CurrentTheme
            PnlTextColor = .FormBody.ForeColor
            PnlColor = .FormBody.BackColor

        End With
        For Each itm In ListOfPanels
            If AlternatePanelColors Then
                level += 1
                If Not ColorRanges.ContainsKey(level) Then
                    level = 0
                End If
                ' The level goes to a string and back to an integer, then is cast to ethemeColors
                ' to pick the scheme.
                Dim andpnl As String = CStr(level)
                With ColorSchemes.Item(CType(CInt(andpnl), ethemeColors))
                    PnlColor = .FormTitle.BackColor
                    PnlTextColor = .FormTitle.ForeColor
                End With
            End If
            If TypeOf itm Is ImageCardControl Then
                With CType(itm, ImageCardControl)
                End With
                SetLLForeColors(itm, PnlColor, PnlTextColor)
            End If
            ' itm is typed Object, so this is a late-bound property set.
            itm.BackColor = PnlColor
            ' Sets the text colour through a property whose name comes from the message table.
            CallByName(itm, StringTable.StringTable.GetMessageText(28102), CallType.Set, PnlTextColor)

        Next

    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function MakeMenuPanel(ByVal MenuItem As Object, ByVal LastPanelColor As Integer, ByVal Level As Integer, ByVal UsePanel As ImageCardControl) As ImageCardControl
        ''creates a submenu panel for the FaceCoolMainmenu
        Dim newpanelcolor As Integer = 14
        With CurrentTheme
            Dim PnlColor As Color? = .FormBody.ForeColor
            Dim ColorScheme As Color? = .FormBody.BackColor
            If TypeOf (MenuItem) Is ToolStripMenuItem Then
                Dim TopMenu As ToolStripMenuItem = CType(MenuItem, ToolStripMenuItem)
                ' Only the outermost call creates the panel and its header. Recursive calls pass
                ' UsePanel in, so they reuse it.
                If UsePanel Is Nothing Then
                    UsePanel = New ImageCardControl()
                    With CType(GetHeaderLabel(UsePanel), Label)
                        .Text = TopMenu.Text
                        .AutoSize = False
                        .Font = MakeFont(newpanelcolor, FontStyle.Regular, FontStyle.Regular, "")
                        .MaximumSize = New Size(CType(GetLeftPanel(UsePanel), Control).Width, 0)
                        .AutoSize = True
                    End With
                    UsePanel.BackColor = ColorScheme
                    UsePanel.ForeColor = PnlColor
                End If
                ' Children are walked last to first, and their labels are added before this item's
                ' own label. Each label is docked Top, and a docked-Top control added later sits
                ' above earlier ones. So this item shows above its children, and the children keep
                ' menu order. Items that are not ToolStripMenuItems add nothing and return
                ' UsePanel unchanged.
                Dim index As Integer = TopMenu.DropDownItems.Count - 1
                Do While index >= 0
                    Dim thissubmenu As ToolStripItem = TopMenu.DropDownItems(index)
                    UsePanel = MakeMenuPanel(thissubmenu, LastPanelColor, Level + 1, UsePanel)

                    index = index - 1
                Loop
                Dim SubM As New LinkLabel

                With SubM
                    ' Items that have children get larger bold italic text and a Tag.
                    If TopMenu.DropDownItems.Count > 0 Then
                        .Tag = StringTable.StringTable.GetMessageText(30240)
                        .Font = New Font(CurrentTheme.FormBody.ItemFont.FontFamily, 11, FontStyle.Bold Or FontStyle.Italic)
                    Else
                        .Font = New Font(CurrentTheme.FormBody.ItemFont.FontFamily, 9, FontStyle.Regular)
                    End If
                    ' The indent grows by 10 px per depth: a top item gets 0, and a grandchild
                    ' (Level 2) gets 20.
                    .Padding = New Padding(Level * 10, 3, 3, 3)
                    .Text = TopMenu.Text
                    .Dock = DockStyle.Top
                    CType(GetRightPanel(UsePanel), Control).Controls.Add(SubM)
                    .ForeColor = PnlColor
                    .BackColor = Color.Transparent
                    .ActiveLinkColor = .ForeColor
                    .VisitedLinkColor = .ForeColor
                    .LinkBehavior = LinkBehavior.HoverUnderline
                    .Enabled = TopMenu.Enabled
                    .DisabledLinkColor = System.Drawing.Color.Gray
                    .ActiveLinkColor = PnlColor
                    .VisitedLinkColor = PnlColor
                    .LinkColor = PnlColor
                    .AutoSize = True

                End With
                If TopMenu.DropDownItems.Count > 0 Then
                    ' Clicking a parent opens its drop-down, and clicking a leaf runs the menu
                    ' item's click.
                    AddHandler SubM.Click, AddressOf TopMenu.ShowDropDown
                Else
                    AddHandler SubM.Click, AddressOf TopMenu.PerformClick
                End If
            End If
        End With
        Return UsePanel

    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Sub SendBridaToAudit(ByVal Sender As Object, ByVal e As EventArgs)

        Dim Comment As String = ""
        Comment = Application.ExecutablePath
        ' Keeps the text after the last match of the resource string. If there is no match,
        ' InStrRev returns 0, Mid starts at 1, and the whole path is kept.
        Comment = Mid(Comment, InStrRev(Comment, GetResourceString(17466)) + 1, 999)

        ' Sender is read late-bound, so it must have a Text property.
        Send_BridaToAudit(Cloud.Session.modSession.Username, _comodFiles.Access.UserName, Comment, Sender.GetType().ToString, Sender.Text.ToString, False)

    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub SetLLForeColors(ByRef frompnl As Object, ByVal PnlColor As Color, ByVal PnlTextColor As Color)
        '...Recursive sub to run through container/groupbox/panel and change textcolor of linklables so they stand out.
        Dim Ctrls As Object = Nothing
        ' For an ImageCardControl only the right panel's controls are visited, so the header keeps
        ' its colours.
        If TypeOf frompnl Is ImageCardControl Then
            Ctrls = CType(GetRightPanel(CType(frompnl, ImageCardControl)), Control).Controls
        ElseIf frompnl.Controls.Count > 0 Then
            Ctrls = frompnl.Controls
        Else
            Ctrls = Nothing
        End If
        ' Containers are only descended into. Only leaf LinkLabels are recoloured, and a LinkLabel
        ' with child controls is passed over.
        If Ctrls IsNot Nothing Then
            For Each ctrl As Object In Ctrls
                SetLLForeColors(ctrl, PnlColor, PnlTextColor)
            Next
        ElseIf TypeOf frompnl Is LinkLabel Then
            With CType(frompnl, LinkLabel)
                .LinkColor = PnlTextColor
                .ForeColor = PnlTextColor
                .BackColor = Color.Transparent
                .ActiveLinkColor = .ForeColor
                .VisitedLinkColor = .ForeColor
                .LinkBehavior = LinkBehavior.HoverUnderline
                .DisabledLinkColor = System.Drawing.Color.Gray
            End With
        End If
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub Colorise(ByVal Item As Object, ByVal WhichColor As System.Drawing.Color, ByVal WhichProperty As String)
        ' "ALL" sets ForeColor and any other value sets BackColor. A failed set is ignored, and
        ' the walk continues into child controls.
        If WhichProperty = "ALL" Then
            Try
                CallByName(Item, "ForeColor", CallType.Set, WhichColor)
            Catch ex As Exception
            End Try
        Else
            Try
                CallByName(Item, "BackColor", CallType.Set, WhichColor)
            Catch ex As Exception
                'Item Does not have a BackColor property - ignoring it
            End Try
        End If
        ' Each child gets the same colour and property, so the whole subtree ends up uniform.
        If CallByName(Item, "Controls", CallType.Get).Count > 0 Then
            For Each thing As Control In CallByName(Item, "Controls", CallType.Get)

                Colorise(thing, WhichColor, WhichProperty)
            Next
        End If
    End Sub

End Class

End Namespace
