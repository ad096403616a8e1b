' Implements the checked-list selection side of the control: checking or unchecking items,
' expanding and collapsing the drop-down area, and keeping a list of selected items in step with
' the checked list. A user check goes from ItemCheck to SetSelItems, which updates _checkedItems,
' the toggle-all box and the count display, and then to setTextDisplay, which rebuilds the summary
' text and tooltip. ResizeMe works out the height from _isExpanded, so Expand and Collapse set
' that flag before calling it. _hasPendingChange is set by ItemCheck and cleared by both Expand
' and Collapse.
Namespace WelroDex
Partial Public Class ucChkcombo
  Inherits System.Windows.Forms.UserControl

#Region "Private Variables"

#End Region

#Region "Standard Calls"
  Public Sub CheckAllItems()
    ' _isBulkUpdating stays set for the whole loop and is cleared just before the single
    ' AnnounceSelChange call at the end.
    _isBulkUpdating = True
    DoHandler(False)
    _chkToggleAll.Checked = True
    DoHandler(True)
    ' On an empty list this is -1, so the loop body never runs.
    Dim cnt As Integer = _ChkListBox.Items.Count() - 1

    Dim i As Integer = 0
    While i <= cnt
      _ChkListBox.SetItemChecked(i, True)
      i += 1
    End While
    _isBulkUpdating = False
    AnnounceSelChange()
  End Sub

  Public Sub UnCheckAllItems()
    _isBulkUpdating = True
    DoHandler(False)
    _chkToggleAll.Checked = False
    DoHandler(True)
    Dim utc As Integer = _ChkListBox.Items.Count - 1
    Dim i As Integer = 0
    While i <= utc
      _ChkListBox.SetItemChecked(i, False)
      i += 1
    End While
    _isBulkUpdating = False
    AnnounceSelChange()
  End Sub

  Public Sub ResizeMe()
    Dim NewHeight As Integer
    Dim newwidth As Integer
    newwidth = 0
    ' The collapsed height is only the combo panel plus the vertical padding.
    NewHeight = _pnlCombo.Height + Me.Padding.Top + Me.Padding.Bottom

    If _isExpanded Then
      If _dataSource IsNot Nothing Then PopOutOfParent()
      ' With 20 items, _InitialDropDownItemsCount of 8 and a font height of 15, this gives
      ' (8+1)*15 = 135, then 141.75, which CInt rounds to 142.
      newwidth = (Math.Min(Me.cb.Items.Count, _InitialDropDownItemsCount) + 1) * Me.cb.Font.Height
      newwidth = CInt(newwidth * 1.05)
      NewHeight += newwidth

      If _showSelectAll Then NewHeight += _chkToggleAll.Height
      BottomPanel.Visible = _allowResizing
      If _allowResizing Then NewHeight += BottomPanel.Height
      NewHeight += 5
    Else
      If _dropDownOwner IsNot Nothing Then PopBackIntoParent()
      BottomPanel.Visible = False
    End If

    If _isExpanded Then
      ' If the expanded control would extend past the bottom of the parent form, it moves up so
      ' the list opens above the combo panel. The combo panel is docked to the bottom, and
      ' _keepOpen records that the layout was flipped.
      If NewHeight + Me.Top > Me.ParentForm.Height Then
        _keepOpen = True
        Me.Top = Me.Top - NewHeight
        Me.Top = Me.Top + _pnlCombo.Height
        BottomPanel.Visible = False
        _pnlCombo.Dock = DockStyle.Bottom
      End If
    ElseIf _keepOpen Then
      _keepOpen = False
      BottomPanel.Visible = _allowResizing
      _pnlCombo.Dock = DockStyle.Top
    End If

    Me.Height = NewHeight
    Me.Refresh()
  End Sub

  Public Sub Collapse()
    PopBackIntoParent()
    _isLayoutLocked = False
    ' This must be cleared before ResizeMe so that ResizeMe takes the collapsed branch.
    _isExpanded = False
    AnnounceCollapseChanged()
    ResizeMe()
    _hasPendingChange = False
  End Sub

  Public Sub Expand()
    PopOutOfParent()
    Me.BringToFront()
    ' Any exception from Select is swallowed, so the control still expands.
    Try
      Me.cb.Select()
    Catch ex As Exception
    End Try
    _hasPendingChange = False
    _isExpanded = True
    ResizeMe()
    AnnounceCollapseChanged()
  End Sub
#End Region

#Region "List Setting"
  Public Sub SetSelItems()
    ' The list is rebuilt in cb.Items order. Each SetSelItems call here leaves SuppressEvent
    ' False, so AnnounceSelChange is raised once per checked item.
    _checkedItems.Clear()
    Dim index As Integer

    For index = 0 To Me.cb.Items.Count - 1
      Dim i As Object = Me.cb.Items(index)
      If _ChkListBox.CheckedItems.Contains(i) Then SetSelItems(i, index, True)
    Next
    setTextDisplay()
  End Sub

  Public Sub SelectAll()
    Dim utc As Integer = _ChkListBox.Items.Count() - 1
    For i = 0 To utc
      _ChkListBox.SetItemChecked(i, True)
    Next

    SetSelItems()
  End Sub

#End Region

#Region "Set SelItems"
  Public Sub SetSelItems(ByVal ThisObject As Object, ByVal index As Integer, ByVal Add As Boolean, Optional ByVal SuppressEvent As Boolean = False)
    If Add Then
      ' Adding an item that is already present does nothing, and so does removing an item that is
      ' absent.
      If Not _checkedItems.Contains(ThisObject) Then
        _checkedItems.Add(ThisObject)
      End If

      GoTo GoOn
    End If
    If _checkedItems.Contains(ThisObject) Then
      _checkedItems.Remove(ThisObject)
    End If
GoOn:

    If _autoSize AndAlso Me.DisplayMember = "" Then _checkedItems.Sort()
    DoHandler(False)
    ' The toggle-all box is checked only when every item is selected; an empty list with no
    ' selections also gives 0 = 0, so it is checked.
    _chkToggleAll.Checked = (_checkedItems.Count = Me._ChkListBox.Items.Count())
    DoHandler(True)
    If (SuppressEvent = False) Then
      AnnounceSelChange()
    End If

    ShowCnt(_checkedItems.Count, _ChkListBox.Items.Count)
  End Sub
#End Region

#Region "Set textDisplay"
  Public Sub setTextDisplay()
    _txtSelitemsDisplay.Text = ""
    Dim cnt As Integer = SelectedItems.Count - 1
    Dim s As String
    Dim j As Integer

    For j = 0 To cnt
      ' Items are joined with ", " except after the last one, for example "A, B, C".
      _txtSelitemsDisplay.Text += CStr(SelectedItems(j).ToString & If(j < SelectedItems.Count - 1, ", ", ""))
    Next

    ' With no selections, the final line replaces this text with _EmptylistText.
    If _txtSelitemsDisplay.Text = "" Then _txtSelitemsDisplay.Text = _displayText

    s = ""
    HintToolTip.ToolTipTitle = ""
    If SelectedItems.Count > 0 Then
      s = ""
      Dim n As Integer = 0
      ' Resource string 4824 follows every second item. Resource string 12144 follows the other
      ' items except the last one.
      For k As Integer = 0 To SelectedItems.Count - 1
        s = CStr(s & SelectedItems(k))
        n += 1
        If n Mod 2 = 0 Then
          s = CStr(s & GetResourceString(4824))
        ElseIf k >= 0 And k < SelectedItems.Count - 1 Then
          s = CStr(s & GetResourceString(12144))
        End If
      Next
      HintToolTip.ToolTipTitle = StringResources2.StringTable.GetMessageText(305362)
    End If

    HintToolTip.SetToolTip(_txtSelitemsDisplay, s)

    If SelectedItems.Count = 0 Then _txtSelitemsDisplay.Text = _EmptylistText
  End Sub
#End Region

#Region "Events Item Check"

  Public Sub ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
    _txtSelitemsDisplay.Text = ""

    ' e.NewValue is the state being applied, so the item's new state is passed on directly.
    Select Case e.NewValue = CheckState.Checked
      Case True
        SetSelItems((_ChkListBox.Items(e.Index)), e.Index, True, False)
      Case Else
        SetSelItems(_ChkListBox.Items(e.Index), e.Index, False, False)
    End Select

    setTextDisplay()

    ' Both Expand and Collapse reset this flag.
    _hasPendingChange = True
  End Sub

#End Region


End Class
End Namespace
