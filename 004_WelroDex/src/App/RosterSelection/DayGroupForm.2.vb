' Replaces the base roster form's designer controls with the replacement controls held on this
' form, then fills a department checklist combo with the departments the logged-in user may see
' and checks those already selected. HandleComboItemCheck copies the combo's checked names back
' onto the original cboDept checklist by name. The shared setters take untyped form and value
' arguments and cast them before assigning a field.
Imports AppSettings
Imports WelroDex

Namespace App.RosterSelection
Partial Friend Class DayGroupForm
    Inherits ReportLibrary.DayRosterForm

    ''' <summary>
    ''' Controls with Get/Set helpers follow one pattern: swap the new control into the old one's
    ''' place, register it with the setter, then assign the old control back to its field. That last
    ''' step keeps the field pointing at the original control even if the setter changed it.
    ''' </summary>
    Public Overrides Sub SetupTransferEvents()
        Dim oldControl As Control
        Dim newControl As Control
        Dim lastDepartment As Integer
        Dim deptIndex As Integer
        Dim deptName As String
        Dim itemIndex As Integer
        Dim lastItem As Integer

        ControlHelpers.ReplaceControl(btnOK, OkButton)
        ControlHelpers.ReplaceControl(btnCancel, nlbtnCancel)

        oldControl = lstRosters
        newControl = CType(GetRostersListBox(Me), Control)
        ControlHelpers.ReplaceControl(oldControl, newControl)
        SetRosterListBox(Me, newControl)
        lstRosters = CType(oldControl, ListBox)

        oldControl = btnSelectAll
        newControl = CType(GetRosterSelectAllButton(Me), Control)
        ControlHelpers.ReplaceControl(oldControl, newControl)
        SetSelectAllButton(Me, newControl)
        btnSelectAll = CType(oldControl, Button)

        ControlHelpers.ReplaceControl(btnClearAll, nlbtnClearAll)
        ControlHelpers.ReplaceControl(chkCopyNames, nlChkcopyNames)

        oldControl = chkDay_0
        newControl = CType(GetDay0CheckBox(Me), Control)
        ControlHelpers.ReplaceControl(oldControl, newControl)
        SetDay0CheckBox(Me, newControl)
        chkDay_0 = CType(oldControl, CheckBox)

        ControlHelpers.ReplaceControl(chkDay_1, DayCheck1)
        ControlHelpers.ReplaceControl(chkDay_2, DayCheck2)
        ControlHelpers.ReplaceControl(chkDay_3, DayCheck3)
        ControlHelpers.ReplaceControl(chkDay_4, DayCheck4)

        oldControl = chkDay_5
        newControl = CType(GetDay5CheckBox(Me), Control)
        ControlHelpers.ReplaceControl(oldControl, newControl)
        SetDay5Control(Me, newControl)
        chkDay_5 = CType(oldControl, CheckBox)

        ControlHelpers.ReplaceControl(chkDay_6, DayCheck6)
        ControlHelpers.ReplaceControl(chkDay_7, DayCheck7)
        ControlHelpers.ReplaceControl(chkDay_8, DayCheck8)
        ControlHelpers.ReplaceControl(chkDay_9, DayCheck9)
        ControlHelpers.ReplaceControl(chkDay_10, DayCheck10)
        ControlHelpers.ReplaceControl(chkDay_11, DayCheck11)

        oldControl = chkDay_12
        newControl = CType(GetDay12CheckBox(Me), Control)
        ControlHelpers.ReplaceControl(oldControl, newControl)
        SetDay12Control(Me, newControl)
        chkDay_12 = CType(oldControl, CheckBox)

        oldControl = chkDay_13
        newControl = CType(GetDay13CheckBox(Me), Control)
        ControlHelpers.ReplaceControl(oldControl, newControl)
        SetDay13Control(Me, newControl)
        chkDay_13 = CType(oldControl, CheckBox)

        oldControl = grpList
        newControl = CType(GetBaseListGroupItems(Me), Control)
        ControlHelpers.ReplaceControl(oldControl, newControl)
        SetGroupList(Me, newControl)
        grpList = CType(oldControl, GroupBox)

        ControlHelpers.ReplaceControl(grpDays, nlgrpDays)
        ControlHelpers.ReplaceControl(lblDept, nllbDept)

        ' The new combo takes the old combo's name, and its items are cleared first so a repeated
        ' call does not duplicate departments.
        CType(GetDeptComboBox(Me), WelroDex.NewCombo).Name = cboDept.Name
        CType(GetDeptComboBox(Me), WelroDex.NewCombo).Items.Clear()

        lastDepartment = _comodFiles.GarviDex.Departments.Count - 1
        For deptIndex = 0 To lastDepartment
            deptName = _comodFiles.GarviDex.Departments(deptIndex).Name
            ' A department is listed if restriction is off, the user is a system engineer, the
            ' user's accessible list is empty, or that list holds its name. Example: restriction
            ' on, list {"A"}, departments A and B: only A is added.
            If Not GetRestrictDepartments(_comodFiles.Access) _
                OrElse GetIsSystemEngineer(_comodFiles.Access) _
                OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 _
                OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(deptName) Then
                CType(GetDeptComboBox(Me), WelroDex.NewCombo).Items.Add(_comodFiles.GarviDex.Departments(deptIndex).Name)
            End If
        Next

        ' This tests the department count, not the combo's item count. If departments exist but
        ' none pass the filter, lastItem is -1, the loop does nothing, and the combo stays visible
        ' but empty.
        If _comodFiles.GarviDex.Departments.Count <> 0 Then
            lastItem = CType(GetDeptComboBox(Me), WelroDex.NewCombo).Items.Count - 1
            For itemIndex = 0 To lastItem
                ' Items are matched to _selectedDeptNames by their string text, so a stored name
                ' must match exactly for its item to be checked.
                If _selectedDeptNames.Contains(CStr(CType(GetDeptComboBox(Me), WelroDex.NewCombo).Items(itemIndex))) Then
                    SetComboItemChecked(GetDeptComboBox(Me), itemIndex, True)
                End If
            Next
        Else
            ' With no departments at all, the days group caption is replaced by message text, and
            ' the department label and combo are hidden.
            grpDays.Text = StringTable.GetMessageText(761172)
            lblDept.Visible = False
            CType(GetDeptComboBox(Me), WelroDex.NewCombo).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Each cboDept item is first unchecked, then rechecked only if its text appears in the new
    ''' combo's checked names. cboDept therefore ends up matching by name, and names absent from the
    ''' new combo end unchecked.
    ''' </summary>
    Private Sub HandleComboItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        Dim checkedNames As List(Of String) = CType(GetDeptComboBox(Me), WelroDex.NewCombo).CheckedItems
        Dim index As Integer
        For index = 0 To CType(cboDept, WelroDex.uctComboboxChecklist).Items.Count - 1
            SetChecklistItemChecked(cboDept, index, False)
            If checkedNames.Contains(CStr(CType(cboDept, WelroDex.uctComboboxChecklist).Items(index))) Then
                SetChecklistItemChecked(cboDept, index, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The cast fails with InvalidCastException if target does not implement IDisposable. If target
    ''' is Nothing, the Dispose call raises NullReferenceException.
    ''' </summary>
    Friend Shared Sub DisposeObject(ByVal target As Object)
        CType(target, IDisposable).Dispose()
    End Sub

    ''' <summary>
    ''' Each setter casts form to DayGroupForm and value to the field's type. Either cast raises
    ''' InvalidCastException on a mismatched object.
    ''' </summary>
    Friend Shared Sub SetTitleBar(ByVal form As Object, ByVal value As Object)
        CType(form, DayGroupForm).NewTitleBar1 = CType(value, WelroDex.NewTitleBar)
    End Sub

    Friend Shared Sub SetCopyNamesCheckBox(ByVal form As Object, ByVal value As Object)
        CType(form, DayGroupForm).nlChkcopyNames = CType(value, WelroDex.NewCheckBox)
    End Sub

    Friend Shared Sub SetDaysGroup(ByVal form As Object, ByVal value As Object)
        CType(form, DayGroupForm).nlgrpDays = CType(value, GroupBox)
    End Sub

    Friend Shared Sub SetClearAllButton(ByVal form As Object, ByVal value As Object)
        CType(form, DayGroupForm).nlbtnClearAll = CType(value, WelroDex.NewButton)
    End Sub

    Friend Shared Sub SetDay9CheckBox(ByVal form As Object, ByVal value As Object)
        CType(form, DayGroupForm).DayCheck9 = CType(value, WelroDex.NewCheckBox)
    End Sub

    Friend Shared Sub SetDay8CheckBox(ByVal form As Object, ByVal value As Object)
        CType(form, DayGroupForm).DayCheck8 = CType(value, WelroDex.NewCheckBox)
    End Sub

    Friend Shared Sub SetDay7CheckBox(ByVal form As Object, ByVal value As Object)
        CType(form, DayGroupForm).DayCheck7 = CType(value, WelroDex.NewCheckBox)
    End Sub

    Friend Shared Sub SetDay4CheckBox(ByVal form As Object, ByVal value As Object)
        CType(form, DayGroupForm).DayCheck4 = CType(value, WelroDex.NewCheckBox)
    End Sub

End Class
End Namespace
