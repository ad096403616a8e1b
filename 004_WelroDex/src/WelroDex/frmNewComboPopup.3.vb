' The popup lists a parent combo's items as buttons, or as check boxes when the combo has
' CheckBoxes set, in a scrolling flow panel. On load it positions itself and records the parent's
' selection. LoadControls then rebuilds the item lists through LoadFromParentCombo and lays out
' SortedControlList in the panel. ControlList keeps the parent's item order, SortedControlList
' holds display order, and ControlByText groups controls by their uppercase first letter. Typing
' in the filter box either filters at once or arms a search timer.
Imports NewLook.Interface
Imports NewLook.Interface.Controls
Imports NewLook.Interface.Helper
Imports WelroDex.Helpers

Namespace WelroDex
Partial Public Class frmNewComboPopup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The panel stays hidden while it is filled, so items are not shown half laid out.
    ''' </summary>
    Private Sub OnPopupLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        Control.CheckForIllegalCrossThreadCalls = False
        fpnlList.Visible = False
        fpnlList.AutoScroll = True
        Me.DoubleBuffered = True

        ' With no parent combo there is nothing to list, so the popup closes at once.
        If Me.mParentCombo Is Nothing Then
            Close()
            Exit Sub
        End If

        PositionMe()

        If Me.mParentCombo.CheckBoxes Then
            nlbtnCancel.Visible = False
        End If

        ' ReturnIndex starts from the parent's current selection.
        ReturnIndex = mParentCombo.SelectedIndex
        LoadControls(False)

        ' Filter text that is already present is applied again after the full list has been built.
        If Me.nlTxtFilter.Text <> "" Then
            ApplyFilter()
        End If

        fpnlList.Visible = True

        Me.NewTitleBar1.Text = CStr(LookupItemByIndex(443332))
    End Sub
    ''' <summary>
    ''' Click handlers are removed before each button or check box is disposed, so no handler stays
    ''' attached to a disposed control. Controls of any other type are only dropped from the lists.
    ''' </summary>
    Public Sub ClearOldControls()
        If ControlList Is Nothing Then Exit Sub
        For i = 0 To ControlList.Count - 1
            If TypeOf ControlList(i) Is NewButton Then
                RemoveHandler CType(ControlList(i), NewButton).Click, AddressOf nbClick
                ControlList(i).Dispose()
            ElseIf TypeOf ControlList(i) Is NewCheckBox Then
                RemoveHandler CType(ControlList(i), NewCheckBox).Click, AddressOf nchkCheckChanged
                ControlList(i).Dispose()
            End If
        Next
        SortedControlList.Clear()
        ControlList.Clear()
        HiddenControls.Clear()
        ControlByText.Clear()
        fpnlList.Controls.Clear()
    End Sub
    Public Sub LoadFromParentCombo()
        Dim chkCombo As Boolean = Me.mParentCombo.CheckBoxes
        Dim util As New Utils

        ClearOldControls()
        Me.ControlList.Clear()
        Me.HiddenControls.Clear()
        Me.ControlByText.Clear()
        ' _checkedIndex ends as the index of the first selected or checked item, or stays -1 when
        ' there is none.
        Me._checkedIndex = -1

        ' The handler is removed so that setting Checked does not run InitializeCheckBoxes.
        ' LoadControls adds it back in check-box mode.
        RemoveHandler Me.chkSelectAll.CheckedChanged, AddressOf InitializeCheckBoxes
        ' Select-all starts checked, and any unchecked item clears it. It stays checked only when
        ' every item is checked or there are no items.
        Me.chkSelectAll.Checked = True

        If chkCombo Then
            Me.chkSelectAll.Text = Me.mParentCombo.SelectAllText
            Me.chkSelectAll.Visible = True
        Else
            Me.chkSelectAll.Visible = False
        End If

        Dim c As Control
        Dim item As Object
        Dim str As String
        Dim lastIndex As Integer = Me.mParentCombo.Items.Count - 1

        For i As Integer = 0 To lastIndex
            item = Me.mParentCombo.Items(i)

            If chkCombo Then
                c = New NewCheckBox
                If Me.mParentCombo._checkStates(i) Then
                    CType(c, NewCheckBox).Checked = True
                    c.BackColor = NewLook.Colours.modNewLookColours.BUTTON_BLUE_HOVER
                    c.ForeColor = Color.White
                    If Me._checkedIndex < 0 Then
                        Me._checkedIndex = i
                    End If
                Else
                    Me.chkSelectAll.Checked = False
                End If
            Else
                c = New NewButton
                If i = Me.mParentCombo.SelectedIndex Then
                    c.BackColor = NewLook.Colours.modNewLookColours.BUTTON_BLUE_HOVER
                    c.ForeColor = Color.White
                    If Me._checkedIndex < 0 Then
                        Me._checkedIndex = i
                    End If
                End If
            End If

            If Me.ControlList Is Nothing Then
                Me.ControlList = New List(Of Control)
            End If

            c.Text = Me.mParentCombo.GetItemText(item)
            ' The shared width tracks the widest text plus 10 pixels. Texts measuring 80 and 120
            ' give 130. The value is not reset here, so it can only grow.
            Me._maxTextWidth = Math.Max(Me._maxTextWidth, (util.Textwidth(Me.mParentCombo, c.Text).Width + 10))
            c.Tag = item
            Me.ControlList.Add(c)
            Me.SortedControlList.Add(c)

            ' The key is the uppercase first character, or an empty string for empty text. "apple"
            ' and "Avocado" both go under "A".
            str = If(c.Text.Length > 0, c.Text.Substring(0, 1).ToUpper(), "")
            If Not ControlByText.ContainsKey(str) Then
                ControlByText.Add(str, New List(Of Control))
            End If
            ControlByText(str).Add(c)
        Next

        Dim specialControls As New List(Of Control)

        If Me.SortedControlList.Count <= 0 Then
            Exit Sub
        End If

        ' String.CompareTo compares by culture rules, not by ordinal value.
        Me.SortedControlList.Sort(Function(x, y) x.Text.CompareTo(y.Text))

        Dim intC As Integer
        ' The loop walks backwards so that RemoveAt does not shift entries it has not yet checked.
        For intC = Me.SortedControlList.Count - 1 To 0 Step -1
            If Me.SortedControlList(intC).Text.StartsWith(Chr(172) + Chr(110)) Then
                specialControls.Add(Me.SortedControlList(intC))
                Me.SortedControlList.RemoveAt(intC)
            End If
        Next

        specialControls.Sort(Function(x, y) x.Text.CompareTo(y.Text))

        ' Items whose text starts with the fixed two-character prefix come first, sorted among
        ' themselves. The remaining items follow in sorted order.
        Me.SortedControlList.InsertRange(0, specialControls)
    End Sub

    ''' <summary>
    ''' With ChangeLayout True, the existing controls are reused and only their width and placement
    ''' are redone. With False, the controls are first rebuilt from the parent combo.
    ''' </summary>
    Public Sub LoadControls(Optional ByVal ChangeLayout As Boolean = False)
        If Me.mParentCombo Is Nothing Then
            Exit Sub
        End If

        ControlTools.ControlLayout.Configure(fpnlList)
        fpnlList.SuspendLayout()
        Me._isDirty = True

        If Not ChangeLayout Then
            LoadFromParentCombo()
        End If

        Dim util As New Utils
        Dim strOldText As String = ""
        Dim chkCombo As Boolean = Me.mParentCombo.CheckBoxes

        fpnlList.WrapContents = True
        fpnlList.Controls.Clear()

        Dim c As Control

        If ChangeLayout Then
            For Each c In Me.ControlList
                Me._maxTextWidth = Math.Max(Me._maxTextWidth, (util.Textwidth(Me.mParentCombo, c.Text).Width + 10))
            Next
        End If

        ControlTools.ControlLayout.Configure(fpnlList)

        ' The handler stays detached while the panel is filled and is added back after the loop
        ' only in check-box mode.
        RemoveHandler Me.chkSelectAll.CheckedChanged, AddressOf InitializeCheckBoxes

        Dim intC As Integer
        Dim intLast As Integer = SortedControlList.Count - 1
        For intC = 0 To intLast
            c = Me.SortedControlList(intC)
            c.Width = Me._maxTextWidth

            If TypeOf c Is NewButton Then
                ' Removing the handler before adding it keeps repeated layouts from attaching it
                ' twice, which would raise two handler calls per click.
                RemoveHandler CType(c, NewButton).Click, AddressOf nbClick
                AddHandler CType(c, NewButton).Click, AddressOf nbClick
            Else
                RemoveHandler CType(c, NewCheckBox).Click, AddressOf nchkCheckChanged
                AddHandler CType(c, NewCheckBox).Click, AddressOf nchkCheckChanged
            End If

            fpnlList.SetFlowBreak(Me.SortedControlList(intC), False)

            ' While a filter is active, the previous control gets a flow break whenever the first
            ' letter changes, so each letter group starts a new row. "Bean" following "Apple" puts
            ' a break after "Apple".
            If Me._filterActive Then
                If strOldText <> "" Then
                    If strOldText.ToUpper().Substring(0, 1) <> c.Text.ToUpper().Substring(0, 1) Then
                        fpnlList.SetFlowBreak(Me.SortedControlList(intC - 1), True)
                    End If
                End If
            End If

            fpnlList.Controls.Add(c)

            strOldText = c.Text
        Next

        If chkCombo Then
            AddHandler Me.chkSelectAll.CheckedChanged, AddressOf InitializeCheckBoxes
        End If

        ' The list scrolls to the first sorted control whose text matches the item at
        ' _checkedIndex. If two items share that text, the first one in display order wins.
        If Me._checkedIndex >= 0 Then
            Dim intLastButN As Integer = SortedControlList.Count - 1
            Dim intButN As Integer

            For intButN = 0 To intLastButN
                If SortedControlList(intButN).Text = mParentCombo.GetItemText(mParentCombo.Items(Me._checkedIndex)) Then
                    ScrollToControl(intButN)
                    Exit For
                End If
            Next intButN
        End If

        Me._isDirty = False

        fpnlList.ResumeLayout()
        fpnlList.CreateControl()
    End Sub

    Private Sub OnCancelClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nlbtnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OnOkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub OnFilterTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The handler is detached while filtering runs, so any text change made during ApplyFilter
        ' cannot re-enter this method.
        RemoveHandler Me.nlTxtFilter.TextChanged, AddressOf OnFilterTextChanged

        ' "ab" with an empty Tag only enables the timer. "abc" stops the timer and filters at
        ' once.
        If Me.nlTxtFilter.Text.Length >= 3 OrElse Not String.IsNullOrEmpty(CStr(Me.nlTxtFilter.Tag)) Then
            GetSearchTimer().Enabled = False
            ApplyFilter()
            ' After filtering, the view returns to the selected item if it is still in the sorted
            ' list.
            If Me._checkedIndex >= 0 Then
                Dim checkedText As String = mParentCombo.GetItemText(mParentCombo.Items(Me._checkedIndex))
                Dim sortedPos As Integer = SortedControlList.FindIndex(Function(x) x.Text = checkedText)
                If sortedPos >= 0 Then
                    ScrollToControl(sortedPos)
                End If
            End If
        Else
            GetSearchTimer().Enabled = True
        End If

        ' The handler is attached again so the next keystroke is handled.
        AddHandler Me.nlTxtFilter.TextChanged, AddressOf OnFilterTextChanged
    End Sub

End Class
End Namespace
