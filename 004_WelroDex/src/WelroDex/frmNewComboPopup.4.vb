' Shows a combo box's items as check boxes in a popup, narrows them as the user types, and reports
' check changes to the parent combo. ApplyFilter uses the filter text's first letter to pick a
' group from ControlByText, then runs two threads at once: one hides every item outside that
' group, the other keeps only group items whose text starts with the whole filter text. Each
' hidden item is recorded in HiddenControls so clearing the filter can show it again. A check
' change is stored in the parent's _checkStates at the item's ControlList index, then raised
' through the parent's ICS delegate. On close, BuildReturnText joins the checked items' texts.
Imports WelroDex.NewLook.Colours
Imports System.Threading

Namespace WelroDex
  Partial Public Class frmNewComboPopup
    Inherits Form

#Region " New "

    ''' <summary>
    ''' Any exception from ClearOldControls is swallowed, so a failed clear leaves the old controls
    ''' in place.
    ''' </summary>
    Private Sub ResetControls()

      Try
        ClearOldControls()
      Catch ex As Exception
      End Try

    End Sub

#End Region


    ''' <summary>
    ''' The typed text is trimmed and upper-cased, for example " ab " becomes "AB" with the search
    ''' letter "A". Three outcomes follow: a letter with a group runs both filter passes; a letter
    ''' with no group restores hidden items and hides the list panel; empty text restores every
    ''' hidden item and shows the list.
    ''' </summary>
    Public Sub ApplyFilter()
      Dim closure As FilterClosure
      Dim context As FilterContext

      ' context is still Nothing here, so the constructor returns early and yields a fresh, empty
      ' context; the same holds for closure below.
      context = New FilterContext(context)
      context.PopupForm = Me
      ControlTools.ControlLayout.BeginUpdate(GetListPanel(Me))
      GetListPanel(Me).Visible = False
      ' Upper-casing matters because ClosureHandler compares this against each item's upper-cased
      ' text.
      context.FilterText = ToUpperText(nlTxtFilter.Text.Trim())
      GetFilterTextBox(Me).Tag = context.FilterText
      Me.Cursor = GetWaitCursor()

      If GetStringLength(context.FilterText) <> 0 Then
        closure = New FilterClosure(closure)
        closure.FilterContext = context
        closure.SearchText = closure.FilterContext.FilterText.Substring(0, 1)

        If ControlByText.ContainsKey(closure.SearchText) Then
          ' The hidden list is emptied first because both passes decide every item's visibility
          ' again and record the ones they hide.
          ClearControlList(HiddenControls)

          Dim task As Thread = New Thread(AddressOf closure.ClosureHandler)
          Dim threadfpnlList As Thread = New Thread(AddressOf closure.FilterContext.ApplyFilter2)
          task.Start()
          threadfpnlList.Start()
          ' Both joins finish before the panel is shown, so the caller waits and the list
          ' reappears only once filtered.
          task.Join()
          threadfpnlList.Join()

          SetControlVisible(fpnlList, True)
        Else
          For Each hiddenControl As Control In HiddenControls
            hiddenControl.Visible = True
          Next
          ClearControlList(HiddenControls)
          fpnlList.Visible = False
        End If
      Else
        For Each hiddenControl As Control In HiddenControls
          hiddenControl.Visible = True
        Next
        ClearControlList(HiddenControls)
        SetControlVisible(fpnlList, True)
        SetControlTag(nlTxtFilter, "")
      End If

      Me.Cursor = GetDefaultCursor()
      PrepareControl(GetListPanel(Me))

    End Sub


#Region "Control Event Handlers"
    Public Sub nchkCheckChanged(Sender As Object, e As EventArgs)
      If IsChecked(DirectCast(Sender, NewCheckBox)) Then
        ' The properties named by two string-table entries are set to the checked colours.
        CallByName(Sender, StringResources2.StringTable.GetMessageText(28080), CallType.Let, GetButtonHoverColor())
        CallByName(Sender, StringResources2.StringTable.GetMessageText(28102), CallType.Let, GetWhiteColor())
      Else
        Sender.BackColor = GetWhiteColor()
        Sender.ForeColor = BUTTON_BLUE_HOVER
      End If
      ' The state is stored before notifying, because ProcessItemCheckForCombo reads the new value
      ' back from _checkStates.
      SetmbCheck(Sender, Sender.Checked)
      Call ProcessItemCheckForCombo(Sender, EventArgs.Empty)
    End Sub

    Public Sub ProcessItemCheckForCombo(Sender As Object, e As EventArgs)
      Dim icsClass As Reflection.FieldInfo
      Dim ICS As MulticastDelegate
      Dim ItemCheckParams As ItemCheckEventArgs
      Dim indexFound As Integer
      Dim previousState As CheckState
      Dim state As CheckState

      ' Reflection finds the parent's ICS field even when it is not public; without that field no
      ' event is raised.
      icsClass = GetParentCombo(Me).GetType.GetField("ICS", Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

      If icsClass IsNot Nothing Then

        ICS = DirectCast(icsClass.GetValue(GetParentCombo(Me)), MulticastDelegate)

        ' An item's ControlList index is also its index in _checkStates and the index passed in
        ' the event args.
        indexFound = ControlList.IndexOf(Sender)

        If indexFound >= 0 Then

          Dim xValue As Boolean = GetParentCombo(Me)._checkStates(indexFound)

          If ICS IsNot Nothing Then

            For Each ItemCheckMethod As [Delegate] In ICS.GetInvocationList()
              state = If(xValue, CheckState.Checked, CheckState.Unchecked)
              ' The previous state is taken as the opposite of the new one: true gives Checked
              ' with previous Unchecked.
              previousState = If(xValue, CheckState.Unchecked, CheckState.Checked)

              ItemCheckParams = New ItemCheckEventArgs(indexFound, state, previousState)

              InvokeMethod(ItemCheckMethod.Method, GetDelegateTarget(ItemCheckMethod), New Object() {GetParentCombo(Me), ItemCheckParams})
            Next

          End If

        ElseIf Sender Is chkSelectAll Then

          ' For the select-all box, the event index is -1 rather than an item position.
          Dim blah As Boolean = IsChecked(chkSelectAll)

          If ICS IsNot Nothing Then

            For Each ItemCheckMethod As [Delegate] In ICS.GetInvocationList()
              state = If(blah, CheckState.Checked, CheckState.Unchecked)
              previousState = If(blah, CheckState.Unchecked, CheckState.Checked)

              ItemCheckParams = New ItemCheckEventArgs(-1, state, previousState)

              InvokeMethod(GetDelegateMethod(ItemCheckMethod), GetDelegateTarget(ItemCheckMethod), New Object() {mParentCombo, ItemCheckParams})
            Next

          End If

        End If

      End If

    End Sub


    ''' <summary>
    ''' Controls not found in ControlList, such as the select-all box, get IndexOf -1 and change
    ''' nothing.
    ''' </summary>
    Public Sub SetmbCheck(Foritem As Object, IsChecked As Boolean)

      Dim FI As Integer = ControlList.IndexOf(Foritem)
      If FI >= 0 Then
        GetParentCombo(Me)._checkStates(FI) = IsChecked
      End If

    End Sub

    Private Sub InitializeCheckBoxes(sender As Object, e As EventArgs)
      Dim x As NewCheckBox
      Dim ii As Integer
      Dim controlcount As Integer = ControlList.Count - 1

      For ii = 0 To controlcount
        x = DirectCast(ControlList.Item(ii), NewCheckBox)
        ' Only visible items take the sender's state, so items hidden by the filter keep theirs.
        If IsControlVisible(x) Then
          ' The handler is removed while the state is set, so items raise no event of their own; a
          ' single notification follows the loop.
          RemoveCheckedChangedHandler(x, New EventHandler(AddressOf nchkCheckChanged))
          x.Checked = sender.Checked

          If IsChecked(x) Then
            x.BackColor = GetButtonHoverColor()
            x.ForeColor = GetWhiteColor()
          Else
            SetControlForeColor(x, BUTTON_BLUE_HOVER)
            SetButtonBackColor(x, GetWhiteColor())
          End If

          SetmbCheck(x, x.Checked)
          AddCheckedChangedHandler(x, New EventHandler(AddressOf nchkCheckChanged))
        End If
      Next

      Call ProcessItemCheckForCombo(sender, EventArgs.Empty)

    End Sub

    Public Sub SSTimer(sender As Object, e As EventArgs)
      ' Disabling the timer first makes each tick apply the filter once until it is enabled again.
      GetFilterTimer(Me).Enabled = False
      ApplyFilter()
    End Sub

    Private Sub RefreshPopup(sender As Object, e As EventArgs) Handles nchkAlphaGroup.CheckedChanged
      If GetParentCombo(Me) IsNot Nothing Then
        ' The group flag is flipped before the controls are rebuilt, so LoadControls(True) sees
        ' the new value.
        _filterActive = Not _filterActive
        SetControlTag(nchkAlphaGroup, LookupItemByIndex(443480))
        Application.DoEvents()
        SetControlCursor(Me, Cursors.WaitCursor)
        LoadControls(True)
        ApplyFilter()
        If _checkedIndex >= 0 Then

          ' FindIndex gives -1 when no text matches, and ScrollToControl's lookup then fails
          ' inside its Try.
          ScrollToControl(SortedControlList.FindIndex(Function(x) x.Text = mParentCombo.GetItemText(mParentCombo.Items(_checkedIndex))))

        End If
        Me.Cursor = Cursors.Default
      End If
    End Sub

    Private Sub ScrollToControl(index As Integer)
      Dim w As Control
      Dim newLocation As Point
      ResetControlStyle(GetListPanel(Me))
      Try
        w = GetControlCollection(fpnlList)(index)
        ' Location is relative to the scrolled view and AutoScrollPosition is non-positive, so
        ' subtracting it gives the absolute position: Y 40 with scroll (0,-200) gives 240.
        newLocation = GetControlLocation(w) - New Size(fpnlList.AutoScrollPosition)
        ' The left margin is removed so the item lines up with the panel edge.
        newLocation = newLocation - New Size(GetControlMargin(w).Left, 0)
        GetListPanel(Me).AutoScrollPosition = newLocation
        w.Focus()
      Catch ex As Exception

      End Try
      PrepareControl(GetListPanel(Me))
    End Sub

    Private Sub BuildReturnText(sender As Object, e As FormClosedEventArgs)

      Dim w As String
      Dim selectedCount As Integer
      Dim zz As Integer

      HideControl(Me)
      ReturnStext = ""

      ' Texts are built only when the popup closed with OK or the parent combo shows check boxes.
      If GetDialogResult(Me) = DialogResult.OK OrElse mParentCombo.CheckBoxes Then
        If GetCheckBoxes(mParentCombo) Then
          SetDialogResult(Me, DialogResult.OK)
          selectedCount = 0
          w = ""

          For zz = 0 To GetFlagCount(GetParentCombo(Me)._checkStates) - 1
            If GetParentCombo(Me)._checkStates(zz) Then
              selectedCount = selectedCount + 1
              ' Checked texts are joined with line breaks; items 0 and 2 of "A","B","C" give "A",
              ' a break, then "C".
              w = w & If(w = "", "", vbCrLf) & CStr(GetControlText(ControlList.Item(zz)))
            End If
          Next

          ' When every flag is set, the zero-selection text is picked; when none is set, the
          ' default selection text is picked.
          If GetFlagCount(mParentCombo._checkStates) = selectedCount Then
            ReturnStext = GetParentCombo(Me)._zeroSelectionText
          ElseIf selectedCount = 0 Then
            ReturnStext = GetParentCombo(Me)._defaultSelectionText
          Else
            ReturnStext = w
          End If

          ReturnStext = w
        End If
      End If

    End Sub

#End Region

#Region " Filter "

    ''' <summary>
    ''' What one filter pass works on: the popup and the upper-cased text typed in its filter box.
    ''' </summary>
    Private NotInheritable Class FilterContext
      ''' <summary>
      ''' Each thread reads this form's shared lists through this reference.
      ''' </summary>
      Public PopupForm As frmNewComboPopup
      Public FilterText As String = ""

      ''' <summary>
      ''' Copies another context's fields; Nothing gives an empty context.
      ''' </summary>
      Public Sub New(ByVal other As FilterContext)
        If other Is Nothing Then Return
        PopupForm = other.PopupForm
        FilterText = other.FilterText
      End Sub

      ''' <summary>
      ''' Hides every item outside the group of the filter's first letter; those can never match.
      ''' </summary>
      Public Sub ApplyFilter2()
        Dim group As List(Of Control) = Nothing
        ' When the letter has no group, group stays Nothing and every item is hidden.
        PopupForm.ControlByText.TryGetValue(FilterText.Substring(0, 1), group)
        For Each c As Control In PopupForm.ControlList
          If group Is Nothing OrElse Not group.Contains(c) Then
            HideItem(PopupForm, c)
          End If
        Next
      End Sub
    End Class

    ''' <summary>
    ''' The pass over the items whose text starts with the filter's first letter.
    ''' </summary>
    Private NotInheritable Class FilterClosure
      Public FilterContext As FilterContext
      Public SearchText As String = ""

      Public Sub New(ByVal other As FilterClosure)
        If other Is Nothing Then Return
        FilterContext = other.FilterContext
        SearchText = other.SearchText
      End Sub

      ''' <summary>
      ''' Within the letter's group, an item stays shown only when its text starts with the whole
      ''' filter text, compared without case.
      ''' </summary>
      Public Sub ClosureHandler()
        Dim group As List(Of Control) = Nothing
        ' A missing group ends this pass with no change.
        If Not FilterContext.PopupForm.ControlByText.TryGetValue(SearchText, group) Then Return
        For Each c As Control In group
          If c.Text.ToUpper().StartsWith(FilterContext.FilterText) Then
            c.Visible = True
          Else
            HideItem(FilterContext.PopupForm, c)
          End If
        Next
      End Sub
    End Class

    ''' <summary>
    ''' Hides one item and records it, so clearing the filter shows it again. Both filter threads
    ''' call this, so the list is locked.
    ''' </summary>
    Private Shared Sub HideItem(ByVal form As frmNewComboPopup, ByVal c As Control)
      c.Visible = False
      ' Locking on the list keeps the two threads' adds apart, and the Contains check keeps an
      ' item from being recorded twice.
      SyncLock form.HiddenControls
        If Not form.HiddenControls.Contains(c) Then form.HiddenControls.Add(c)
      End SyncLock
    End Sub

#End Region

  End Class


End Namespace
