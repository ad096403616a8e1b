' A WinForms panel that shows a list of strings as one row of buttons, with back and forward
' buttons at the ends for paging through lists too long to fit. The item texts, optional item data
' and optional style roles are parallel lists that share one index. DrawButtons rebuilds every
' child button from these lists and from DisplayListStartIndex, the first item shown, whenever the
' size, items, selection or page changes. Clicking an item first asks the SelectionChanging
' handlers, which may cancel, then tells the ItemsChanged handlers and raises
' SelectedIndexChanged. Clicking a back or forward button only moves DisplayListStartIndex and
' redraws, so the selection stays the same.
Imports System.ComponentModel
Imports WelroDex

Namespace ClientControls
''' <summary>
''' The designer treats SelectedIndexChanged as the default event, so double-clicking the control in
''' the designer wires that event.
''' </summary>
<DefaultEvent("SelectedIndexChanged")>
Friend Class ButtonListPanel

    'Data connection vars
    Private DisplayListStartIndex As Integer = 0
    'Flexi vars
    Private _Items As List(Of String) = New List(Of String)
    ''' <summary>
    ''' An empty list means no data is loaded. SetItemData and the SelectedItemData setter pad it
    ''' with Nothing up to the item count on their first write, so its indexes line up with _Items.
    ''' </summary>
    Private _ItemData As List(Of Object) = New List(Of Object)
    ''' <summary>
    ''' Roles get the same lazy padding, using Plain as the filler. GetItemRole returns Plain for an
    ''' empty list or an out-of-range index.
    ''' </summary>
    Private _ItemColorData As List(Of ButtonRole) = New List(Of ButtonRole)
    'Property vars
    Private _SearchText As String
    Private _GapSize As Integer = 3
    Private _ButtonWidth As Integer = 115
    ''' <summary>
    ''' The value is not clamped when set. The getters check it against the list sizes, and
    ''' DrawButtons highlights only the button whose index equals it, so an out-of-range value just
    ''' shows no highlight.
    ''' </summary>
    Private _SelectedIndex As Integer = 0
    Private _FontSize As Single = 9.749999F
    ''' <summary>
    ''' SetButtonWidth and SetFontSize set this flag and nothing here clears it, so from then on
    ''' every DrawButtons pass resizes all buttons and swaps in a bold font at _FontSize.
    ''' </summary>
    Private _RefreshWidths As Boolean = False
    Private _AllowWrap As Boolean = False
    ''' <summary>
    ''' Number of button slots that fit across the width, counting the back and forward buttons. It
    ''' is recomputed at the start of each DrawButtons and stays 1 for an empty list.
    ''' </summary>
    Private _ButtonsShowing As Integer = 1
    ''' <summary>
    ''' Number of item buttons drawn last time, after the back and forward slots and the end-of-list
    ''' clamp are taken off. ShowPage and ScrollToSelectedItem page by this value from the last
    ''' draw.
    ''' </summary>
    Private _ItemsShowing As Integer = 0
    ''' <summary>
    ''' Holds the buttons created by the last DrawButtons; the next pass disposes each one, with its
    ''' font, before rebuilding.
    ''' </summary>
    Dim Buttons As List(Of NewButton) = New List(Of NewButton)
    Private _SelectionChanging As SelectionChangingHandler
    Private _ItemsChanged As ItemsChangedHandler

    Public Delegate Sub ItemsChangedHandler()
    ''' <summary>
    ''' Cancel is passed ByRef, so a handler can set it True to veto the change. All combined
    ''' handlers share the one variable, so the last handler to write it decides.
    ''' </summary>
    Public Delegate Sub SelectionChangingHandler(OldIndex As Integer, NewIndex As Integer, ByRef Cancel As Boolean)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    '** PROPERTIES **
    'Sets or gets the width of the buttons in the roster
    Public Function GetButtonWidth() As Integer
        Return _ButtonWidth
    End Function

    Public Sub SetButtonWidth(value As Integer)
        ' Only flags the width for the next DrawButtons, which applies it to every button; unlike
        ' SetButtonWidthValue, this does not redraw at once.
        _RefreshWidths = True
        _ButtonWidth = value
    End Sub

    'Font size for the buttons
    Public Function GetFontSize() As Single
        Return _FontSize
    End Function

    Public Sub SetFontSize(value As Single)
        ' The new size reaches the buttons only on the next DrawButtons, which replaces their
        ' fonts because _RefreshWidths is now set.
        _RefreshWidths = True
        _FontSize = value
    End Sub

    'Handlers that may cancel a change of the selected index
    Public Sub AddSelectionChanging(Handler As SelectionChangingHandler)
        ' Combine builds a multicast delegate and returns the handler itself when the field is
        ' Nothing. Removing the last handler gives Nothing again, which every invoke site checks
        ' for.
        _SelectionChanging = CType(System.Delegate.Combine(_SelectionChanging, Handler), SelectionChangingHandler)
    End Sub

    Public Sub RemoveSelectionChanging(Handler As SelectionChangingHandler)
        _SelectionChanging = CType(System.Delegate.Remove(_SelectionChanging, Handler), SelectionChangingHandler)
    End Sub

    'Handlers that are told when the selection has been changed
    Public Sub AddItemsChanged(Handler As ItemsChangedHandler)
        _ItemsChanged = CType(System.Delegate.Combine(_ItemsChanged, Handler), ItemsChangedHandler)
    End Sub

    Public Sub RemoveItemsChanged(Handler As ItemsChangedHandler)
        _ItemsChanged = CType(System.Delegate.Remove(_ItemsChanged, Handler), ItemsChangedHandler)
    End Sub

    'Listitem property. Stored as a string.
    <EditorAttribute("System.Windows.Forms.Design.StringCollectionEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")>
    Public Property Items() As List(Of String)
        Get
            Return _Items
        End Get
        Set(value As List(Of String))
            ' Goes through SetItems, so assigning a list also drops any item data, returns paging
            ' to the first item and redraws.
            SetItems(value)
        End Set
    End Property

    'Space between the buttons
    Public Function GetGapSize() As Integer
        Return _GapSize
    End Function

    Public Sub SetGapSize(value As Integer)
        _GapSize = value
        ' Refresh is overridden to rebuild the buttons, so the new gap shows at once.
        Refresh()
    End Sub

    Public Function GetButtonWidthValue() As Integer
        Return _ButtonWidth
    End Function

    Public Sub SetButtonWidthValue(value As Integer)
        _ButtonWidth = value
        ' Redraws at once but leaves _RefreshWidths alone. DrawButton already sizes each new
        ' button from _ButtonWidth.
        Refresh()
    End Sub

    'Sets or retrieves the text of the selected item
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    Public Property SelectedItem(Optional RaiseEvents As Boolean = False) As String
        Get
            If _SelectedIndex < 0 Then Return Nothing
            If _Items.Count = 0 Then Return Nothing
            If _SelectedIndex > _Items.Count - 1 Then Return Nothing
            ' The checks above cover an empty list and indexes out of range; the Try turns any
            ' other failure of the indexer into Nothing.
            Try
                Return _Items(_SelectedIndex)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(value As String)
            ' A linear search in which the first matching item wins, so with duplicate texts only
            ' the earliest can be selected this way. A value that is not in the list changes
            ' nothing and raises nothing.
            For M As Integer = 0 To _Items.Count - 1
                If _Items(M) = value Then
                    If RaiseEvents Then
                        Dim Cancel As Boolean = False
                        ' Copying the delegate to a local first means a handler removed between
                        ' the check and the call cannot leave Nothing to invoke.
                        Dim Handler As SelectionChangingHandler = _SelectionChanging
                        If Handler IsNot Nothing Then
                            Handler.Invoke(_SelectedIndex, M, Cancel)
                        End If
                        If Not Cancel Then
                            ' Assigning through the SelectedIndex property redraws the buttons.
                            ' ScrollToSelectedItem then pages the display and redraws again only
                            ' if the item is off-screen.
                            SelectedIndex = M
                            ScrollToSelectedItem()
                            Dim ChangedHandler As ItemsChangedHandler = _ItemsChanged
                            If ChangedHandler IsNot Nothing Then ChangedHandler.Invoke()
                            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                        End If
                    Else
                        ' Without RaiseEvents the selection changes silently: no veto, no
                        ' notifications and no scrolling.
                        SelectedIndex = M
                    End If
                    Exit Property
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' The text of the selected item, as SelectedItem(RaiseEvents): panel(True) = "x" selects "x"
    ''' and tells the handlers.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Default Public Property Item(RaiseEvents As Boolean) As String
        Get
            Return SelectedItem(RaiseEvents)
        End Get
        Set(value As String)
            SelectedItem(RaiseEvents) = value
        End Set
    End Property

    'Sets or retrieves the item data of the selected item
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Property SelectedItemData As Object
        Get
            If _ItemData.Count = 0 Then Return Nothing
            If _SelectedIndex < 0 OrElse _SelectedIndex > _ItemData.Count - 1 Then Return Nothing
            Return _ItemData(_SelectedIndex)
        End Get
        Set(value As Object)
            'Add loaded items
            If _ItemData.Count = 0 Then
                ' On the first write the data list is padded with Nothing up to the item count, so
                ' the selected slot exists. If the selected index is outside the list, the List
                ' indexer below throws.
                Dim EndIndex As Integer = _Items.Count - 1
                For M = 0 To EndIndex
                    _ItemData.Add(Nothing)
                Next
            End If
            _ItemData(_SelectedIndex) = value
        End Set
    End Property

    Public Function ReadSelectedIndex(Optional MoveDisplay As Boolean = False) As Integer
        Return _SelectedIndex
    End Function

    'Selects an index and optionally pages the display until it is visible
    Public Sub ShowPage(MoveDisplay As Boolean, value As Integer)
        ' Sets the index directly, so no SelectionChanging handler can cancel it, yet both change
        ' notifications still fire below.
        _SelectedIndex = value
        If MoveDisplay Then
            DisplayListStartIndex = 0
            ' Steps forward from zero by one less than the number of items shown, so each page's
            ' last item becomes the next page's first. For example, with 3 items showing, the
            ' start goes 0, 2, 4 and so on. The loop stops early when _ItemsShowing is below 1 or
            ' when the window runs past the end of the list.
            Do Until DisplayListStartIndex <= _SelectedIndex AndAlso DisplayListStartIndex + _ItemsShowing - 1 >= _SelectedIndex
                If _ItemsShowing < 1 OrElse DisplayListStartIndex + _ItemsShowing - 1 > _Items.Count Then Exit Do
                DisplayListStartIndex += Math.Max(1, _ItemsShowing - 1)
            Loop
        End If
        DrawButtons()
        Dim ChangedHandler As ItemsChangedHandler = _ItemsChanged
        If ChangedHandler IsNot Nothing Then ChangedHandler.Invoke()
        RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
    End Sub

    'Moves the display so that the selected item is visible
    Private Sub ScrollToSelectedItem()
        ' Re-pages from zero and redraws only when the selected item lies outside the window from
        ' the start to the start plus _ItemsShowing minus 1.
        If Not (DisplayListStartIndex <= _SelectedIndex AndAlso DisplayListStartIndex + _ItemsShowing > _SelectedIndex) Then
            DisplayListStartIndex = 0
            Do
                ' Example with 3 items showing, 10 items and selected index 7: the start goes 0,
                ' 2, 4, 6, then stops because items 6 to 8 include 7.
                If DisplayListStartIndex <= _SelectedIndex AndAlso DisplayListStartIndex + _ItemsShowing > _SelectedIndex Then Exit Do
                If DisplayListStartIndex + _ItemsShowing < _Items.Count Then
                    DisplayListStartIndex += Math.Max(1, _ItemsShowing - 1)
                Else
                    ' When the window reaches the end of the list without holding the index, the
                    ' start is set near the end and the search stops.
                    DisplayListStartIndex = _Items.Count - _ItemsShowing - 1
                    Exit Do
                End If
            Loop
            DrawButtons()
        End If
    End Sub

    'Sets or retrieves the currently selected index.
    Public Property SelectedIndex As Integer
        Get
            Return _SelectedIndex
        End Get
        Set(value As Integer)
            ' There is no range check or veto here. The redraw highlights the new index, but the
            ' display is not scrolled to it and no event is raised.
            _SelectedIndex = value
            DrawButtons()
        End Set
    End Property

    Public Function GetAllowWrap() As Boolean
        Return _AllowWrap
    End Function

    Public Sub SetAllowWrap(value As Boolean)
        _AllowWrap = value
    End Sub

    'Item data for each button
    Public Function GetItemData(Index As Integer) As Object
        If _ItemData.Count = 0 Then Return Nothing
        ' Returns Nothing for an empty data list or for an index past its end.
        If Index > _ItemData.Count - 1 Then Return Nothing
        Return _ItemData(Index)
    End Function

    Public Sub SetItemData(Index As Integer, value As Object)
        'Add loaded items
        If _ItemData.Count = 0 Then
            ' Uses the same lazy padding as SelectedItemData; an index outside the item count
            ' still throws from the List indexer.
            Dim EndIndex As Integer = _Items.Count - 1
            For M = 0 To EndIndex
                _ItemData.Add(Nothing)
            Next
        End If
        _ItemData(Index) = value
    End Sub

    'Style role for each button
    Public Function GetItemRole(Index As Integer) As ButtonRole
        If _ItemColorData.Count = 0 Then Return ButtonRole.Plain
        If Index < 0 OrElse Index > _ItemColorData.Count - 1 Then Return ButtonRole.Plain
        Return _ItemColorData(Index)
    End Function

    Public Sub SetItemRole(Index As Integer, value As ButtonRole)
        'Add loaded items
        If _ItemColorData.Count = 0 Then
            Dim EndIndex As Integer = _Items.Count - 1
            For M = 0 To EndIndex
                _ItemColorData.Add(ButtonRole.Plain)
            Next
        End If
        _ItemColorData(Index) = value
        ' Redraws so that the style for the new role shows at once.
        DrawButtons()
    End Sub

    '****** Adding items ******
    Public Sub SetItems(Items As List(Of String))
        ' Passing an empty data list drops any existing item data, so GetItemData returns Nothing
        ' for every index afterwards.
        SetItemsAndData(Items, New List(Of Object))
    End Sub

    Public Sub SetItemsAndData(Items As List(Of String), ItemData As List(Of Object))
        ' An empty data list is accepted with any number of items; otherwise the counts must
        ' match, or Err.Raise with code 5 throws before any state changes.
        If ItemData.Count > 0 AndAlso Items.Count <> ItemData.Count Then
            Err.Raise(5, , "ItemData must have the same number of items as Items")
        End If
        ' Paging returns to the first item, while _SelectedIndex and the role list keep their old
        ' values.
        DisplayListStartIndex = 0
        ' The caller's List objects are stored by reference, so later changes to them show up on
        ' the next redraw.
        _Items = Items
        _ItemData = ItemData
        DrawButtons()
    End Sub

    Public Sub SetItemsDataAndRoles(Items As List(Of String), ItemData As List(Of Object), ItemColorData As List(Of ButtonRole))
        If ItemData.Count > 0 AndAlso Items.Count <> ItemData.Count Then
            Err.Raise(5, , "ItemData must have the same number of items as Items")
        End If
        ' Roles follow the same rule: empty is accepted, otherwise the count must match the items.
        If ItemColorData.Count > 0 AndAlso Items.Count <> ItemColorData.Count Then
            Err.Raise(5, , "ItemColorData must have the same number of items as Items")
        End If
        DisplayListStartIndex = 0
        _Items = Items
        _ItemData = ItemData
        _ItemColorData = ItemColorData
        DrawButtons()
    End Sub

    'Property that returns how many items are in the list.
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public ReadOnly Property ItemCount As Integer
        Get
            Return _Items.Count
        End Get
    End Property

    'Overrides the standard refresh function of the control
    Public Overrides Sub Refresh()
        ' The base call repaints the control, then DrawButtons rebuilds the child buttons. Every
        ' Refresh, including those made by SetGapSize and SetButtonWidthValue, therefore recreates
        ' all the buttons.
        MyBase.Refresh()
        DrawButtons()
    End Sub

    Private Sub ButtonListPanel_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Each resize rebuilds the buttons, so the number of slots follows the new width.
        DrawButtons()
    End Sub

    'Sets or gets the text shown after the page button numbers
    Public Function GetSearchText() As String
        Return _SearchText
    End Function

    Public Sub SetSearchText(value As String)
        ' The text is only stored here; it appears in the back and forward captions at the next
        ' redraw.
        _SearchText = value
    End Sub

    'Checks whether another button fits on the control
    Private Function HasRoomForButton(ButtonLeft As Integer) As Boolean
        ' Tests whether one more button, placed a button width and a gap after the one at
        ' ButtonLeft, still ends more than 15 pixels inside the right edge. Example with a width
        ' of 500, buttons 115 wide and a gap of 3: lefts 15, 133 and 251 pass (the last gives 499
        ' < 500) and 369 fails, so four slots fit.
        Return ButtonLeft + _ButtonWidth + _GapSize + _ButtonWidth + 15 < Me.Width
    End Function

    Private Sub DrawButtons()
        Dim ButtonLeft As Integer
        Dim CanNavigateUp, CanNavigateDown, HasNextPage, HasFullPageBefore As Boolean
        Dim BackCount, ForwardCount, PageSize, Index As Integer
        Dim NavButton, ItemButton As NewButton

        ' Each button is given its own Font object in DrawButton, so the font is taken before the
        ' button is disposed and then disposed with it.
        For Each OldButton As NewButton In Buttons
            Dim OldFont As Font = OldButton.Font
            OldButton.Dispose()
            OldFont.Dispose()
        Next
        ' Clearing Controls detaches the old buttons; the new ones join when DrawButton sets their
        ' Parent.
        Controls.Clear()
        Buttons = New List(Of NewButton)

        'Work out how many buttons fit on the control
        ButtonLeft = 15
        _ButtonsShowing = 1
        ' Counts the slots, capped at the item count, before the empty-list exit, so an empty list
        ' leaves one slot and draws no buttons.
        Do While HasRoomForButton(ButtonLeft) AndAlso _ButtonsShowing < _Items.Count
            _ButtonsShowing += 1
            ButtonLeft += _ButtonWidth + _GapSize
        Loop

        If _Items.Count = 0 Then Exit Sub

        CanNavigateUp = DisplayListStartIndex > 0
        If CanNavigateUp Then
            ' With a back button present, one slot is already used, so the test subtracts 1 from
            ' the slots.
            CanNavigateDown = DisplayListStartIndex + _ButtonsShowing - 1 < _Items.Count
        Else
            CanNavigateDown = _ButtonsShowing < _Items.Count
        End If

        ' Example with 10 items and 4 slots at start 8: there is a back button but no forward
        ' button, since 8+3 is not below 10, giving 3 items. The clamp below cuts this by 8+3-10,
        ' to 2, showing items 8 and 9.
        _ItemsShowing = _ButtonsShowing - If(CanNavigateUp, 1, 0) - If(CanNavigateDown, 1, 0)
        If DisplayListStartIndex + _ItemsShowing > _Items.Count - 1 Then
            _ItemsShowing -= DisplayListStartIndex + _ItemsShowing - _Items.Count
        End If

        ' HasNextPage tells whether the next page, starting after the items shown here, would need
        ' its own forward button. HasFullPageBefore tells whether the page before this one would
        ' need its own back button.
        HasNextPage = DisplayListStartIndex + _ItemsShowing + _ButtonsShowing - 1 < _Items.Count
        HasFullPageBefore = DisplayListStartIndex - _ButtonsShowing + 1 > 0
        ButtonLeft = 15

        'Draw the back button
        If CanNavigateUp Then
            If HasFullPageBefore Then
                ' The caption count is the number of items on the previous page, capped at the
                ' start index. The Tag carries the same number, and a click moves back by it.
                BackCount = _ButtonsShowing - 2
            Else
                BackCount = _ButtonsShowing - 1
            End If
            If DisplayListStartIndex - BackCount < 0 Then
                BackCount = DisplayListStartIndex
            End If
            ' Captions combine string-table text, the count and, when search text is set, a
            ' separator plus that text; the button name also comes from the string table.
            NavButton = DrawButton(StringTable.StringTable.GetMessageText(445142) & CStr(BackCount) & If(_SearchText = "", "", StringTable.StringTable.GetMessageText(4832) & _SearchText),
                                   StringTable.StringTable.GetMessageText(228800), BackCount, ButtonLeft, False, ButtonRole.Plain)
            NavButton.Style = NewButton.NewButtonStyle.BACK
            ButtonLeft += _ButtonWidth + _GapSize
            AddHandler NavButton.Click, AddressOf EventSelectItemBack
        End If

        'Draw the item buttons
        For M As Integer = 0 To _ItemsShowing - 1
            ' The Tag holds the item's index in the list, which the click handler reads as the new
            ' selection.
            Index = DisplayListStartIndex + M
            ItemButton = DrawButton(_Items(Index), StringTable.StringTable.GetMessageText(445156) & CStr(Index), Index, ButtonLeft, Index = _SelectedIndex, GetItemRole(Index))
            ButtonLeft += _ButtonWidth + _GapSize
            AddHandler ItemButton.Click, AddressOf EventSelectItemBtn_Click
        Next

        'Draw the forward button
        If CanNavigateDown Then
            ' The forward count is the slots minus 2 when the next page also needs a forward
            ' button; otherwise it is the items left after this page, at most the slots minus 1.
            ' Example with 10 items, 4 slots and start 5: items 5 and 6 show, and HasNextPage
            ' fails because 5+2+3 is not below 10, so the count is 3-(10-10) = 3.
            If HasNextPage Then
                ForwardCount = _ButtonsShowing - 2
            Else
                PageSize = _ButtonsShowing - 1
                If DisplayListStartIndex + _ItemsShowing + PageSize <= _Items.Count - 1 Then
                    ForwardCount = _ButtonsShowing - 1
                Else
                    ForwardCount = PageSize - (DisplayListStartIndex + _ItemsShowing + PageSize - _Items.Count)
                End If
            End If
            ' The Tag is _ItemsShowing, so a click moves the start just past the items on this
            ' page, whatever the caption count says.
            NavButton = DrawButton(StringTable.StringTable.GetMessageText(445176) & CStr(ForwardCount) & If(_SearchText = "", "", StringTable.StringTable.GetMessageText(4832) & _SearchText),
                                   StringTable.StringTable.GetMessageText(220670), _ItemsShowing, ButtonLeft, False, ButtonRole.Plain)
            NavButton.Style = NewButton.NewButtonStyle.FORWARD
            AddHandler NavButton.Click, AddressOf EventSelectItemForward
        End If

        If _RefreshWidths Then
            For Each Button As NewButton In Buttons
                Button.Width = _ButtonWidth
                Dim ReplacedFont As Font = Button.Font
                ' The old font is saved before the swap and disposed after it, since each button
                ' holds its own font.
                Button.Font = New Font(ReplacedFont.FontFamily, _FontSize, FontStyle.Bold)
                ReplacedFont.Dispose()
            Next
        End If
    End Sub

    'Draws a button on the screen
    Private Function DrawButton(Text As String, Name As String, ButtonId As Object, ButtonLeft As Integer,
                                PartSelected As Boolean, ButtonData As ButtonRole) As NewButton

        Dim Button As NewButton

        'Setup the button
        Button = New NewButton
        ' The border and inactive text colour depend on the rebrand switch and, when it is on, on
        ' dark mode. The font set below is replaced later if _RefreshWidths is on.
        Button.VeryRound = True
        Button.Highlight = PartSelected
        If WelroDex.modRebrand.ENABLE_REBRAND Then
            If WelroDex._comodMain.UseRebrandDarkMode() Then
                Button.InvertBorder = False
                Button.OverrideInactiveTextColour = WelroDex.NewLook.Colours.modNewLookColours.GREY
            Else
                Button.InvertBorder = True
                Button.OverrideInactiveTextColour = WelroDex.NewLook.Colours.modNewLookColours.REBRAND_VERY_DARK_GREY
            End If
        Else
            Button.OverrideInactiveTextColour = WelroDex.NewLook.Colours.modNewLookColours.GREY
            Button.InvertBorder = True
        End If
        Button.Font = New Font("SF UI Text", 10.5F, FontStyle.Bold)
        ' Tick gets the ATTENTION style and Outline the TICK style; every other role keeps the
        ' button's default style.
        Select Case ButtonData
            Case ButtonRole.Tick
                Button.Style = NewButton.NewButtonStyle.ATTENTION
            Case ButtonRole.Outline
                Button.Style = NewButton.NewButtonStyle.TICK
        End Select
        Button.Text = Text
        Button.Name = Name
        Button.Tag = ButtonId
        ' Each button fills the panel's full height, starting at top 0.
        Button.SetBounds(ButtonLeft, 0, _ButtonWidth, Height)

        ' Setting Parent adds the button to Controls, and listing it in Buttons lets the next
        ' DrawButtons dispose it.
        Button.Parent = Me
        Buttons.Add(Button)

        Return Button

    End Function

    'Code that handles moving forward
    Private Sub EventSelectItemForward(sender As Object, e As EventArgs)
        Dim NewPosition As Integer = CInt(DirectCast(sender, NewButton).Tag)
        ' Moves the start past the items that were shown; the redraw then works out the back and
        ' forward buttons again for the new start.
        DisplayListStartIndex += NewPosition
        DrawButtons()
    End Sub

    Private Sub EventSelectItemBtn_Click(sender As Object, e As EventArgs)
        Dim NewPosition As Integer = CInt(DirectCast(sender, NewButton).Tag)
        ' Clicking the item that is already selected raises no events and does not redraw.
        If NewPosition = _SelectedIndex Then Exit Sub

        Dim Cancel As Boolean = False
        Dim Handler As SelectionChangingHandler = _SelectionChanging
        If Handler IsNot Nothing Then
            Handler.Invoke(_SelectedIndex, NewPosition, Cancel)
        End If
        ' A veto leaves both the selection and the display unchanged.
        If Cancel Then Exit Sub

        ' No scrolling is needed here, since the clicked item is already visible.
        _SelectedIndex = NewPosition
        DrawButtons()
        Dim ChangedHandler As ItemsChangedHandler = _ItemsChanged
        If ChangedHandler IsNot Nothing Then ChangedHandler.Invoke()
        RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
    End Sub

    'Code that moves the location
    Private Sub EventSelectItemBack(sender As Object, e As EventArgs)
        Dim NewPosition As Integer = CInt(DirectCast(sender, NewButton).Tag)
        ' The Tag holds the back count shown in the caption, so the new start is never negative.
        DisplayListStartIndex -= NewPosition
        DrawButtons()
    End Sub

    'Clears the items while the control is shown in the designer
    Private Sub ClearDesignerItems(sender As Object, e As EventArgs)
        ' Empties the list only when the control is shown in the designer, so items at run time
        ' are left alone.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            SetItems(New List(Of String))
        End If
    End Sub

End Class
End Namespace
