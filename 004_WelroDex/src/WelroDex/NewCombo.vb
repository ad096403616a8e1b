' Owner-drawn drop-down selector that keeps its own selected index and text, paints its face on
' the inner panel pnlMain, and on a left click opens either a context menu or a modal
' frmNewComboPopup. Selection flows through the Text setter: SelectedIndex, menu clicks and popup
' results all assign Text, which matches it against the strings from getTextToDisplay, raises the
' cancellable SelectedIndexChanging and then OnSelectedIndexChanged. In check-box mode
' _checkStates holds one flag per entry in Items, matched by position, and singleCheck rebuilds
' the joined display text from those flags. The menu entries are rebuilt on each Popup, sized by
' CalculateMenuWidth, and their draw handlers are detached again once Show returns in
' ShowDropDown.
Imports System.ComponentModel

Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class NewCombo

    ''' <summary>
    ''' Raised by the Text setter before the selection moves; a handler that sets Cancel to True
    ''' keeps the old text and index. It is not raised for check-box text changes.
    ''' </summary>
    Public Event SelectedIndexChanging(ByVal sender As Object, ByVal OldIndex As Integer, ByVal NewIndex As Integer, ByRef Cancel As Boolean)
    ''' <summary>
    ''' Raised after a check-box menu click has updated the states and Text. The index is the menu
    ''' position minus one, so the select-all entry reports -1.
    ''' </summary>
    Public Event ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
    ''' <summary>
    ''' Raised before a check-box menu click changes anything; WillBeChecked is the inverse of the
    ''' clicked entry's current state, and cancelling leaves every state untouched.
    ''' </summary>
    Public Event ItemChecking(ByVal sender As Object, ByVal WillBeChecked As Boolean, ByRef Cancel As Boolean)

    ''' <summary>
    ''' ADD swaps the arrow for a plus image and takes its own colour branch in GetColoursForPaint.
    ''' </summary>
    Public Enum NewComboStyle As Integer
        NORMAL = 0
        ADD = 1
    End Enum

    ''' <summary>
    ''' Size of the arrow and check images; the same width also sets the text offsets in painting,
    ''' DrawItem and CalculateMenuWidth.
    ''' </summary>
    Private lsImageSize As Size = New Size(18, 18)
    Private lsCheckboxes As Boolean = False
    Private lsForceRounded As Boolean = False
    Private lsText As String = ""
    ''' <summary>
    ''' True while the pointer is over pnlMain; GetColoursForPaint then uses the hover colours.
    ''' </summary>
    Private lsDropBoxVisible As Boolean = False
    ''' <summary>
    ''' Set when the menu pops up and cleared after Show returns; while True, the paint handler
    ''' draws a triangle under the arrow.
    ''' </summary>
    Private lsMenuShowing As Boolean = False
    Private lsBorderInversion As Boolean = False
    Private lsHighlight As Boolean = False
    ''' <summary>
    ''' Font used to draw the face. The Font setter also gives the base a copy four points larger,
    ''' but only when it is assigned.
    ''' </summary>
    Private lsFont As Font = New Font(StringTable.StringTable.GetMessageText(213860), 8.0F, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
    Private WithEvents mMenu As ContextMenu = New ContextMenu()
    ''' <summary>
    ''' This index, not the base one, is what SelectedIndex returns; -1 means nothing is selected.
    ''' </summary>
    Private lsSelectedIndex As Integer = -1
    ''' <summary>
    ''' One flag per entry in Items, in the same order. CheckedItems and mMenu_Popup compare counts
    ''' before trusting it, and singleCheck indexes it up to Items.Count - 1.
    ''' </summary>
    Friend _checkStates As List(Of Boolean) = New List(Of Boolean)
    Private lsTextDisplayPrefix As String = ""
    ''' <summary>
    ''' State of the select-all entry at menu position 0. mMenu_Popup sets it to True only when the
    ''' counts match and every item is checked.
    ''' </summary>
    Friend _pendingCheck As Boolean = False
    Private lsStyle As NewComboStyle = NewComboStyle.NORMAL
    Private lsForceAtLeastOneCheck As Boolean = False
    ''' <summary>
    ''' Caption of the first menu entry in check-box mode; ForceAtLeastOneCheck swaps it between two
    ''' string-table texts.
    ''' </summary>
    Friend lsAddFirstString As String = StringTable.StringTable.GetMessageText(444032)
    ''' <summary>
    ''' Shown by singleCheck when every item is checked.
    ''' </summary>
    Friend _zeroSelectionText As String = StringTable.StringTable.GetMessageText(444066)
    ''' <summary>
    ''' Shown by singleCheck when no item is checked.
    ''' </summary>
    Friend _defaultSelectionText As String = StringTable.StringTable.GetMessageText(444080)
    ''' <summary>
    ''' 0 always uses the context menu; a positive value uses the popup form once Items.Count
    ''' reaches it; a negative value defers to AutoPopupThreshold.
    ''' </summary>
    Private lsPopupThreshold As Integer = 0
    ''' <summary>
    ''' Set when the menu closes with the pointer over pnlMain, so the next MouseDown on the panel
    ''' only clears it instead of reopening the drop-down.
    ''' </summary>
    Private skipModalCaptureHack As Boolean = False
    ''' <summary>
    ''' Computed by CalculateMenuWidth before the menu shows and returned for every entry by
    ''' MenuItem_MeasureItem.
    ''' </summary>
    Private lsMenuItemWidth As Integer

    Public Sub New()
        MyBase.New()

        ' Must run before pnlMain is touched below.
        Me.InitializeComponent()

        Me.DoubleBuffered = True
        MyBase.DoubleBuffered = True

        ' Sets a non-public instance property of Panel to True on pnlMain through reflection,
        ' since the panel does not expose it publicly.
        GetType(Panel).GetProperty(StringTable.StringTable.GetMessageText(306610), _
                                   System.Reflection.BindingFlags.Instance _
                                   Or System.Reflection.BindingFlags.NonPublic).SetValue(Me.pnlMain, True, Nothing)

        ' Passes the default font through the same shared font helper that the Font setter uses.
        AppSettings.ControlHelpers.EnsureMontserratFont(lsFont)
        MyBase.Cursor = AppSettings.ControlHelpers.GetHandCursor()

    End Sub

    ''' <summary>
    ''' Returns the display text for one item. Without a data source it uses ToString, for a
    ''' DataTable it uses the DisplayMember column, and otherwise it reads a property by name,
    ''' falling back to ToString. An empty Items list gives "", and any other index is not
    ''' range-checked.
    ''' </summary>
    Private Function getTextToDisplay(ByVal index As Integer) As String
        Dim result As String

        If Items.Count > 0 Then
            If MyBase.DataSource Is Nothing Then
                ' A ToString that returns Nothing is mapped to "".
                If Items(index).ToString Is Nothing Then
                    result = ""
                Else
                    result = Items(index).ToString
                End If
            ElseIf TypeOf DataSource Is DataTable Then
                If CType(DataSource, DataTable).Columns.Contains(DisplayMember) Then
                    ' Late-bound default indexer on the item; if DisplayMember is not a column of
                    ' the table, the text is "".
                    result = CStr(Items(index)(DisplayMember))
                Else
                    result = ""
                End If
            ElseIf CallByName(Items(index), StringTable.StringTable.GetMessageText(243714), CallType.Get) IsNot Nothing Then
                result = CStr(CallByName(Items(index), StringTable.StringTable.GetMessageText(243714), CallType.Get))
            Else
                result = Items(index).ToString
            End If
        Else
            result = ""
        End If

        Return result
    End Function

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overrides Property Cursor As Cursor
        Get
            Return AppSettings.ControlHelpers.GetHandCursor()
        End Get
        Set(ByVal value As Cursor)

        End Set
    End Property

    ''' <summary>
    ''' The Text setter calls this only when the text actually changed, and, outside check-box mode,
    ''' only after SelectedIndexChanging was not cancelled.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("PopupThreshold sets a count from which the form will be displayed")> _
    Public Property PopupThreshold As Integer
        Get
            Return lsPopupThreshold
        End Get
        Set(ByVal value As Integer)
            lsPopupThreshold = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts only a DataTable or Nothing and throws on anything else, so the DataSource branches
    ''' elsewhere in the control deal with tables.
    ''' </summary>
    Public Shadows Property DataSource As Object
        Get
            Return MyBase.DataSource
        End Get
        Set(ByVal value As Object)

            If TypeOf (value) Is DataTable OrElse value Is Nothing Then
                MyBase.DataSource = value
            Else
                Throw New Exception(StringTable.StringTable.GetMessageText(444096))
            End If

        End Set
    End Property

    ''' <summary>
    ''' Without a data source, the getter round-trips the selected item through JSON so that it can
    ''' be indexed by key name. The key is ValueMember, or a default key when ValueMember is empty.
    ''' A missing key, a failing lookup or no selection gives Nothing.
    ''' </summary>
    Public Shadows Property SelectedValue As Object
        Get
            Dim returnValue As Object

            ' Default key, replaced by ValueMember whenever ValueMember is a non-empty string.
            Dim toFind As String = StringTable.StringTable.GetMessageText(32212)

            If Me.ValueMember IsNot Nothing Then
                If ValueMember <> "" Then
                    toFind = CStr(ValueMember)
                End If
            End If

            If DataSource Is Nothing Then
                If SelectedIndex >= 0 Then
                    Dim i As Integer = SelectedIndex
                    Dim tmpRowContent As Object

                    tmpRowContent = JSONUtils.JSON_DeserialiseObject(JSONUtils.JSON_Serialise(Me.Items(i)))

                    Try
                        If tmpRowContent(toFind) IsNot Nothing Then
                            returnValue = tmpRowContent(toFind)
                            Return returnValue
                        End If
                    Catch ex As Exception
                        returnValue = Nothing
                        Return returnValue
                    End Try

                    returnValue = Nothing
                Else
                    returnValue = Nothing
                End If
            Else
                ' With a DataTable bound, the base control resolves the value.
                returnValue = MyBase.SelectedValue
            End If

            Return returnValue

        End Get
        Set(ByVal thisValue As Object)

            ' With no data source, the setter scans Items in order and selects the first one whose
            ' keyed value equals thisValue. For example, items keyed 1, 2 and 3 and a value of 2
            ' select index 1. If nothing matches, it throws.
            Dim bFound As Boolean = False

            Try

                Dim toFind As String = StringTable.StringTable.GetMessageText(32212)

                If Me.ValueMember IsNot Nothing Then
                    If Me.ValueMember <> "" Then toFind = Me.ValueMember
                End If

                If Me.DataSource IsNot Nothing Then
                    ' Bound tables leave the lookup to the base control and skip the not-found
                    ' exception.
                    MyBase.SelectedValue = thisValue
                    Exit Property
                End If

                For i As Integer = 0 To Me.Items.Count - 1
                    Dim tmpRowContent As Object

                    ' Each item goes through the same JSON round trip as in the getter, so both
                    ' sides compare the same kind of value.
                    tmpRowContent = JSONUtils.JSON_DeserialiseObject(JSONUtils.JSON_Serialise(Me.Items(i)))
                    Try
                        If tmpRowContent(toFind) IsNot Nothing Then
                            ' Late-bound equality between the deserialised value and thisValue;
                            ' items whose comparison throws are skipped by the empty Catch.
                            If tmpRowContent(toFind) = thisValue Then
                                ' Goes through SelectedIndex and the Text setter, so a
                                ' SelectedIndexChanging handler can still veto the change.
                                Me.SelectedIndex = i
                                bFound = True
                                Exit Property
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next

            Catch ex As Exception
                Throw ex
            End Try

            If Not bFound Then
                Throw New Exception(StringTable.StringTable.GetMessageText(444198))
            End If

        End Set
    End Property

#Region " Properties"
    ''' <summary>
    ''' Lets the face keep its rounded shape and outline even on a white parent; each paint reads it
    ''' when choosing the border.
    ''' </summary>
    Public Property ForceRounded As Boolean
        Get
            Return lsForceRounded
        End Get
        Set(ByVal value As Boolean)
            lsForceRounded = value
            Me.Refresh()
        End Set
    End Property
    Public Property Style As NewComboStyle
        Get
            Style = lsStyle
        End Get
        Set(ByVal value As NewComboStyle)
            lsStyle = value
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Switches check-box mode without a refresh or rebuilding _checkStates. The Text setter, the
    ''' menu and the item methods each test this flag when they run.
    ''' </summary>
    Public Property CheckBoxes As Boolean
        Get
            Return lsCheckboxes
        End Get
        Set(ByVal value As Boolean)
            lsCheckboxes = value
        End Set
    End Property
    ''' <summary>
    ''' Besides swapping the first entry's caption, this makes the select-all entry only ever check
    ''' in MenuItem_Click and refuses to uncheck the last checked item.
    ''' </summary>
    Public Property ForceAtLeastOneCheck As Boolean
        Get
            Return lsForceAtLeastOneCheck
        End Get
        Set(ByVal value As Boolean)
            lsForceAtLeastOneCheck = value
            If lsForceAtLeastOneCheck Then
                lsAddFirstString = StringTable.StringTable.GetMessageText(444260)
            Else
                lsAddFirstString = StringTable.StringTable.GetMessageText(444032)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Text of the tick box in the popup that checks or clears every item of a check-box combo.
    ''' </summary>
    Public Property SelectAllText As String = "Select All"

    ''' <summary>
    ''' Drawn in front of the text with a string-table separator; an empty prefix draws the text
    ''' alone.
    ''' </summary>
    Public Property TextDisplayPrefix As String
        Get
            TextDisplayPrefix = lsTextDisplayPrefix
        End Get
        Set(ByVal value As String)
            lsTextDisplayPrefix = value
            Me.Refresh()
        End Set
    End Property
    Public Overrides Property SelectedIndex As Integer
        Get
            Return lsSelectedIndex
        End Get
        Set(ByVal value As Integer)
            ' value is not range-checked, and getTextToDisplay indexes Items directly.
            ' lsSelectedIndex is assigned after the Text setter has run, unless a handler vetoed the
            ' change and the text stayed as it was.
            Dim newText As String = ""
            ' -1 becomes an empty text, which the Text setter treats as clearing the selection.
            If value <> -1 Then
                newText = getTextToDisplay(value)
            End If
            Text = newText
            If lsCheckboxes OrElse lsText = newText Then lsSelectedIndex = value
        End Set
    End Property

    ''' <summary>
    ''' On a white, square-cornered face it removes the grid-line border; otherwise it adds a
    ''' rounded outline in the text colour.
    ''' </summary>
    Public Property InvertBorder As Boolean
        Get
            Return lsBorderInversion
        End Get
        Set(ByVal value As Boolean)
            lsBorderInversion = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Makes GetColoursForPaint use the highlight colours when the pointer is not over the panel
    ''' and Style is not ADD.
    ''' </summary>
    Public Property Highlight As Boolean
        Get
            Return lsHighlight
        End Get
        Set(ByVal value As Boolean)

            lsHighlight = value
            Me.Refresh()

        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Bindable(True)> _
    Public Overrides Property Text As String
        Get
            Return lsText
        End Get
        Set(ByVal value As String)

            ' Nothing always clears the text and index. The changing event is raised unless the
            ' control is already clear, but OnSelectedIndexChanged is not called on this path.
            If value Is Nothing Then
                If Not (lsText = "" AndAlso lsSelectedIndex = -1) Then
                    Dim cancelClear As Boolean = False
                    RaiseEvent SelectedIndexChanging(Me, lsSelectedIndex, -1, cancelClear)
                    If cancelClear Then Exit Property
                End If
                lsText = ""
                lsSelectedIndex = -1
                Me.Refresh()
                Exit Property
            End If

            ' Taken before any state changes, so the events below fire only for a real change of
            ' text.
            Dim changed As Boolean = (lsText <> value)

            ' In check-box mode the value is split on commas, and each item whose display text
            ' appears among the parts is checked. singleCheck then rebuilds lsText. For example,
            ' items A, B and C with "A,C" give states True, False, True. No SelectedIndexChanging
            ' is raised here.
            If lsCheckboxes Then
                _checkStates = New List(Of Boolean)
                Dim parts As String() = value.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)

                For i As Integer = 0 To Items.Count - 1
                    If parts.Contains(getTextToDisplay(i)) Then
                        _checkStates.Add(True)
                    Else
                        _checkStates.Add(False)
                    End If
                Next

                singleCheck()
                Me.Refresh()

                If changed Then
                    OnSelectedIndexChanged(New EventArgs())
                End If
                Exit Property
            End If

            ' The first item whose display text equals the value wins. If none matches, nothing
            ' changes and no event fires.
            If value <> "" Then
                For i As Integer = 0 To Items.Count - 1
                    If getTextToDisplay(i).ToString = value Then
                        ' Assigning the same text again skips both events but still resets the
                        ' index to the first matching item.
                        If changed Then
                            Dim cancelChange As Boolean = False
                            RaiseEvent SelectedIndexChanging(Me, lsSelectedIndex, i, cancelChange)
                            If cancelChange Then Exit Property
                        End If

                        lsText = value
                        lsSelectedIndex = i
                        Me.Refresh()

                        If changed Then
                            OnSelectedIndexChanged(New EventArgs())
                        End If
                        Exit Property
                    End If
                Next
            Else
                ' An empty string clears the selection like Nothing does, but it also calls
                ' OnSelectedIndexChanged when the text was not already empty.
                If changed Then
                    Dim cancelEmpty As Boolean = False
                    RaiseEvent SelectedIndexChanging(Me, lsSelectedIndex, -1, cancelEmpty)
                    If cancelEmpty Then Exit Property
                End If

                lsText = value
                lsSelectedIndex = -1
                Me.Refresh()

                If changed Then
                    OnSelectedIndexChanged(New EventArgs())
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' lsFont keeps the font as given; the base control gets the same family and style four points
    ''' larger, so 8 pt becomes 12 pt.
    ''' </summary>
    Public Shadows Property Font As Font
        Get
            Return lsFont
        End Get
        Set(ByVal value As Font)
            AppSettings.ControlHelpers.EnsureMontserratFont(value)
            lsFont = value
            MyBase.Font = New Font(lsFont.FontFamily.Name, lsFont.Size + 4.0F, lsFont.Style)
            Me.Refresh()
        End Set
    End Property

#End Region

#Region " Public Methods"
    ''' <summary>
    ''' When the list is empty, stale check flags are dropped so that the new item's flag lands at
    ''' position 0. Only a checked add rebuilds the text.
    ''' </summary>
    Public Sub AddItem(ByVal Text As String, ByVal Checked As Boolean)
        If lsCheckboxes Then
            If Items.Count = 0 Then
                _checkStates.Clear()
            End If
        End If

        Me.Items.Add(Text)

        If lsCheckboxes Then
            _checkStates.Add(Checked)
            If Checked Then
                singleCheck()
                Me.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Inserts the flag at the same position as the item. This needs _checkStates to hold at least
    ''' Index entries, or the Insert throws.
    ''' </summary>
    Public Sub InsertItem(ByVal Index As Integer, ByVal Text As String, ByVal Checked As Boolean)
        Me.Items.Insert(Index, Text)

        If lsCheckboxes Then
            _checkStates.Insert(Index, Checked)
            If Checked Then
                singleCheck()
                Me.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ignored outside check-box mode. When the counts match it changes one flag. Otherwise it
    ''' rebuilds the list with only Index checked, so 3 items and SetItemChecked(1, True) give
    ''' False, True, False.
    ''' </summary>
    Public Sub SetItemChecked(ByVal Index As Integer, ByVal Checked As Boolean)
        If Not lsCheckboxes Then Exit Sub

        If _checkStates.Count = Items.Count Then
            _checkStates(Index) = Checked
            singleCheck()
            Me.Refresh()
        Else
            _checkStates = New List(Of Boolean)
            For i As Integer = 0 To Items.Count - 1
                _checkStates.Add(If(i = Index, Checked, False))
            Next
            singleCheck()
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty list while _checkStates and Items differ in length; otherwise it returns
    ''' the checked texts in item order.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property CheckedItems As List(Of String)
        Get
            Dim result As List(Of String)

            If _checkStates.Count <> Items.Count Then
                result = New List(Of String)
            Else
                Dim results As New List(Of String)

                For i As Integer = 0 To _checkStates.Count - 1
                    If _checkStates.Item(i) Then
                        results.Add(getTextToDisplay(i))
                    End If
                Next

                result = results
            End If

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when the list, laid out below the control, fits inside the screen's working area,
    ''' and otherwise half the item count. ShowDropDown only tests it for being above zero.
    ''' </summary>
    Public Function AutoPopupThreshold() As Integer
        Dim result As Integer
        Dim measureString As String = StringTable.StringTable.GetMessageText(444284)
        Dim textSize As Size = New Utils().Textwidth(Me, measureString)
        Dim itemHeight As Integer = textSize.Height

        ' Example: 20 items at a measured height of 15 px need 300 px. With a screen top of 400 and
        ' Height 24 the list reaches 724, which is compared with the bottom of the working area.
        Dim listHeight As Integer = Items.Count * itemHeight
        Dim listBottom As Integer = Me.PointToScreen(Point.Empty).Y + Me.Height + listHeight

        If listBottom <= Screen.FromControl(Me).WorkingArea.Bottom Then
            result = 0
        Else
            ' CInt rounds half to even, so 5 items give 2 and 7 items give 4.
            result = CInt(Items.Count / 2)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Always True, so whether the popup form is used depends only on the threshold tests in
    ''' ShowDropDown.
    ''' </summary>
    Public Function UsePopupForm() As Boolean
        UsePopupForm = True
    End Function
#End Region

#Region " Private Methods"
    ''' <summary>
    ''' Rebuilds lsText from the checked items, joined by a string-table separator. All False gives
    ''' _defaultSelectionText and all True gives _zeroSelectionText. It neither refreshes nor raises
    ''' events, so callers do both.
    ''' </summary>
    Private Sub singleCheck()
        lsText = ""

        Dim checkedCount As Integer = 0

        For i As Integer = 0 To Items.Count - 1
            If _checkStates(i) Then
                checkedCount += 1
                lsText = lsText & If(lsText = "", "", StringTable.StringTable.GetMessageText(21468)) & getTextToDisplay(i)
            End If
        Next

        If checkedCount = 0 Then
            lsText = _defaultSelectionText
        ElseIf checkedCount = Items.Count Then
            lsText = _zeroSelectionText
        End If
    End Sub

    ''' <summary>
    ''' Sets both colours by reference. Precedence is hover, then ADD style, then Highlight, then
    ''' the parent's background. Every hover case outside ADD yields the same blue-hover and white
    ''' pair. Me.Parent must be set.
    ''' </summary>
    Private Sub GetColoursForPaint(ByVal parentIsWhite As Boolean, ByVal parentIsMagenta As Boolean, ByRef foregroundColour As Color, ByRef backgroundColour As Color)

        If lsDropBoxVisible Then

            backgroundColour = Me.Parent.BackColor

            If lsStyle = NewComboStyle.ADD Then
                If modRebrand.ENABLE_REBRAND Then
                    backgroundColour = Color.White
                    foregroundColour = modNewLookColours.REBRAND_MAGENTA
                Else
                    backgroundColour = modNewLookColours.ADD_BUTTON_HOVER
                    foregroundColour = Color.White
                End If
            ElseIf Me.Highlight Then
                backgroundColour = modNewLookColours.BUTTON_BLUE_HOVER
                foregroundColour = Color.White
            ElseIf parentIsWhite Then
                backgroundColour = modNewLookColours.BUTTON_BLUE_HOVER
                foregroundColour = Color.White
            Else
                backgroundColour = modNewLookColours.BUTTON_BLUE_HOVER
                foregroundColour = Color.White
            End If

        ElseIf lsStyle = NewComboStyle.ADD Then

            If modRebrand.ENABLE_REBRAND Then
                backgroundColour = Color.White
                foregroundColour = modNewLookColours.REBRAND_MAGENTA
            Else
                backgroundColour = modNewLookColours.ADD_BUTTON
                foregroundColour = modNewLookColours.DEFAULT_COLOR
            End If

        ElseIf Me.Highlight Then

            If modRebrand.ENABLE_REBRAND Then
                backgroundColour = modNewLookColours.REBRAND_DARK_GREY
                foregroundColour = Color.Black
            Else
                backgroundColour = modNewLookColours.ADD_BUTTON_INVERTED_TEXT
                foregroundColour = modNewLookColours.DEFAULT_COLOR
            End If

        ElseIf parentIsWhite Then
            backgroundColour = Me.Parent.BackColor
            foregroundColour = Color.Black
        ElseIf parentIsMagenta Then
            backgroundColour = Me.Parent.BackColor
            foregroundColour = Color.White
        Else
            backgroundColour = Me.Parent.BackColor
            foregroundColour = modNewLookColours.DEFAULT_COLOR
        End If

    End Sub

    Private Function GetArrowImage() As Image

        If lsStyle = NewComboStyle.ADD Then
            Return AppResources.ImageResources.Plus_Black
        Else
            Return AppResources.ImageResources.Expand_Arrow_Black
        End If

    End Function

    ''' <summary>
    ''' The index is a menu position. In check-box mode position 0 is the select-all entry, shown
    ''' from _pendingCheck, and later positions read _checkStates one place back.
    ''' </summary>
    Private Function GetCheckImage(ByVal index As Integer) As System.Drawing.Image
        If lsCheckboxes AndAlso index = 0 Then
            If _pendingCheck Then
                GetCheckImage = AppResources.ImageResources.Checked_Checkbox_Black
            Else
                GetCheckImage = AppResources.ImageResources.Unchecked_Checkbox_Black
            End If
        ElseIf _checkStates.Item(index - If(lsCheckboxes, 1, 0)) Then
            GetCheckImage = AppResources.ImageResources.Checked_Checkbox_Black
        Else
            GetCheckImage = AppResources.ImageResources.Unchecked_Checkbox_Black
        End If
    End Function

    ''' <summary>
    ''' Uses the modal popup form when the threshold rules allow it, for example threshold 10 with
    ''' 12 items, and applies its OK result through Text or SelectedIndex. Otherwise it shows the
    ''' context menu, which fires mMenu_Popup to build the entries.
    ''' </summary>
    Private Sub ShowDropDown()
        Dim showPopup As Boolean = False

        If UsePopupForm() Then
            If lsPopupThreshold < 0 AndAlso AutoPopupThreshold() > 0 Then
                showPopup = True
            ElseIf lsPopupThreshold > 0 AndAlso Items.Count >= lsPopupThreshold Then
                showPopup = True
            End If
        End If

        If showPopup Then
            ' A new popup form is constructed on every open and released after it closes.
            Dim popupDropDown As New frmNewComboPopup(Me)

            If popupDropDown.ShowDialog() = DialogResult.OK Then
                If CheckBoxes Then
                    Text = popupDropDown.ReturnStext
                Else
                    SelectedIndex = popupDropDown.ReturnIndex
                End If
            End If

            popupDropDown.Dispose()
            Exit Sub
        End If

        ' Anchored at the control's bottom-right corner and aligned to the left. Show returns once
        ' the menu closes, so the lines after it run as cleanup.
        mMenu.Show(Me, New Point(Me.Width, Me.Height), LeftRightAlignment.Left)

        Dim panelBounds As Rectangle = pnlMain.ClientRectangle
        If panelBounds.Contains(Me.PointToClient(Control.MousePosition)) Then
            skipModalCaptureHack = True
        End If

        lsMenuShowing = False

        ' Only the measure and draw handlers are detached here; Click handlers stay until the next
        ' Popup clears the entries.
        For i As Integer = 0 To mMenu.MenuItems.Count - 1
            RemoveHandler mMenu.MenuItems(i).MeasureItem, AddressOf MenuItem_MeasureItem
            RemoveHandler mMenu.MenuItems(i).DrawItem, AddressOf MenuItem_DrawItem
        Next

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Widest entry at 10 pt bold, the size DrawItem uses for a selected entry, plus 6 px, plus the
    ''' check image and gap in check-box mode, never narrower than the control. For example, 180.4
    ''' px of text plus 6 plus 30 gives 216.
    ''' </summary>
    Private Sub CalculateMenuWidth()
        Dim imageOffset As Integer = 0

        If lsCheckboxes Then
            imageOffset = lsImageSize.Width + 12
        End If

        Dim measureFont As New Font(lsFont.FontFamily, 10.0F, FontStyle.Bold)
        lsMenuItemWidth = Me.Width

        ' Measures with a Graphics taken from the control's window handle.
        Using g As Graphics = Graphics.FromHwnd(Me.Handle)
            For i As Integer = 0 To mMenu.MenuItems.Count - 1
                Dim itemText As String = mMenu.MenuItems(i).Text
                Dim textSize As SizeF = g.MeasureString(itemText, measureFont)
                Dim itemWidth As Integer = CInt(textSize.Width + 6.0F + imageOffset)

                If itemWidth > lsMenuItemWidth Then
                    lsMenuItemWidth = itemWidth
                End If
            Next
        End Using
        measureFont.Dispose()
    End Sub
#End Region

#Region "Events on Panel"

    Private Sub pnlMain_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMain.MouseEnter
        lsDropBoxVisible = True
        Me.Refresh()
    End Sub

    Private Sub pnlMain_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMain.MouseLeave
        lsDropBoxVisible = False
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' A MouseDown that arrives while skipModalCaptureHack is set is consumed without opening
    ''' anything.
    ''' </summary>
    Private Sub pnlMain_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlMain.MouseDown
        If skipModalCaptureHack Then
            skipModalCaptureHack = False
        ElseIf e.Button = MouseButtons.Left Then
            ShowDropDown()
        End If
    End Sub

    Private Sub NewCombo_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        ' Keeps the painted panel on top of the control's own surface on every repaint.
        pnlMain.BringToFront()
    End Sub

#End Region

#Region " Paint Override"

    ''' <summary>
    ''' Paints the whole face: region, background, border, arrow, text and, while the menu is open,
    ''' a pointer triangle.
    ''' </summary>
    Private Sub pnlMain_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlMain.Paint
        Dim parentIsWhite As Boolean = (Me.Parent.BackColor = Color.White)
        Dim parentIsMagenta As Boolean = (Me.Parent.BackColor = modNewLookColours.REBRAND_MAGENTA)

        ' Static locals are kept per instance and make the region be rebuilt only when the size
        ' changes.
        Static lastWidth As Integer = 0
        Static lastHeight As Integer = 0

        Dim lcText As Color
        Dim lcBackgroundColour As Color
        Dim X As Integer
        Dim StringFrmt As StringFormat
        Dim StringToDraw As String

        If Me.Width <> lastWidth OrElse Me.Height <> lastHeight Then
            ' A white parent gets a square region unless ForceRounded is set; every other parent
            ' gets 16 px rounded corners.
            If parentIsWhite AndAlso Not lsForceRounded Then
                Me.Region = New Region(New Rectangle(0, 0, Me.Width, Me.Height))
            Else
                modNewControls.SetRoundedRegion(Me, 16)
            End If

            lastWidth = Me.Width
            lastHeight = Me.Height
        End If

        GetColoursForPaint(parentIsWhite, parentIsMagenta, lcText, lcBackgroundColour)

        ' Disabled faces use dark grey text, and on a white parent the system control colour as
        ' background.
        If Not Me.Enabled Then
            lcText = Color.DarkGray
            If parentIsWhite Then
                lcBackgroundColour = SystemColors.Control
            End If
        End If

        StringFrmt = New StringFormat
        StringFrmt.Alignment = StringAlignment.Near
        StringFrmt.LineAlignment = StringAlignment.Center
        StringFrmt.Trimming = StringTrimming.EllipsisCharacter
        StringFrmt.FormatFlags = StringFormatFlags.NoWrap

        StringToDraw = If(lsTextDisplayPrefix <> "", lsTextDisplayPrefix & StringTable.StringTable.GetMessageText(4832), "") & lsText

        ' The arrow sits 12 px from the right edge, so a width of 200 puts it at 170 to 188.
        X = Me.Width - 12 - lsImageSize.Width

        ' Text width is capped at the space left of the arrow, less both margins and the left
        ' padding (158 px for width 200, padding 0); the ellipsis trims anything longer.
        Dim textSize As SizeF = e.Graphics.MeasureString(StringToDraw, lsFont, Me.Width - 12 - lsImageSize.Width - 12 - Me.Padding.Left)
        Dim textwidth As Integer = CInt(textSize.Width)
        Dim drect As New Rectangle(12, 0, textwidth + 1, Me.Height)

        Using backBrush As New SolidBrush(lcBackgroundColour)
            e.Graphics.FillRectangle(backBrush, 0, 0, Me.Width, Me.Height)
        End Using

        If parentIsWhite AndAlso Not lsForceRounded Then
            If Not lsBorderInversion Then
                Using borderPen As New Pen(modNewLookColours.GRID_LINE)
                    e.Graphics.DrawRectangle(borderPen, 0, 0, Me.Width - 1, Me.Height - 1)
                End Using
            End If
        ElseIf lsBorderInversion Then
            modNewControls.DrawRoundedRectangle(Me, e.Graphics, lcText, 16)
        End If

        ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, GetArrowImage(), New Rectangle(X, CInt((Me.Height - lsImageSize.Height) / 2), lsImageSize.Width, lsImageSize.Height), lcText)

        Using textBrush As New SolidBrush(lcText)
            e.Graphics.DrawString(StringToDraw, lsFont, textBrush, drect, StringFrmt)
        End Using
        StringFrmt.Dispose()

        If lsMenuShowing Then
            ' The triangle is centred under the arrow on the bottom edge, for example 174 to 184
            ' around 179 when X is 170.
            Dim arrowCentre As Integer = CInt(X + lsImageSize.Width / 2)

            Using trianglePen As New Pen(lcText, 5.0F)
                e.Graphics.DrawLines(trianglePen, New Point() {New Point(arrowCentre - 5, Me.Height), _
                                                               New Point(arrowCentre, Me.Height - 5), _
                                                               New Point(arrowCentre + 5, Me.Height), _
                                                               New Point(arrowCentre - 5, Me.Height)})
            End Using
        End If
    End Sub

#End Region

#Region " Menu"

    ''' <summary>
    ''' Builds the menu each time it opens. Misaligned check flags are reset, a select-all entry
    ''' goes first in check-box mode, and new items are padded with False so each entry has a flag.
    ''' </summary>
    Private Sub mMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles mMenu.Popup
        If _checkStates.Count <> Items.Count Then
            _checkStates = New List(Of Boolean)
        End If

        mMenu.MenuItems.Clear()

        If lsCheckboxes Then
            Dim firstItem As New MenuItem(lsAddFirstString)
            firstItem.OwnerDraw = True
            mMenu.MenuItems.Add(firstItem)
            AddHandler firstItem.Click, AddressOf MenuItem_Click
            AddHandler firstItem.MeasureItem, AddressOf MenuItem_MeasureItem
            AddHandler firstItem.DrawItem, AddressOf MenuItem_DrawItem

            _pendingCheck = True

            ' After a reset the counts differ, so _pendingCheck falls back to False here.
            If Items.Count <> _checkStates.Count Then
                _pendingCheck = False
            Else
                For i As Integer = 0 To _checkStates.Count - 1
                    If Not _checkStates(i) Then
                        _pendingCheck = False
                        Exit For
                    End If
                Next
            End If
        End If

        For i As Integer = 0 To Items.Count - 1
            If _checkStates.Count < Items.Count Then
                _checkStates.Add(False)
            End If

            Dim itemEntry As New MenuItem(getTextToDisplay(i))
            itemEntry.OwnerDraw = True
            mMenu.MenuItems.Add(itemEntry)
            AddHandler itemEntry.Click, AddressOf MenuItem_Click
            AddHandler itemEntry.MeasureItem, AddressOf MenuItem_MeasureItem
            AddHandler itemEntry.DrawItem, AddressOf MenuItem_DrawItem
        Next

        ' Must come after the entries are added and before they are measured, because
        ' MenuItem_MeasureItem returns the width computed here.
        CalculateMenuWidth()

        lsMenuShowing = True
        Me.Refresh()
    End Sub

    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim clickedItem As MenuItem = CType(sender, MenuItem)
        Dim cancel As Boolean = False

        ' Outside check-box mode the clicked text goes through the Text setter, which finds the
        ' item and raises the selection events.
        If Not lsCheckboxes Then
            Me.Text = clickedItem.Text
            Exit Sub
        End If

        Dim wasChecked As Boolean
        If clickedItem.Index <> 0 Then
            wasChecked = _checkStates(clickedItem.Index - 1)
        Else
            wasChecked = _pendingCheck
        End If

        RaiseEvent ItemChecking(Me, Not wasChecked, cancel)

        If cancel Then Exit Sub

        ' Select-all sets every flag to _pendingCheck. Under ForceAtLeastOneCheck it only ever
        ' checks all; otherwise it toggles.
        If clickedItem.Index = 0 Then
            If lsForceAtLeastOneCheck Then
                _pendingCheck = True
            Else
                _pendingCheck = Not _pendingCheck
            End If

            For i As Integer = 0 To Items.Count - 1
                _checkStates(i) = _pendingCheck
            Next
        ElseIf lsForceAtLeastOneCheck Then
            ' Under ForceAtLeastOneCheck, clicking the only checked item exits before Text and
            ' ItemCheck are touched, so one item always stays checked.
            Dim otherChecked As Boolean = False

            For i As Integer = 0 To Items.Count - 1
                If i <> clickedItem.Index - 1 Then
                    If _checkStates(i) Then
                        otherChecked = True
                        Exit For
                    End If
                End If
            Next

            If otherChecked Then
                _checkStates(clickedItem.Index - 1) = Not _checkStates(clickedItem.Index - 1)
            ElseIf Not _checkStates(clickedItem.Index - 1) Then
                _checkStates(clickedItem.Index - 1) = True
            Else
                Exit Sub
            End If
        Else
            _checkStates(clickedItem.Index - 1) = Not _checkStates(clickedItem.Index - 1)
        End If

        Dim newText As String = ""
        ' Text is rebuilt from the menu captions in order, skipping the select-all entry, and then
        ' re-parsed by the Text setter into _checkStates.
        For i As Integer = 1 To mMenu.MenuItems.Count - 1
            If _checkStates(i - 1) Then
                newText = newText & If(newText = "", "", StringTable.StringTable.GetMessageText(21468)) & mMenu.MenuItems(i).Text
            End If
        Next

        Me.Text = newText

        Dim newValue As CheckState = If(wasChecked, CheckState.Unchecked, CheckState.Checked)
        Dim currentValue As CheckState = If(wasChecked, CheckState.Checked, CheckState.Unchecked)
        Dim args As New ItemCheckEventArgs(clickedItem.Index - 1, newValue, currentValue)

        RaiseEvent ItemCheck(Me, args)

        ' Reopens the drop-down so several items can be toggled in a row.
        ShowDropDown()
    End Sub

    Private Sub MenuItem_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
        ' Exact matches on the state flags decide whether the entry counts as selected.
        Dim isSelected As Boolean = (e.State = (DrawItemState.NoAccelerator Or DrawItemState.Selected)) OrElse _
                                    (e.State = (DrawItemState.HotLight Or DrawItemState.NoAccelerator))

        Dim parentIsWhite As Boolean = (Me.Parent.BackColor = Color.White)
        ' Reads a property of the sender by name; it is drawn as the entry's text.
        Dim itemText As String = CStr(CallByName(sender, StringTable.StringTable.GetMessageText(32438), CallType.Get))
        Dim format As New StringFormat
        Dim backRect As New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        Dim textRect As New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        Dim checkImage As Image = Nothing

        If lsCheckboxes Then
            format.Alignment = StringAlignment.Near
            ' Reads another property of the sender by name to pick the check image; check-box
            ' entries get their text shifted right of the image.
            checkImage = GetCheckImage(CInt(CallByName(sender, StringTable.StringTable.GetMessageText(444310), CallType.Get)))
            Dim textLeft As Integer = e.Bounds.X + lsImageSize.Width + 12
            Dim textWidth As Integer = e.Bounds.Width - 12 - lsImageSize.Width
            textRect = New Rectangle(textLeft, e.Bounds.Y, textWidth + 1, e.Bounds.Height)
        Else
            format.Alignment = StringAlignment.Center
        End If

        format.LineAlignment = StringAlignment.Center

        ' Selected entries grow to 10 pt, which is why CalculateMenuWidth measures at that size.
        Dim fontSize As Integer = If(isSelected, 10, 8)
        Dim backColour As Color
        Dim textColour As Color

        ' The entry matching the current text is drawn like a selected one.
        If isSelected OrElse lsText = itemText Then
            backColour = modNewLookColours.ADD_BUTTON_INVERTED_TEXT
            textColour = Color.White
        ElseIf parentIsWhite Then
            backColour = Color.White
            textColour = Color.Black
        Else
            backColour = Color.White
            textColour = modNewLookColours.ADD_BUTTON_INVERTED_TEXT
        End If

        Using backBrush As New SolidBrush(backColour)
            e.Graphics.FillRectangle(backBrush, backRect)
        End Using

        If lsCheckboxes Then
            ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, checkImage, New Rectangle(e.Bounds.X + 12, e.Bounds.Y + CInt((e.Bounds.Height - lsImageSize.Height) / 2), lsImageSize.Width, lsImageSize.Height), textColour)
        End If

        Using itemFont As New Font(lsFont.FontFamily, CSng(fontSize), FontStyle.Bold), itemBrush As New SolidBrush(textColour)
            e.Graphics.DrawString(itemText, itemFont, itemBrush, textRect, format)
        End Using
        format.Dispose()

        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' Every entry gets the same precomputed width and a fixed 25 px height.
    ''' </summary>
    Private Sub MenuItem_MeasureItem(ByVal sender As Object, ByVal e As MeasureItemEventArgs)
        e.ItemWidth = lsMenuItemWidth
        e.ItemHeight = 25
    End Sub

#End Region

End Class
End Namespace
