' A WinForms user control that pairs a CheckedListBox (_ChkListBox, also exposed as cb) with a
' collapsible panel, so it can act as a multi-select dropdown. Its properties pass list settings
' and data binding through to the inner list, and they read back the checked items held in
' _checkedItems. Edits made through Add, SetItemChecked, Clear, Remove and RemoveAt feed
' AnnounceSelChange, which raises SelectedIndexChanged and then refreshes the display text.
' AnnounceCollapseChanged reports expand and collapse with the same event-argument shape.
Namespace WelroDex
Partial Public Class ucChkcombo
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Backing fields for the public option properties below; the other state (_checkedItems,
    ''' _isExpanded, _hasPendingChange and so on) is declared in another part of this partial class.
    ''' </summary>
    Dim _showSelectAllValue As Boolean
    Dim _allowResizingValue As Boolean
    Dim _collapsedHeightValue As Integer
    Dim _checkOnClickValue As Boolean

    Public Property BorderStyle As BorderStyle
        Get
            ' At design time the getter reports no border, while the control itself still keeps
            ' MyBase.BorderStyle.
            If IsInDesigner Then
                Return BorderStyle.None
            Else
                Return MyBase.BorderStyle
            End If
        End Get
        Set(ByVal value As BorderStyle)
            If Not IsInDesigner Then
                If _borderStyle <> BorderStyle.None Then
                    MyBase.BorderStyle = _borderStyle
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores the style in _borderStyle and applies it to the base control at once, including at
    ''' design time.
    ''' </summary>
    Public Property _ForceBorderStyle As BorderStyle
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As BorderStyle)
            _borderStyle = value
            MyBase.BorderStyle = value
        End Set
    End Property

    Public Property _CheckOnClick As Boolean
        Get
            Return _checkOnClickValue
        End Get
        Set(ByVal value As Boolean)

            _checkOnClickValue = value
            _ChkListBox.CheckOnClick = False

        End Set
    End Property

    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
        ' In design mode the height is pinned to 25 pixels, whatever height is requested. At run
        ' time the requested bounds pass through unchanged.
        If Me.DesignMode Then
            MyBase.SetBoundsCore(x, y, width, 25, specified)
        Else
            MyBase.SetBoundsCore(x, y, width, height, specified)
        End If
    End Sub

    Public Shadows Property Padding As Padding
        Get
            Return _contentPadding
        End Get
        Set(ByVal value As Padding)
            MyBase.Padding = _contentPadding
        End Set
    End Property

    Public Property _CollapsedHeight As Integer
        Get
            Return _collapsedHeightValue
        End Get
        Set(ByVal value As Integer)
            _collapsedHeightValue = value
            ' Resizes the combo panel right away, so the new height shows without waiting for a
            ' relayout.
            _pnlCombo.Height = value
        End Set
    End Property

    Public Property _EmptylistText As String
        Get
            Return _displayText
        End Get
        Set(ByVal value As String)
            _displayText = value
        End Set
    End Property

    Public ReadOnly Property SelectedValues As List(Of Object)
        Get
            Dim lOb As New List(Of Object)

            ' Only when both members are set is each checked item indexed by member name through
            ' late binding, for example a DataRowView column. Otherwise the caller gets the
            ' _checkedItems list itself, so changes to the returned list change the control's
            ' state.
            If DisplayMember <> "" AndAlso ValueMember <> "" Then
                For i As Integer = 0 To _checkedItems.Count - 1

                    lOb.Add(_checkedItems(i)(ValueMember))

                Next

                Return lOb
            Else
                Return _checkedItems
            End If
        End Get
    End Property

    Public ReadOnly Property SelectedItems As List(Of Object)
        Get
            Dim lOb As New List(Of Object)

            ' Same rule as SelectedValues, but each checked item is read through DisplayMember
            ' instead of ValueMember.
            If DisplayMember <> "" AndAlso ValueMember <> "" Then
                For i As Integer = 0 To _checkedItems.Count - 1

                    lOb.Add(_checkedItems(i)(DisplayMember))

                Next

                Return lOb
            Else
                Return _checkedItems
            End If
        End Get
    End Property

    Public ReadOnly Property IndexOfSelectedItems As List(Of Integer)
        Get
            Dim fSelInds As New List(Of Integer)
            Dim SelectedIndex As Integer
            Dim oObj As Object
            For i As Integer = 0 To _checkedItems.Count - 1
                oObj = _checkedItems(i)
                ' Maps each checked object back to its position in Items and drops objects that
                ' are no longer in the list (IndexOf gives -1). With Items A,B,C,D and checked B,D
                ' the result is [1,3].
                SelectedIndex = _ChkListBox.Items.IndexOf(oObj)
                If SelectedIndex >= 0 Then
                    fSelInds.Add(SelectedIndex)
                End If
            Next
            Return fSelInds
        End Get
    End Property

    Public Property _AllowResizing() As Boolean
        Get
            Return _allowResizingValue
        End Get
        Set(ByVal value As Boolean)
            _allowResizingValue = value

        End Set
    End Property

    Public Property _ShowSelectAll() As Boolean
        Get
            Return _showSelectAllValue
        End Get
        Set(ByVal value As Boolean)

            _showSelectAllValue = value
            _chkToggleAll.Visible = value

        End Set
    End Property

    Public Property _MimicDropDownSingleSelect() As Boolean
        Get
            Return _isDropped
        End Get
        Set(ByVal value As Boolean)

            _isDropped = value

        End Set
    End Property

    Public Property _InitialDropDownItemsCount As Integer
        Get
            Return _initialDropDownItems
        End Get
        Set(ByVal value As Integer)
            ' Values below 10 are raised to 10: setting 4 stores 10, while setting 15 stores 15.
            If value < 10 Then
                _initialDropDownItems = 10
            Else : _initialDropDownItems = value
            End If
        End Set
    End Property

    Public ReadOnly Property _SelectedItems As ListBox.SelectedObjectCollection
        Get
            ' This is the list box's highlight selection, not its checked items, so it can differ
            ' from SelectedItems.
            Return Me.cb.SelectedItems
        End Get
    End Property

    Public Property _SelectedItem As Object
        Get
            Dim ocb As CheckedListBox
            ocb = Me.cb
            Return ocb.SelectedItem
        End Get
        Set(ByVal value As Object)
            Dim ocb As CheckedListBox
            ocb = Me.cb
            ocb.SelectedItem = value
        End Set
    End Property

    Public Property _SelectedIndex As Integer
        Get
            Return _ChkListBox.SelectedIndex

        End Get
        Set(ByVal value As Integer)
            _ChkListBox.SelectedIndex = value
        End Set
    End Property

    Public ReadOnly Property _Items As CheckedListBox.ObjectCollection
        Get

            Return _ChkListBox.Items
        End Get
    End Property

    Public Property cb As CheckedListBox
        Get
            Return CType(Me._ChkListBox, CheckedListBox)
        End Get
        Set(ByVal value As CheckedListBox)
            Me._ChkListBox = value
        End Set
    End Property

    Public Shadows Property DataSource As Object
        Get
            Return cb.DataSource
        End Get
        Set(ByVal value As Object)
            cb.DataSource = value
        End Set
    End Property

    Public Shadows Property DisplayMember As String
        Get
            Return Me.cb.DisplayMember
        End Get
        Set(ByVal value As String)
            cb.DisplayMember = value
        End Set
    End Property


    Public Shadows Property ValueMember As String
        Get
            Return _ChkListBox.ValueMember
        End Get
        Set(ByVal value As String)
            _ChkListBox.ValueMember = value
        End Set
    End Property
    Protected Shared ReadOnly Property IsInDesigner() As Boolean
        Get
            ' Treats a missing entry assembly as the sign that the control is hosted by the
            ' designer rather than by a running application.
            Return System.Reflection.Assembly.GetEntryAssembly() Is Nothing
        End Get
    End Property

    Public Property _DelaySelectedIndexChangeUntilCollapse As Boolean
        Get
            Return _delaySelectedIndexChange
        End Get
        Set(ByVal value As Boolean)
            _delaySelectedIndexChange = value

        End Set
    End Property

    Public Sub AnnounceCollapseChanged()

        Dim eaSelChange As SelChangedEventArgs

        ' Nothing is raised while _isFocused is set. The general ExpandedOrCollapsed event is
        ' raised first, then the specific Expanded or Collapsed event, chosen by _isExpanded.
        If _isFocused Then
            Exit Sub
        End If

        eaSelChange = New SelChangedEventArgs

        eaSelChange.IsExpanded = _isExpanded
        eaSelChange.InfoChanged = _hasPendingChange

        eaSelChange.IndexOfSelectedItems = IndexOfSelectedItems
        eaSelChange.SelectedItems = _checkedItems
        eaSelChange.WhichIndex = _SelectedIndex

        RaiseEvent ExpandedOrCollapsed(Me, eaSelChange)

        If _isExpanded Then
            RaiseEvent Expanded(Me, eaSelChange)
        Else
            RaiseEvent Collapsed(Me, eaSelChange)
        End If
    End Sub
    Public Sub AnnounceSelChange()

        Dim eaSelChange As SelChangedEventArgs

        ' Returns early during bulk edits and while focused, so setTextDisplay is also skipped in
        ' those cases.
        If _isBulkUpdating Then
            Exit Sub
        End If

        If _isFocused Then
            Exit Sub
        End If

        ' Both branches build the same arguments and raise the same event. They differ only in
        ' InfoChanged, which is true only when a change is pending.
        If _hasPendingChange Then

            eaSelChange = New SelChangedEventArgs

            eaSelChange.IsExpanded = _isExpanded
            eaSelChange.InfoChanged = _hasPendingChange

            eaSelChange.IndexOfSelectedItems = IndexOfSelectedItems
            eaSelChange.SelectedItems = _checkedItems
            eaSelChange.WhichIndex = _SelectedIndex

            RaiseEvent SelectedIndexChanged(Me, eaSelChange)

        Else

            eaSelChange = New SelChangedEventArgs

            eaSelChange.IsExpanded = _isExpanded
            eaSelChange.InfoChanged = False

            eaSelChange.IndexOfSelectedItems = IndexOfSelectedItems
            eaSelChange.SelectedItems = _checkedItems
            eaSelChange.WhichIndex = _SelectedIndex

            RaiseEvent SelectedIndexChanged(Me, eaSelChange)

        End If

        setTextDisplay()

    End Sub

    Public Function Add(ByVal Item As Object, ByVal IsChecked As Boolean) As Integer
        Return Me.cb.Items.Add(Item, IsChecked)

    End Function

    Public Sub SetItemChecked(ByVal Index As Integer, ByVal Checked As Boolean)

        Me.cb.SetItemChecked(Index, Checked)

        ' Resetting to -1 first means the next assignment is a real index change, even when Index
        ' was already selected.
        _ChkListBox.SelectedIndex = -1

        Me.cb.SelectedIndex = Index

        ' SetSelItems runs before the announcement, because the event arguments read _checkedItems
        ' and IndexOfSelectedItems.
        SetSelItems()

        ' When delayed announcing is on, no event is raised here; the change is left for later
        ' announcing.
        If _delaySelectedIndexChange = False Then

            AnnounceSelChange()

        End If

    End Sub

    Public Sub SetItemChecked(ByVal Name As String, ByVal Checked As Boolean)
        ' get index of item in the checkedlistbox

        Dim i As Integer

        For i = 0 To Me.cb.Items.Count - 1

            ' Matches on each item's ToString without regard to case, and only the first match is
            ' changed. If no item matches, nothing happens and no event is raised.
            If Me.cb.Items.Item(i).ToString.ToUpper = Name.ToString.ToUpper Then

                SetItemChecked(i, Checked)
                Exit Sub

            End If
        Next i

        Return

    End Sub


    Public Sub Clear()
        ' uncheck all items, set list to empty

        _isBulkUpdating = True

        _ChkListBox.Items.Clear()

        SetSelItems()

        _hasPendingChange = True

        _isBulkUpdating = False

        AnnounceSelChange()

    End Sub

    Public Sub Remove(ByVal Item As Object)

        ' Same bulk pattern as Clear: remove the item, resynchronise, mark the change as pending,
        ' then announce once.
        _isBulkUpdating = True

        CType(Me.cb.Items, ListBox.ObjectCollection).Remove(Item)

        SetSelItems()

        _hasPendingChange = True

        _isBulkUpdating = False

        AnnounceSelChange()

    End Sub

    Public Sub RemoveAt(ByVal Index As Integer)

        ' Same bulk pattern, by position. An Index outside the list makes RemoveAt throw before
        ' the flag is cleared.
        _isBulkUpdating = True

        CType(Me.cb.Items, ListBox.ObjectCollection).RemoveAt(Index)

        SetSelItems()

        _hasPendingChange = True

        _isBulkUpdating = False

        AnnounceSelChange()

    End Sub

End Class
End Namespace
