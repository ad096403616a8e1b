' Form logic for linking POS units to departments or CCs in the PosUnitDepartmentMapping held in
' the global POS interface settings. ShowUnits refills the unit list and the department combo from
' that mapping. The combo's change handler calls ShowUnits and rebuilds the list of move targets,
' while MoveCheckedUnits edits the mapping and then calls ShowUnits to redraw. The combo's
' SelectedIndexChanged handler is detached while rebinding, and the _initializing flag stops
' nested runs of the handler. SetSize sizes the form on load according to the sales type.
Namespace WelroDex
Partial Public Class frmSalesSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds lbCurrentUnits with the units mapped to uDept, rebinds cmbDepttoLink to the
    ''' currently linked departments, and reselects uDept. The handler is removed first and re-added
    ''' last so that rebinding and setting SelectedValue do not fire the selection handler.
    ''' </summary>
    Public Sub ShowUnits(ByVal uDept As String)
        Dim tmpCLDept As POSSalesSettings.clDeptCCPosUnitMapping
        Dim uCounter As Integer
        Dim LimitCounter As Integer
        Dim cmb As ComboBox
        RemoveHandler cmbDepttoLink.SelectedIndexChanged, AddressOf cmbDepttoLink_SelectedIndexChanged
        tmpCLDept = _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping
        With Me
            ' Drawing stays suspended while the list is cleared and refilled, and ResumeDrawing
            ' must follow.
            ControlTools.ControlLayout.SuspendDrawing(lbCurrentUnits)
            lbCurrentUnits.Items.Clear()
            ' For a department with three units LimitCounter is 2 and the loop adds items 0 to 2;
            ' with no units it is -1 and the loop does not run.
            LimitCounter = tmpCLDept.PosUnitsFor(uDept).Count - 1
            For uCounter = 0 To LimitCounter
                lbCurrentUnits.Items.Add(tmpCLDept.PosUnitsFor(uDept).Item(uCounter))
            Next
            lbCurrentUnits.PerformLayout()
            ControlTools.ControlLayout.ResumeDrawing(lbCurrentUnits)
            tmpCLDept = Nothing
            cmb = cmbDepttoLink
            ' The old DataSource is cleared before BindUnitstoCombo supplies the list of linked
            ' departments.
            cmb.DataSource = Nothing
            BindUnitstoCombo(cmb, _comodFiles.GlobalSettings.POSInterfaceSettings.CurrentLinkedDepts())

            ' With an empty uDept the combo keeps whatever item the binding selected.
            If uDept <> "" Then
                cmb.SelectedValue = uDept
            End If
            cmb = Nothing
            AddHandler cmbDepttoLink.SelectedIndexChanged, AddressOf cmbDepttoLink_SelectedIndexChanged
        End With
    End Sub

    ''' <summary>
    ''' Returns True when PosUnit can be linked: it is unmapped, it is mapped to DeptToIgnore, or
    ''' the user answers Yes and the unit is removed from its current department. Answering No, the
    ''' default button, returns False and leaves the mapping unchanged.
    ''' </summary>
    Public Function noCollision(ByVal DeptToIgnore As String, ByVal PosUnit As String) As Boolean
        Dim IsOk As Boolean = True
        Dim tmpCLDept As POSSalesSettings.clDeptCCPosUnitMapping
        Dim sDept As String
        Dim sInstruction As String
        PosUnit.ToUpper()
        tmpCLDept = _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping
        ' PosUnitExists fills sDept with the department that currently holds the unit.
        sDept = ""
        If tmpCLDept.PosUnitExists(PosUnit, sDept) Then
            If sDept <> DeptToIgnore Then
                sInstruction = "" & sDept
                sInstruction = sInstruction & "the department """ & sDept & """ is already linked to unit """ & DeptToIgnore & """"
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, sInstruction, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Linking Error") = DialogResult.Yes Then
                    tmpCLDept.RemoveUnitFromDept_Or_CC(sDept, PosUnit)
                    Return True
                Else
                    Return False
                End If
            End If
        End If
        tmpCLDept = Nothing
        Return IsOk
    End Function

    ''' <summary>
    ''' Runs only while _initializing is false. It sets the flag and detaches itself so that
    ''' ShowUnits and the reselection below do not re-enter it. cmbMoveToDept gets every combo value
    ''' except the selected one, so the department a unit is already in is not offered as a target.
    ''' </summary>
    Private Sub cmbDepttoLink_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim LimitCounter As Integer
        Dim Counter As Integer
        Dim tmpstring As String
        If Not _initializing Then
            _initializing = True
            RemoveHandler cmbDepttoLink.SelectedIndexChanged, AddressOf cmbDepttoLink_SelectedIndexChanged
            tmpstring = CStr(cmbDepttoLink.SelectedValue)
            ShowUnits(tmpstring)
            cmbMoveToDept.Items.Clear()
            LimitCounter = cmbDepttoLink.Items.Count - 1
            For Counter = 0 To LimitCounter
                If cmbDepttoLink.Items(Counter).Value <> cmbDepttoLink.SelectedValue Then
                    cmbMoveToDept.Items.Add(cmbDepttoLink.Items(Counter).Value)
                End If
            Next
            ' No target is preselected, so MoveCheckedUnits does nothing until the user picks one.
            cmbMoveToDept.SelectedIndex = -1
            If tmpstring <> "" Then
                cmbDepttoLink.SelectedValue = tmpstring
            End If
            _initializing = False
        End If
    End Sub

    ''' <summary>
    ''' Runs only with a debugger attached. It clears the mapping and fills it with fixed sample
    ''' data: DEPT-TEST and CC-1 both get UNIT-0 and UNIT-1, and DEPT-OTHER also gets an empty unit
    ''' name.
    ''' </summary>
    Public Sub MakeDummyBluizeData()
        If Debugger.IsAttached Then
            Dim x As POSSalesSettings.clDeptCCPosUnitMapping = _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping
            x.Clear()
            x.AddUnitToDept_Or_CC("DEPT-TEST", "UNIT-0")
            x.AddUnitToDept_Or_CC("DEPT-TEST", "UNIT-1")
            x.AddUnitToDept_Or_CC("DEPT-OTHER", "Add-Me-Too-To-Dept")
            x.AddUnitToDept_Or_CC("DEPT-OTHER", "Add-Me-Too-To-CC")
            x.AddUnitToDept_Or_CC("DEPT-OTHER", "")
            x.AddUnitToDept_Or_CC("CC-1", "UNIT-0")
            x.AddUnitToDept_Or_CC("CC-1", "UNIT-1")
            x.AddUnitToDept_Or_CC("CC-1", "UNIT-3")
        End If
    End Sub

    ''' <summary>
    ''' Outside the designer, sizes the form for the configured interface type when it loads.
    ''' </summary>
    Private Sub OnLoadApplyInterfaceType(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            SetSize(_comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType)
        End If
    End Sub

    Public Overridable Sub SetSize(ByVal ForType As WelroDex.modEnums.enmSalesType)
        Dim h As Integer
        ControlTools.ControlLayout.SuspendDrawing(Me)
        ' The department panel only shows for BLUIZE when sales are split by department, either at
        ' site level or through GarviDex.
        If ForType = modEnums.enmSalesType.BLUIZE AndAlso (_comodFiles.SiteSettings.SiteLevelSalesByDepartment OrElse _comodFiles.GarviDex.SeparateSalesByDepartment) Then
            Me.pnldeptlinks.Visible = True
            ' During a capture, fixed sizes are used instead of the normal ones.
            If AppSettings.ControlHelpers.CaptureInProgress Then
                Me.Size = New Size(1173, 951)
            Else
                Me.Height = 800
                Me.Width = 888
            End If
            Me.PerformLayout()
        Else
            Me.pnldeptlinks.Visible = False
            If AppSettings.ControlHelpers.CaptureInProgress Then
                Me.Size = New Size(1173, 427)
            Else
                Me.Height = 600
                Me.Width = 600
            End If
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                ' Outside a capture, the height set above is replaced by one based on content. It
                ' adds the tab control, the button panel, each visible Panel directly inside
                ' pnlSettings, and 80 pixels. For example, 200 + 50 + two visible panels of 100
                ' gives 530.
                h = Me.tcDepts.Height + Me.pnlButtons.Height
                For Each ctrl In Me.pnlSettings.Controls
                    If TypeOf ctrl Is Panel AndAlso ctrl.Visible Then
                        h += ctrl.Height
                    End If
                Next
                h += 80
                Me.Height = h
            End If
        End If
        ControlTools.ControlLayout.ResumeDrawing(Me)
    End Sub

    Private Sub DefaultDeptChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Each change writes the combo text straight into the mapping as the default department.
        _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.DefDeptorCC = cmbDefaultDept.Text
    End Sub

    ''' <summary>
    ''' Moves each checked unit from the selected department to the one chosen in cmbMoveToDept.
    ''' Each unit is removed from the old department and then added to the new one, and the source
    ''' department is redrawn at the end. Without a target nothing happens; with no checked units a
    ''' message is shown and the method exits.
    ''' </summary>
    Private Sub MoveCheckedUnits(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim DeptToRemoveUnitsFrom As String
        Dim DeptToMoveUnitsTo As String
        Dim UnitToMove As String
        Dim vCount As Integer
        Dim TopCount As Integer
        Dim tmpDeptCashc As POSSalesSettings.clDeptCCPosUnitMapping
        Dim x As CheckedListBox.CheckedItemCollection
        If cmbMoveToDept.SelectedIndex >= 0 Then
            DeptToRemoveUnitsFrom = CStr(cmbDepttoLink.SelectedValue)
            DeptToMoveUnitsTo = cmbMoveToDept.Text
            x = Me.lbCurrentUnits.CheckedItems
            If x.Count = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You need to check atleast one item in order to delete", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
            TopCount = x.Count - 1
            For vCount = 0 To TopCount
                UnitToMove = x(vCount).ToString
                tmpDeptCashc = _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping
                tmpDeptCashc.RemoveUnitFromDept_Or_CC(DeptToRemoveUnitsFrom, UnitToMove)
                tmpDeptCashc.AddUnitToDept_Or_CC(DeptToMoveUnitsTo, UnitToMove)
            Next
            ShowUnits(DeptToRemoveUnitsFrom)
        End If
    End Sub

    Private Sub ToggleButtonsEnabled(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The settings panel is usable only while the interface checkbox is checked.
        Me.pnlSettings.Enabled = Me.chkEnableInterface.Checked
    End Sub

End Class
End Namespace
