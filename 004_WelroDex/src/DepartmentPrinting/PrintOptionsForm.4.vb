' Lets the user choose what to print (shift view, hourly breakdown or the standard view), which
' departments to include and page options. On load, controls are shown or hidden from form fields,
' and the department checklist is filled, filtered by the logged-in user's access. Each print
' choice clones one of three stored print data sets into _currentPrintData. It then rebuilds the
' clPrint job over that copy, applies landscape and creates a fresh preview dialog. Ticked
' departments are copied into _selectedDepartments on demand.
Imports WelroDex

Namespace DepartmentPrinting
Partial Friend Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

#Region " Init "

    Private Sub InitializePrintState(ByVal sender As Object, ByVal e As EventArgs)

        ' The checkbox value is written into the roster options after they are read and before
        ' they are saved, so the saved options carry the current checkbox state.
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Roster.PrintByDepartment = chkDepartmentPerPage.Checked

        SaveLocalOptions(Me)

        ' Fresh print data, a job built over it and a preview dialog give the form a usable print
        ' state before any option is picked.
        _currentPrintData = New clPrintData
        _printJob = New clPrint(_currentPrintData)
        _previewDialog = New GoodPrintPreviewDialog

    End Sub


    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs)

        Dim showPanel As Boolean
        Dim frm As Form

        ' Returning early in the designer keeps the form from touching option and access data at
        ' design time.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Return
        End If

        radPrintShifts.Visible = _hasHeader
        radPrintHourlyBreakdown.Visible = _hasPrinted
        GetPrintHourlyRadio(Me).Text = _currentDepartment
        chkOpt.Visible = _chkOptionVisible
        chkOpt.Text = _exportFolder
        chkOpt2.Text = _exportFileName2
        chkOpt2.Visible = _exportCompleted
        chkOpt2.Checked = _isLastPage
        GetPrintNamesCheck(Me).Visible = _departmentsListEnabled
        chkDepartmentPerPage.Visible = _deptPanelEnabled
        ' A hidden checkbox is never left checked, even when the saved option is on.
        chkDepartmentPerPage.Checked = _comodFiles.LocOpts.Roster.PrintByDepartment AndAlso chkDepartmentPerPage.Visible
        GetStandardRadio(Me).Visible = True

        showPanel = False

        ' The department panel appears only when departments exist and _includeNames is set;
        ' otherwise it is hidden and the form narrows.
        If (_comodFiles.GarviDex.Departments IsNot Nothing) AndAlso (_comodFiles.GarviDex.Departments.Count > 0) AndAlso _includeNames Then

            showPanel = True
            showDeptsPanel(showPanel)

            For Each dept As clGarviDexSettings.clDepartment In _comodFiles.GarviDex.Departments

                Dim deptName As String = dept.Name
                Dim isAccessible As Boolean

                ' Restriction applies only when enabled, the user is not a system engineer and
                ' their accessible list is non-empty. For example, a user whose list holds only
                ' "A" sees just "A", while an empty list shows every department.
                If GetRestrictDepartments(_comodFiles.Access) AndAlso (Not _comodFiles.Access.IsSystemEngineer) AndAlso (_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count <> 0) Then
                    isAccessible = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(deptName)
                Else
                    isAccessible = True
                End If

                If isAccessible Then
                    chkDepartmentsList.Items.Add(dept.Name)
                End If

            Next

            ' Every listed department starts ticked.
            For i As Integer = 0 To chkDepartmentsList.Items.Count - 1
                chkDepartmentsList.SetItemChecked(i, True)
            Next

        Else

            showDeptsPanel(showPanel)

        End If

        frm = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)

    End Sub

#End Region '/ Init

#Region " Events: General "

    Private Sub OnPrintClick(ByVal sender As Object, ByVal e As EventArgs)

        ' The shift view falls back to the default data when no alternate set exists.
        If radPrintShifts.Checked = True Then

            If _altPrintData IsNot Nothing Then
                _currentPrintData = _comodMain.Clone(_altPrintData)
            Else
                _currentPrintData = _comodMain.Clone(_defaultPrintData)
            End If

        ElseIf radPrintHourlyBreakdown.Checked = True Then

            _currentPrintData = _comodMain.Clone(_detailPrintData)

        Else

            _currentPrintData = _comodMain.Clone(_defaultPrintData)

        End If

        ' The page-break flag is reset to the default margin setting on every print.
        _keepPageBreaks = _defaultUseMargins
        _printJob = New clPrint(_currentPrintData)
        ' Landscape is set after the job is rebuilt.
        GetDocument().DefaultPageSettings.Landscape = _isLandscape

        _previewDialog = New GoodPrintPreviewDialog

    End Sub


    ''' <summary>
    ''' Hourly breakdown uses the detail data and _printAllSettings when detail data exists.
    ''' Otherwise it falls back to the default data and margin setting.
    ''' </summary>
    Private Sub OnPrintOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPrintHourlyBreakdown.CheckedChanged

        If radPrintHourlyBreakdown.Checked = True Then

            If _detailPrintData IsNot Nothing Then
                _keepPageBreaks = _printAllSettings
                _currentPrintData = _comodMain.Clone(_detailPrintData)
            Else
                _keepPageBreaks = _defaultUseMargins
                _currentPrintData = _comodMain.Clone(_defaultPrintData)
            End If

        ElseIf radPrintShifts.Checked = True Then

            _keepPageBreaks = _defaultUseMargins
            _currentPrintData = _comodMain.Clone(If(_altPrintData IsNot Nothing, _altPrintData, _defaultPrintData))

        Else

            _keepPageBreaks = _defaultUseMargins
            _currentPrintData = _comodMain.Clone(_defaultPrintData)

        End If

        _printJob = New clPrint(_currentPrintData)
        GetDocument().DefaultPageSettings.Landscape = _isLandscape

        _previewDialog = New GoodPrintPreviewDialog

    End Sub


    ''' <summary>
    ''' Rebuilds the job and preview over the current data without changing the selection.
    ''' </summary>
    Private Sub CreatePreviewDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)

        _printJob = New clPrint(_currentPrintData)
        _previewDialog = New GoodPrintPreviewDialog

    End Sub


    ''' <summary>
    ''' The form is 566 wide with the panel and 340 without; height stays 385.
    ''' </summary>
    Public Overridable Sub showDeptsPanel(ByVal isVisible As Boolean)

        If isVisible Then
            pnlDepts.Visible = True
            Me.Width = 566
            Me.Height = 385
        Else
            pnlDepts.Visible = False
            Me.Width = 340
            Me.Height = 385
        End If

    End Sub


    ''' <summary>
    ''' The department panel is tied to the shift option being selected.
    ''' </summary>
    Public Sub UpdateDeptsPanelVisibility()

        If radPrintShifts.Checked Then
            showDeptsPanel(True)
        Else
            showDeptsPanel(False)
        End If

    End Sub


    Private Sub CollectSelectedDepartments()

        ' Clearing first means departments unticked since the last call drop out.
        _selectedDepartments.Clear()

        For Each item As Object In chkDepartmentsList.CheckedItems
            _selectedDepartments.Add(CStr(item))
        Next

    End Sub


    Private Sub OnSelectAllChanged(ByVal sender As Object, ByVal e As EventArgs)

        ' Applies the select-all state to every item, ticking or unticking them all.
        For i As Integer = 0 To chkDepartmentsList.Items.Count - 1
            chkDepartmentsList.SetItemChecked(i, chkSelectAll.Checked)
        Next

    End Sub

#End Region '/ Events: General

End Class
End Namespace
