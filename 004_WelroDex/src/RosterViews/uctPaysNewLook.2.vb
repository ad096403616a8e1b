' Drives the department picker and day strip of the pays roster view. LoadDepartments fills
' cboDepartments with the departments the logged-in user may see and restores the last saved
' choice. When one was saved, it also calls RefreshDepartmentFilter to rebuild msDepartmentFilter
' and the labels. User changes arrive through OnDepartmentItemCheck for the multi-select combo or
' OnDepartmentSelectionChanged for the single-select one. Both paths end in
' SaveDepartmentSelection, which stores the choice in the local options and passes
' msDepartmentFilter to SetDepartmentFilter, and the MultiDepts setting decides which path is
' live.
Imports WelroDex

Namespace RosterViews
Partial Friend Class uctPaysNewLook
    Inherits uctPays

    ''' <summary>
    ''' Clears and refills the combo on every call, so rerunning it adds no duplicates; departments
    ''' found in LastSelectedDepartments are added already checked.
    ''' </summary>
    Private Sub LoadDepartments()
        Dim intCtr As Int32
        Dim intMax As Int32
        Dim strDepartment As String

        'first clear the list
        cboDepartments.Items.Clear()

        'add departments
        intMax = _comodFiles.GarviDex.Departments.Count - 1
        ' A department is listed when any one condition holds: restriction is off, the user is a
        ' system engineer, the user's accessible list is empty or contains it, or the default site
        ' is not the main site. For example, a restricted user with access to {A} at the main site
        ' sees only A.
        For intCtr = 0 To intMax
            strDepartment = _comodFiles.GarviDex.Departments(intCtr).Name
            'add department if access is not restricted or the user may see it
            If Not GetRestrictDepartments(_comodFiles.Access) _
            OrElse GetIsSystemEngineer(_comodFiles.Access) _
            OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 _
            OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(strDepartment) _
            OrElse App.RosterHelpers.DefaultSiteName <> _comodFiles.Access.MainSiteName Then
                AddComboItem(cboDepartments, strDepartment, _comodFiles.LocOpts.Roster.LastSelectedDepartments.Contains(strDepartment))
            End If
        Next

        'single-select combo gets a leading item
        If cboDepartments.Items.Count > 0 AndAlso Not _comodFiles.GlobalSettings.Roster.MultiDepts Then
            ' Only the single-select combo gets the leading message item at index 0, and only when
            ' a department was added, so an empty combo stays empty and is hidden below.
            InsertComboItem(cboDepartments, 0, StringTable.StringTable.GetMessageText(211430), True)
        End If

        'hide the combo if there are no departments
        If cboDepartments.Items.Count <= 0 Then
            cboDepartments.Visible = False
            ' Leaving here skips restoring the selection and the refresh, so msDepartmentFilter
            ' keeps its previous contents.
            Exit Sub
        End If

        If Not _comodFiles.GlobalSettings.Roster.MultiDepts Then
            ' A saved choice is restored only when exactly one department was remembered. Zero or
            ' several saved departments fall back to index 0, the leading item.
            If _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count = 1 Then
                'select last selected department
                cboDepartments.SelectedItem = _comodFiles.LocOpts.Roster.LastSelectedDepartments(0)
            Else
                'set selected item to first department
                cboDepartments.SelectedIndex = 0
            End If
        End If

        If _comodFiles.LocOpts.Roster.LastSelectedDepartments IsNot Nothing Then
            ' The filter is refreshed only when a selection was saved before; otherwise it is left
            ' as it was.
            If _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count > 0 _
            OrElse _comodFiles.LocOpts.Roster.AllDepartmentsSelected Then
                RefreshDepartmentFilter()
            End If
        End If

    End Sub

    Private Sub SendAndRelease(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The overlay covers the parent form while ExtSend runs, and Using disposes it even if
        ' ExtSend throws.
        Using oWait As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
            ExtSend(False)
        End Using

    End Sub

    Public Overrides Function GetCurrentDayIndex() As System.Int32
        Return scrDays.SelectedIndex
    End Function

    Public Overrides Function NewLookDayStrip() As ClientControls.ButtonListPanel
        Return scrDays
    End Function

    Private Sub ActivateTab()
        ' Calls the tab-selecting handler directly with a new TabPage and index -1, so its logic
        ' runs without a real tab change, then updates the labels and repaints.
        tbcPays_Selecting(Me, New TabControlCancelEventArgs(New TabPage, -1, False, TabControlAction.Selected))
        UpdateHoursLabels()
        Me.Refresh()
    End Sub

    Private Sub RefreshDepartmentFilter()
        Dim i As Int32
        Dim intThisCount As Int32
        Dim intMax As Int32

        'set departments filter
        If cboDepartments.SelectedItem = StringTable.StringTable.GetMessageText(211430) Then
            ' The leading item stands for no single department, so the filter starts empty. It is
            ' filled with the user's accessible departments only when not all are accessible and
            ' IsSystemCheckPassed is true, and Contains keeps out duplicates.
            msDepartmentFilter = New List(Of String)
            If Not _comodFiles.Access.AllDepartmentsAccessible() AndAlso IsSystemCheckPassed() Then
                'populate filter array with the user's departments
                intMax = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                For i = 0 To intMax
                    If Not msDepartmentFilter.Contains(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i)) Then
                        msDepartmentFilter.Add(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i))
                    End If
                Next
            End If
        ElseIf _comodFiles.GlobalSettings.Roster.MultiDepts Then
            'if combos is multi-select
            'populate filter array from checked departments
            msDepartmentFilter.Clear()
            ' Multi-select copies the checked items in the combo's order.
            intThisCount = cboDepartments.CheckedItems.Count - 1
            For i = 0 To intThisCount
                msDepartmentFilter.Add(cboDepartments.CheckedItems(i))
            Next
        ElseIf cboDepartments.SelectedItem IsNot Nothing Then
            'if combos is single-select
            'populate filter array
            msDepartmentFilter(0) = CStr(cboDepartments.SelectedItem)
        End If

        ' The hours labels are updated only after the filter is rebuilt, so they use the new
        ' filter.
        UpdateHoursLabels()

        'new look
        If DirectCast(GetRosterByStaffCheck(Me), CheckBox).Checked Then
            ' The day strip's text depends on whether the roster-by-staff check box is ticked.
            ApplyPawsText(scrDays, StringTable.StringTable.GetMessageText(996858))
        Else
            scrDays.SetSearchText(StringTable.StringTable.GetMessageText(32112))
        End If

        If DirectCast(GetRosterByStaffCheck(Me), CheckBox).Checked Then
            ApplyPawsText(scrDays, StringTable.StringTable.GetMessageText(996858))
        Else
            scrDays.SetSearchText(StringTable.StringTable.GetMessageText(32112))
        End If

    End Sub

    ''' <summary>
    ''' Keeps msDepartmentFilter in step with checking and unchecking in the multi-select combo. It
    ''' reads the changing item's state from e.NewValue, then saves.
    ''' </summary>
    Private Sub OnDepartmentItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        Dim intLoop As Int32
        Dim intThisCount As Int32
        Dim intMax As Int32

        'if current departments collection list doesnt exist set it
        If msDepartmentFilter Is Nothing Then
            msDepartmentFilter = New List(Of String)
        End If

        'clear existing departments collection list if nothing is checked
        If cboDepartments.CheckedItems.Count = 0 Then
            msDepartmentFilter.Clear()
        End If

        ' An index of -1 names no single item, so the whole filter is rebuilt from the currently
        ' checked items.
        If e.Index = -1 Then
            'set departments filter list to be the same as the combos checked list
            msDepartmentFilter = New List(Of String)
            intThisCount = cboDepartments.CheckedItems.Count - 1
            For intLoop = 0 To intThisCount
                msDepartmentFilter.Add(cboDepartments.CheckedItems(intLoop))
            Next
        Else
            If e.NewValue = CheckState.Checked Then
                'add department that is checked
                If Not msDepartmentFilter.Contains(CStr(cboDepartments.Items(e.Index))) Then
                    msDepartmentFilter.Add(CStr(cboDepartments.Items(e.Index)))
                End If
            Else
                'remove department that is unchecked
                For intLoop = msDepartmentFilter.Count - 1 To 0 Step -1
                    ' Walks backwards so that RemoveAt does not shift entries not yet visited;
                    ' every copy of the unchecked name is removed.
                    If cboDepartments.Items(e.Index) = msDepartmentFilter(intLoop) Then
                        msDepartmentFilter.RemoveAt(intLoop)
                    End If
                Next
            End If

            'if nothing is left, use all of the user's departments
            If msDepartmentFilter.Count = 0 _
            AndAlso Not CheckAllDepartmentsAccessible(_comodFiles.Access) _
            AndAlso App.RosterHelpers.HasAccessibleDepartment() Then
                ' An empty filter falls back to all of the user's departments when the user is
                ' restricted and has at least one. For example, with access to {A, B}, unchecking
                ' the only checked item leaves a filter of A and B.
                intMax = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                For intLoop = 0 To intMax
                    If Not msDepartmentFilter.Contains(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(intLoop)) Then
                        msDepartmentFilter.Add(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(intLoop))
                    End If
                Next
            End If
        End If

        SaveDepartmentSelection()

    End Sub

    Private Sub SaveDepartmentSelection()
        Dim intCtr As Int32
        Dim intMax As Int32

        ' Sorting with CompareComboItems first gives the stored list and the filter one order.
        msDepartmentFilter.Sort(AddressOf CompareComboItems)

        'read local options
        _comodSerialise.ReadLocOpts(Me.ParentForm, "", "")

        ' Local options are re-read just above, so this change lands on freshly read settings. All
        ' departments count as selected when the counts match, e.g. 5 names in the filter with 5
        ' departments gives True.
        _comodFiles.LocOpts.Roster.AllDepartmentsSelected = (msDepartmentFilter.Count = _comodFiles.GarviDex.Departments.Count)

        If _comodFiles.LocOpts.Roster.AllDepartmentsSelected OrElse msDepartmentFilter.Count = 0 Then
            ' Both all and none are stored as an empty list. At the main site, a restricted user
            ' instead gets their accessible departments written into both the saved list and the
            ' filter.
            _comodFiles.LocOpts.Roster.LastSelectedDepartments = New List(Of String)

            If Not _comodFiles.Access.AllDepartmentsAccessible() _
            AndAlso App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName Then
                intMax = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                For intCtr = 0 To intMax
                    'remember all accessible departments
                    If Not _comodFiles.LocOpts.Roster.LastSelectedDepartments.Contains(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(intCtr)) Then
                        _comodFiles.LocOpts.Roster.LastSelectedDepartments.Add(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(intCtr))
                    End If
                    If Not msDepartmentFilter.Contains(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(intCtr)) Then
                        msDepartmentFilter.Add(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(intCtr))
                    End If
                Next
            End If
        Else
            'remember selected departments
            _comodFiles.LocOpts.Roster.LastSelectedDepartments = msDepartmentFilter
        End If

        ' After the Else branch, the saved list and msDepartmentFilter are the same List object,
        ' so later edits to the filter also change the saved list. The form location is saved and
        ' the filter is applied only after the options are set.
        SaveFormLocation(Me.ParentForm)
        SetDepartmentFilter(msDepartmentFilter)

    End Sub

    Private Sub OnDepartmentSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        'single-select combos only
        If Not _comodFiles.GlobalSettings.Roster.MultiDepts Then
            ' Builds a fresh list on each change. Choosing the leading item leaves the list empty,
            ' which SaveDepartmentSelection treats as no selection.
            msDepartmentFilter = New List(Of String)
            'copy the combos selected item into the filter list
            If Not (cboDepartments.SelectedItem = StringTable.StringTable.GetMessageText(211430)) Then
                msDepartmentFilter.Add(CStr(cboDepartments.SelectedItem))
            End If
            SaveDepartmentSelection()
        End If

    End Sub

End Class
End Namespace
