' Holds the sales-settings form logic that adapts the layout to the chosen till type and maintains
' the links between POS units and departments or cost centres. On load, SizeForm reads the
' sales-type combo, shows or hides panels, and calls SetSize. For BLUIZE with department sales
' enabled, it also fills the default combo and binds the link combo. The add and remove handlers
' read that combo's SelectedValue and edit the shared PosUnitDepartmentMapping in _comodFiles, so
' the combo must be bound before they run.
Namespace WelroDex
Partial Public Class frmSalesSettings
    Inherits System.Windows.Forms.Form

    Public Sub SizeForm()
        ' Each till type shows its own panels. The Doshii, HANDL and LOTS cases reuse the RALDEREX
        ' size, and the MYOB case leaves the size unchanged.
        Select Case GetSalesTypeComboBox(Me).SelectedValue
            Case modEnums.enmSalesType.BRIDATO_API
                GetDeptsControl(Me).Visible = False
                GetRalderexPanel(Me).Visible = False
                SetSize(modEnums.enmSalesType.BRIDATO_API)
            Case modEnums.enmSalesType.BLUIZE
                pnlRalderex.Visible = True
                ' The department control is shown only when departments are in use and site-level
                ' sales by department is on; the nested If below loads the lists under exactly the
                ' same two flags.
                GetDeptsControl(Me).Visible = _comodFiles.Depts.Use AndAlso _comodFiles.SiteSettings.SiteLevelSalesByDepartment
                If _comodFiles.Depts.Use Then
                    If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                        LoadDepartmentsOrCostCentres()
                    End If
                End If
                SetSize(modEnums.enmSalesType.BLUIZE)
            Case modEnums.enmSalesType.Z_SOFTWARE
                pnlRalderex.Visible = True
                GetDeptsControl(Me).Visible = False
                SetSize(modEnums.enmSalesType.Z_SOFTWARE)
            Case modEnums.enmSalesType.MYOB
                pnlRalderex.Visible = False
                GetMyobPanel(Me).Visible = True
            Case modEnums.enmSalesType.DOSHII
                ' DOSHII and HANDL share the Doshii panel and differ only in the client ID and
                ' secret fields, which DOSHII hides and HANDL shows.
                pnlDoshii.Visible = True
                GetRalderexPanel(Me).Visible = False
                GetDeptsControl(Me).Visible = False
                GetClientIdTextBox(Me).Visible = False
                GetSecretTextBox(Me).Visible = False
                GetClientIdLabel(Me).Visible = False
                GetClientSecretLabel(Me).Visible = False
                SetSize(modEnums.enmSalesType.RALDEREX)
            Case modEnums.enmSalesType.HANDL
                pnlDoshii.Visible = True
                GetRalderexPanel(Me).Visible = False
                txtClientID.Visible = True
                GetSecretTextBox(Me).Visible = True
                GetClientIdLabel(Me).Visible = True
                GetClientSecretLabel(Me).Visible = True
                GetDeptsControl(Me).Visible = False
                SetSize(modEnums.enmSalesType.RALDEREX)
            Case modEnums.enmSalesType.LOTS
                pnlRalderex.Visible = True
                ' LOTS keeps the RALDEREX panel but hides its pharmacy code fields and the
                ' department tabs.
                GetPharmacyCodeLabel(Me).Visible = False
                GetPharmacyCodeTextBox(Me).Visible = False
                tcDepts.Visible = False
                SetSize(modEnums.enmSalesType.RALDEREX)
            Case Else
                GetRalderexPanel(Me).Visible = True
                GetDeptsControl(Me).Visible = False
                SetSize(modEnums.enmSalesType.RALDEREX)
        End Select
    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        ' While a capture is in progress, the resize runs under a WaitingOverlay; Using disposes
        ' it when SizeForm returns or throws.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
                SizeForm()
            End Using
        Else
            SizeForm()
        End If
    End Sub


    ''' <summary>
    ''' Builds a new list on every call: cost centres only when both UseCostCentres and
    ''' ForceSalesByCostCentre are set, otherwise department names in stored order.
    ''' </summary>
    Public Function DeptOrCCList() As List(Of String)
        Dim lst As New List(Of String)
        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
            lst.AddRange(_comodFiles.GarviDex.CostCentres)
        Else
            For i As Integer = 0 To _comodFiles.Depts.Items.Count - 1
                lst.Add(_comodFiles.Depts.Items(i).Name)
            Next
        End If
        Return lst
    End Function

    Public Sub LoadLinkedDepts()
        Try
            Dim quickTest As String = CStr(GetDeptToLinkComboBox(Me).SelectedValue)
        Catch ex As Exception
        End Try

        Dim DeptByUnit As New DataTable
    End Sub

    Public Sub LoadDepartmentsOrCostCentres()
        ' Same guard as the BLUIZE case in SizeForm; with either flag off, nothing is cleared or
        ' loaded.
        If _comodFiles.Depts.Use Then
            If Not _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        GetDefaultDeptCombo(Me).Items.Clear()
        GetDefaultDeptCombo(Me).Enabled = True

        ' The loop bound is read once, and items are added in list order, so combo index i matches
        ' DeptOrCCList index i.
        For i As Integer = 0 To DeptOrCCList.Count - 1
            GetDefaultDeptCombo(Me).Items.Add(DeptOrCCList(i))
        Next

        With cmbDepttoLink
            ' Clearing DataSource first lets the member names be set before the new table is
            ' bound.
            .DataSource = Nothing
            ' Display and value are both the "Department Name" column, so SelectedValue is the
            ' department name string that the add and remove handlers read.
            .DisplayMember = "Department Name"
            .ValueMember = "Department Name"
            .DataSource = _comodFiles.GlobalSettings.POSInterfaceSettings.CurrentLinkedDepts()
        End With

        ' When no default is set, or reading it throws, the first entry of the list becomes the
        ' default. An empty list makes the index throw; the Catch then leaves no default.
        Try   'the setup If there is no default link to UNIT+DEPT
            If String.IsNullOrEmpty(_comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.DefDeptorCC) Then
                _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.DefDeptorCC = DeptOrCCList()(0)
            End If

        Catch ex As Exception
            _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.DefDeptorCC = DeptOrCCList().FirstOrDefault()
        End Try

        ' Selects the stored default, which may have just been set from the first list entry
        ' above.
        SetComboSelectedItem(GetDefaultDeptCombo(Me), _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.DefDeptorCC)
        ' A combo with no items, as when no unit is linked yet, is left with no selection.
        GetDeptToLinkComboBox(Me).SelectedIndex = If(GetDeptToLinkComboBox(Me).Items.Count = 0, -1, 0)
    End Sub


    Private Sub OnAddUnitMappingClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The link target comes from the department combo; an unbound or empty combo gives an
        ' empty string and stops at the guard below.
        Dim toBusUnit As String = CStr(cmbDepttoLink.SelectedValue)
        Dim NewLookObject As Object
        Dim sdept As String
        ' During capture, the drop-down checklist supplies the checked units when it exists;
        ' otherwise the units list box does.
        If AppSettings.ControlHelpers.CaptureInProgress AndAlso NewLookDropDowncheckBox IsNot Nothing Then
            NewLookObject = NewLookDropDowncheckBox.CheckedItems
        Else
            NewLookObject = GetUnitsListBox(Me).CheckedItems
        End If

        sdept = txtPosUnit.Text
        ' Stops when there is no target, or when no unit is typed and none is checked.
        If toBusUnit = "" Or (sdept = "" AndAlso NewLookObject.Count = 0) Then Exit Sub

        ' The typed unit is used only when nothing is checked; once any item is checked, the typed
        ' text is ignored.
        If NewLookObject.Count = 0 Then
            If Not noCollision(toBusUnit, sdept) Then Exit Sub
            _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.AddUnitToDept_Or_CC(toBusUnit, sdept)
            GetCurrentUnitsListBox(Me).Items.Add(sdept)
            GetPosUnitTextBox(Me).Text = ""
            CType(GetPosUnitTextBox(Me), Control).Select()
        Else
            For i As Object = 0 To NewLookObject.Count - 1
                ' Two resource texts are stripped from each checked label to leave the bare unit
                ' name that is mapped and listed.
                sdept = CStr(NewLookObject(i)).Replace(StringTable.StringTable.GetMessageText(383246), "").Replace(GetResourceString(383262), "")
                ' A colliding unit is skipped silently and the remaining checked units are still
                ' added.
                If noCollision(toBusUnit, sdept) Then
                    _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.AddUnitToDept_Or_CC(toBusUnit, sdept)
                    GetCurrentUnitsListBox(Me).Items.Add(sdept)
                    GetPosUnitTextBox(Me).Text = ""
                    CType(GetPosUnitTextBox(Me), Control).Select()
                End If
            Next
            ' The scanned list is refreshed once, after the whole batch, and only on the
            ' checked-items path.
            LoadScannedItems()
        End If

    End Sub

    ''' <summary>
    ''' Removes every checked current unit from the mapping of the department or cost centre
    ''' selected in the link combo.
    ''' </summary>
    Private Sub OnSaveUnitMappingClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toBusUnit As String = CStr(GetDeptToLinkComboBox(Me).SelectedValue)
        If lbCurrentUnits.CheckedItems.Count = 0 Then MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No units checked to remove from!", MsgBoxStyle.OkOnly, Nothing) : Exit Sub
        Dim sdept As String
        ' The checked count is taken once before the loop; ShowUnits and ScanForPosUnits run once
        ' after all removals.
        Dim checkedcounter As Integer = GetCurrentUnitsListBox(Me).CheckedItems.Count - 1
        For q As Integer = 0 To checkedcounter
            sdept = GetCurrentUnitsListBox(Me).CheckedItems(q).ToString
            _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.RemoveUnitFromDept_Or_CC(toBusUnit, sdept)
        Next
        ShowUnits(toBusUnit)
        ScanForPosUnits()
    End Sub

End Class
End Namespace
