' Builds a form's menu bar from message-text entries and adds a text filter over the link labels
' held in image cards. On Load, BuildMenuList fills a keyed table of items, BuildMenu arranges
' those items under five headings in MenuList_, and LoadMenu turns that tree into a MenuStrip,
' recursing through AddMenuItems for nested levels. On Shown, a docked panel with a label and a
' filter box is added, and the link labels inside cards in FlowLayoutPanels are collected once.
' Only after that is FilterText hooked to the box. Each change to the box shows the links whose
' text contains the filter and hides any card left with no visible link.
Option Explicit On

Imports App.MenuLists

Namespace WelroDex
Public Class frmMenuFormTemplate

    ''' <summary>
    ''' Top-level headings in display order. BuildMenu appends to it, LoadMenu makes one strip entry
    ''' per element, and nothing clears it.
    ''' </summary>
    Private MenuList_ As App.MenuLists.MenuItemList

    ''' <summary>
    ''' Keyed by the same message text that is each item's first constructor argument. BuildMenu
    ''' looks items up by that key, so BuildMenuList must fill this first.
    ''' </summary>
    Private _MenuList As clUnSortedList(Of String, MenuItem2)

    ''' <summary>
    ''' Container docked at the top of the form for the filter label and box. It is created here but
    ''' filled only in Base_Shown.
    ''' </summary>
    Private MainMenuPanel As Panel


    ''' <summary>
    ''' Filter box whose text FilterText matches, ignoring case, against every collected link.
    ''' </summary>
    Private fltr_ As TextBox


    ''' <summary>
    ''' Links the filter may hide, gathered by LoadLinkList. Links tagged with message text 30240
    ''' are left out, so the filter never hides them.
    ''' </summary>
    Private LinkLabelList As List(Of LinkLabel)


    ''' <summary>
    ''' Every card found in the form's FlowLayoutPanels, whether or not it holds a link. FilterText
    ''' recomputes each card's visibility from its links.
    ''' </summary>
    Private pnlGBList As List(Of ImageCardControl)


    ''' <summary>
    ''' All collections and controls are created before InitializeComponent, so they exist before
    ''' the Load and Shown handlers use them.
    ''' </summary>
    Public Sub New()

        MenuList_ = New App.MenuLists.MenuItemList

        _MenuList = New clUnSortedList(Of String, MenuItem2)

        MainMenuPanel = New Panel

        fltr_ = New TextBox

        LinkLabelList = New List(Of LinkLabel)

        pnlGBList = New List(Of ImageCardControl)

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Must run after BuildMenuList, because every non-heading entry is read from _MenuList by its
    ''' message-text key. Headings are made here with an empty first argument, and each holds its
    ''' own SubItems list. The same key can be placed under several headings; for example, 551204
    ''' appears under each of the first three.
    ''' </summary>
    Public Sub BuildMenu()
        Dim _x As Integer = 0

        Dim menuA As New MenuItem2("", StringTable.StringTable.GetMessageText(226374), MenuItem2.MenuKind.Headings, "")
        MenuList_.Add(menuA)
        ' _x is 0, so this reads menuA back only when MenuList_ was empty before the call. On a
        ' second call it would fill the first call's heading instead.
        Dim menuAList As List(Of MenuItem2) = MenuList_(_x).SubItems
        menuAList.Add(_MenuList(StringTable.StringTable.GetMessageText(597666)))
        menuAList.Add(_MenuList(StringTable.StringTable.GetMessageText(556978)))
        menuAList.Add(_MenuList(StringTable.StringTable.GetMessageText(598064)))
        menuAList.Add(_MenuList(StringTable.StringTable.GetMessageText(551204)))

        Dim menuB As New MenuItem2("", StringTable.StringTable.GetMessageText(502472), MenuItem2.MenuKind.Headings, "")
        MenuList_.Add(menuB)
        Dim menuBList As List(Of MenuItem2) = menuB.SubItems
        menuBList.Add(_MenuList(StringTable.StringTable.GetMessageText(598064)))
        menuBList.Add(_MenuList(StringTable.StringTable.GetMessageText(589980)))
        ' Nested headings are built inline rather than taken from _MenuList, which gives menuB a
        ' third level.
        menuBList.Add(New MenuItem2("", StringTable.StringTable.GetMessageText(598076), MenuItem2.MenuKind.Headings, ""))
        _x = menuBList.Count - 1
        Dim subList1 As List(Of MenuItem2) = menuBList(_x).SubItems
        subList1.Add(_MenuList(StringTable.StringTable.GetMessageText(598108)))
        subList1.Add(_MenuList(StringTable.StringTable.GetMessageText(598120)))
        subList1.Add(_MenuList(StringTable.StringTable.GetMessageText(598132)))
        subList1.Add(_MenuList(StringTable.StringTable.GetMessageText(598144)))
        subList1.Add(_MenuList(StringTable.StringTable.GetMessageText(598156)))
        subList1.Add(_MenuList(StringTable.StringTable.GetMessageText(598168)))
        subList1.Add(_MenuList(StringTable.StringTable.GetMessageText(598180)))
        menuBList.Add(New MenuItem2("", StringTable.StringTable.GetMessageText(598192), MenuItem2.MenuKind.Headings, ""))
        _x = menuBList.Count - 1
        Dim subList2 As List(Of MenuItem2) = menuBList(_x).SubItems
        subList2.Add(_MenuList(StringTable.StringTable.GetMessageText(579746)))
        subList2.Add(_MenuList(StringTable.StringTable.GetMessageText(581118)))
        subList2.Add(_MenuList(StringTable.StringTable.GetMessageText(572198)))
        ' Entries after the second nested heading sit at menuB's own level, beside the two nested
        ' headings.
        menuBList.Add(_MenuList(StringTable.StringTable.GetMessageText(583628)))
        menuBList.Add(_MenuList(StringTable.StringTable.GetMessageText(566490)))
        menuBList.Add(_MenuList(StringTable.StringTable.GetMessageText(595328)))
        menuBList.Add(_MenuList(StringTable.StringTable.GetMessageText(551204)))

        Dim menuC As New MenuItem2("", StringTable.StringTable.GetMessageText(500112), MenuItem2.MenuKind.Headings, "")
        MenuList_.Add(menuC)
        Dim menuCList As List(Of MenuItem2) = menuC.SubItems
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(598168)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(577408)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(578968)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(579746)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(581118)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(577184)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(598232)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(567942)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(598244)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(557094)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(578138)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(551204)))
        menuCList.Add(_MenuList(StringTable.StringTable.GetMessageText(573056)))

        Dim menuD As New MenuItem2("", StringTable.StringTable.GetMessageText(598256), MenuItem2.MenuKind.Headings, "")
        MenuList_.Add(menuD)
        Dim menuDList As List(Of MenuItem2) = menuD.SubItems
        menuDList.Add(_MenuList(StringTable.StringTable.GetMessageText(569748)))
        menuDList.Add(_MenuList(StringTable.StringTable.GetMessageText(572936)))

        Dim menuE As New MenuItem2("", StringTable.StringTable.GetMessageText(29752), MenuItem2.MenuKind.Headings, "")
        MenuList_.Add(menuE)
        Dim menuEList As List(Of MenuItem2) = menuE.SubItems
        menuEList.Add(_MenuList(StringTable.StringTable.GetMessageText(586826)))
        menuEList.Add(_MenuList(StringTable.StringTable.GetMessageText(563226)))
        menuEList.Add(_MenuList(StringTable.StringTable.GetMessageText(557094)))
        menuEList.Add(_MenuList(StringTable.StringTable.GetMessageText(578138)))
    End Sub

    ''' <summary>
    ''' c is typed Object and reached late-bound through DropDownItems, so it must be a
    ''' ToolStripMenuItem or another object exposing that collection. Each MenuItem2 becomes one
    ''' ToolStripMenuItem, and items with SubItems recurse with GroupLevel one higher, so the depth
    ''' matches BuildMenu's nesting.
    ''' </summary>
    Friend Sub AddMenuItems(ByVal c As Object, ByVal l As List(Of MenuItem2), ByVal GroupLevel As Integer)
        ' An exception skips only the entry that raised it. The other entries at this level are still added.
        For Each m In l
            Try
                Dim menuA As New ToolStripMenuItem()
                menuA.Text = m.MenuText
                ' Text is trimmed before any id suffix is appended, so spaces at the ends of
                ' MenuText never reach the label.
                menuA.Text = menuA.Text.Trim

                ' A non-empty MenuId is wrapped between message texts 44902 and 16844 after the
                ' label. An empty MenuId leaves the label unchanged.
                If m.MenuId <> "" Then
                    With menuA
                        .Text &= StringTable.StringTable.GetMessageText(44902) & m.MenuId & StringTable.StringTable.GetMessageText(16844)
                    End With
                End If

                ' The item is attached to its parent before its children are built, so a failure
                ' while adding children still leaves the parent entry in place.
                c.DropDownItems.Add(menuA)
                If Not m.SubItems Is Nothing AndAlso m.SubItems.Count > 0 Then
                    AddMenuItems(menuA, m.SubItems, GroupLevel + 1)
                End If

            Catch ex As Exception
            End Try
        Next m
    End Sub

    ''' <summary>
    ''' Fills _MenuList with one Item-kind entry per key; each key is also the entry's first
    ''' constructor argument, and the second argument is another message text. Entries 598144 and
    ''' 598180 share the second text 225988 but stay distinct because their keys differ. LoadMenu
    ''' calls this once per Load.
    ''' </summary>
    Public Sub BuildMenuList()
        With _MenuList

            .Add(StringTable.StringTable.GetMessageText(597666), New MenuItem2(StringTable.StringTable.GetMessageText(597666), StringTable.StringTable.GetMessageText(598282), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(556978), New MenuItem2(StringTable.StringTable.GetMessageText(556978), StringTable.StringTable.GetMessageText(598306), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(598064), New MenuItem2(StringTable.StringTable.GetMessageText(598064), StringTable.StringTable.GetMessageText(598344), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(598108), New MenuItem2(StringTable.StringTable.GetMessageText(598108), StringTable.StringTable.GetMessageText(598400), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(598120), New MenuItem2(StringTable.StringTable.GetMessageText(598120), StringTable.StringTable.GetMessageText(598456), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(598132), New MenuItem2(StringTable.StringTable.GetMessageText(598132), StringTable.StringTable.GetMessageText(598512), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(598144), New MenuItem2(StringTable.StringTable.GetMessageText(598144), StringTable.StringTable.GetMessageText(225988), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(598156), New MenuItem2(StringTable.StringTable.GetMessageText(598156), StringTable.StringTable.GetMessageText(598554), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(598168), New MenuItem2(StringTable.StringTable.GetMessageText(598168), StringTable.StringTable.GetMessageText(598592), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(598180), New MenuItem2(StringTable.StringTable.GetMessageText(598180), StringTable.StringTable.GetMessageText(225988), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(577408), New MenuItem2(StringTable.StringTable.GetMessageText(577408), StringTable.StringTable.GetMessageText(598654), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(578968), New MenuItem2(StringTable.StringTable.GetMessageText(578968), StringTable.StringTable.GetMessageText(598694), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(569748), New MenuItem2(StringTable.StringTable.GetMessageText(569748), StringTable.StringTable.GetMessageText(598734), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(579746), New MenuItem2(StringTable.StringTable.GetMessageText(579746), StringTable.StringTable.GetMessageText(598760), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(581118), New MenuItem2(StringTable.StringTable.GetMessageText(581118), StringTable.StringTable.GetMessageText(572948), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(572198), New MenuItem2(StringTable.StringTable.GetMessageText(572198), StringTable.StringTable.GetMessageText(598808), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(572936), New MenuItem2(StringTable.StringTable.GetMessageText(572936), StringTable.StringTable.GetMessageText(598838), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(577184), New MenuItem2(StringTable.StringTable.GetMessageText(577184), StringTable.StringTable.GetMessageText(598884), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(598232), New MenuItem2(StringTable.StringTable.GetMessageText(598232), StringTable.StringTable.GetMessageText(598958), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(567942), New MenuItem2(StringTable.StringTable.GetMessageText(567942), StringTable.StringTable.GetMessageText(599026), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(598244), New MenuItem2(StringTable.StringTable.GetMessageText(598244), StringTable.StringTable.GetMessageText(599072), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(557094), New MenuItem2(StringTable.StringTable.GetMessageText(557094), StringTable.StringTable.GetMessageText(595340), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(578138), New MenuItem2(StringTable.StringTable.GetMessageText(578138), StringTable.StringTable.GetMessageText(566502), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(583628), New MenuItem2(StringTable.StringTable.GetMessageText(583628), StringTable.StringTable.GetMessageText(599100), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(566490), New MenuItem2(StringTable.StringTable.GetMessageText(566490), StringTable.StringTable.GetMessageText(599146), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(595328), New MenuItem2(StringTable.StringTable.GetMessageText(595328), StringTable.StringTable.GetMessageText(599216), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(551204), New MenuItem2(StringTable.StringTable.GetMessageText(551204), StringTable.StringTable.GetMessageText(599310), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(586826), New MenuItem2(StringTable.StringTable.GetMessageText(586826), StringTable.StringTable.GetMessageText(517876), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(563226), New MenuItem2(StringTable.StringTable.GetMessageText(563226), StringTable.StringTable.GetMessageText(583640), MenuItem2.MenuKind.Item, ""))
            .Add(StringTable.StringTable.GetMessageText(589980), New MenuItem2(StringTable.StringTable.GetMessageText(589980), StringTable.StringTable.GetMessageText(589992), MenuItem2.MenuKind.Item, ""))

        End With
    End Sub


    ''' <summary>
    ''' Order matters here, because BuildMenu reads from the table that BuildMenuList fills. Each
    ''' call builds a new MenuStrip and adds it to the form's controls without removing earlier
    ''' strips.
    ''' </summary>
    Public Sub LoadMenu()

        BuildMenuList()
        BuildMenu()

        Dim MainMenu As New MenuStrip()

        For Each v In MenuList_
            Dim _Menu As New ToolStripMenuItem()

            _Menu.Text = v.MenuText

            MainMenu.Items.Add(_Menu)

            ' A heading whose SubItems is Nothing or empty becomes a plain strip entry with no
            ' drop-down.
            If v.SubItems Is Nothing Then

            ElseIf v.SubItems.Count > 0 Then

                ' Top-level items start at GroupLevel 0, and AddMenuItems adds one for each nested
                ' level.
                AddMenuItems(_Menu, v.SubItems, 0)
            End If

        Next

        Me.Controls.Add(MainMenu)

    End Sub

    ''' <summary>
    ''' The menu is built on Load, before the form is first shown, so the strip is present when
    ''' Base_Shown adds the filter panel.
    ''' </summary>
    Private Sub Base_Load(ByVal sender As Object,
                         ByVal e As System.EventArgs) Handles Me.Load

        LoadMenu()
    End Sub


    ''' <summary>
    ''' Scans only the direct children of the card's rhsPanel and returns True at the first
    ''' LinkLabel whose Visible is True. A card with no links, or with all its links hidden, gives
    ''' False.
    ''' </summary>
    Public Function OptionsVisible(ByVal pnl As ImageCardControl) As Boolean


        Dim vsblp_ As Panel

        Dim cnt_, c_ As Integer

        vsblp_ = pnl.rhsPanel
        c_ = vsblp_.Controls.Count - 1
        cnt_ = 0

        Do While cnt_ <= c_
            If TypeOf vsblp_.Controls(cnt_) Is LinkLabel Then
                ' Control.Visible reads False when a parent is hidden, so this check relies on the
                ' caller having made the card visible first.
                If vsblp_.Controls(cnt_).Visible = True Then
                    Return True

                End If
            End If

            cnt_ += 1
        Loop
        vsblp_ = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Matching is a substring test that ignores case by upper-casing both sides. With filter "ab",
    ''' a link "Tab Order" becomes "TAB ORDER", which contains "AB", so it stays visible. An empty
    ''' filter matches every link, so clearing the box restores all collected links.
    ''' </summary>
    Public Sub FilterText(Sender As Object, e As EventArgs)

        Dim c As Integer = LinkLabelList.Count - 1

        For xa As Integer = 0 To c

            If LinkLabelList(xa).Text.ToUpper.Contains(fltr_.Text.ToUpper) Then
                LinkLabelList(xa).Visible = True
            Else
                LinkLabelList(xa).Visible = False
            End If

        Next

        ' Each card is shown first and then hidden if none of its links are visible. Showing it
        ' first lets OptionsVisible read each child's own Visible state.
        For Each nlN As ImageCardControl In pnlGBList
            nlN.Visible = True
            If OptionsVisible(nlN) = False Then
                nlN.Visible = False

            End If
        Next

    End Sub

    ''' <summary>
    ''' Looks only at FlowLayoutPanels placed directly on the form and treats each of their children
    ''' as an ImageCardControl; CType throws InvalidCastException on a child of any other type. Both
    ''' lists are only appended to, never cleared, so this runs once, from Base_Shown.
    ''' </summary>
    Public Sub LoadLinkList()

        Dim cntC As Control.ControlCollection
        Dim cnt_, c_ As Integer
        Dim subP As Panel
        Dim subcnt_ As Integer


        cntC = Me.Controls


        c_ = cntC.Count - 1
        cnt_ = 0


        Do While cnt_ <= c_
            If TypeOf cntC(cnt_) Is FlowLayoutPanel Then
                For Each subcontrol As Object In cntC(cnt_).Controls
                    subP = CType(subcontrol, ImageCardControl).rhsPanel

                    pnlGBList.Add(CType(subcontrol, ImageCardControl))

                    For subcnt_ = 0 To subP.Controls.Count - 1
                        If TypeOf subP.Controls(subcnt_) Is LinkLabel Then
                            ' Links with no Tag are always collected. A Tag equal to message text
                            ' 30240 keeps the link out of the filter list.
                            If subP.Controls(subcnt_).Tag Is Nothing OrElse subP.Controls(subcnt_).Tag <> StringTable.StringTable.GetMessageText(30240) Then
                                LinkLabelList.Add(subP.Controls(subcnt_))
                            End If
                        End If
                    Next

                    subP = Nothing

                Next

            End If

            cnt_ += 1
        Loop

        cntC = Nothing

    End Sub

    ''' <summary>
    ''' Builds the filter bar only after the form is first shown, so the cards are in place for
    ''' LoadLinkList.
    ''' </summary>
    Private Sub Base_Shown(ByVal sender As Object,
                           ByVal e As System.EventArgs) Handles Me.Shown

        Dim FltrLable As New Label()
        FltrLable.Text = StringTable.StringTable.GetMessageText(599368)

        ' The 12-point font set on the panel is inherited by the text box and label added to it,
        ' since neither sets its own font.
        With MainMenuPanel
            .Font = New Drawing.Font(Me.Font.FontFamily, 12)
            .Controls.Add(fltr_)
        End With

        With fltr_
            .Dock = DockStyle.Top
        End With

        With MainMenuPanel
            .Dock = DockStyle.Top
            Me.Controls.Add(MainMenuPanel)
            ' The label is added after the text box. With both docked to Top, WinForms docks the
            ' later-added control first, so the label sits above the box.
            .Controls.Add(FltrLable)
        End With

        With FltrLable
            .Dock = DockStyle.Top

        End With

        With MainMenuPanel
            ' The panel has a fixed height of 50 pixels. Its 15 left and 100 right padding narrow
            ' the docked label and box.
            .Height = 50
            .Padding = New Padding(15, 5, 100, 5)
        End With

        Helpers2.SkinModule.SkinMenuForm(Me, Helpers2.SkinModule.MenuStyle.Default)

        ' Runs after the panel is added and the form is skinned. MainMenuPanel is a plain Panel,
        ' not a FlowLayoutPanel, so it is not scanned.
        LoadLinkList()

        ' The handler is attached last, so no filtering runs before LinkLabelList and pnlGBList
        ' are filled.
        AddHandler fltr_.TextChanged, AddressOf FilterText
    End Sub

End Class
End Namespace
