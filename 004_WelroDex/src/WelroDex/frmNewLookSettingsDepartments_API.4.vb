' Toggles an image panel over the clock-on prompt checkbox and opens the department and role
' import dialog, re-running the form's Shown handling after a confirmed import.
Namespace WelroDex
Partial Public Class frmNewLookSettingsDepartments_API
    Inherits WelroDex.frmDepartments_API

    Private Sub RefreshImageButtons(sender As System.Object, e As System.EventArgs)

        nlpnlImage.Location = nckPromptDeptAtClockOn.Location

        ' The button's style is the toggle state: ADD means hidden, so a click shows the panel and
        ' switches to DELETE.
        If nlbtnShowImages.Style = NewButton.NewButtonStyle.ADD Then
            nlpnlImage.Visible = True
            nlbtnShowImages.Style = NewButton.NewButtonStyle.DELETE
        Else
            nlpnlImage.Visible = False
            nlbtnShowImages.Style = NewButton.NewButtonStyle.ADD
        End If

    End Sub

    Private Sub nlbtImport_Click(sender As System.Object, e As System.EventArgs)

        Dim GarviDex As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)

        Dim GlobalSettings As clGlobalSettings = _comodMain.Clone(Of clGlobalSettings)(_comodFiles.GlobalSettings)

        ' When import is allowed, both settings passed to the dialog switch to their parallel
        ' payroll variants.
        If _importAllowed Then
            GarviDex.PayrollFormat = GarviDex.ParallelPayrollFormat
            GlobalSettings = CType(ConvertToParallelSettings(_comodFiles.GlobalSettings), clGlobalSettings)
        End If

        'show the import form
        Dim newImpForm As New frmNewLookImportDepartmentsAndRoles(True, _importAllowed, GarviDex, GlobalSettings.MYOB)

        ' Only OK re-raises Shown; the dialog is disposed either way.
        If newImpForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

            RaiseFormShown(Me)

        End If
        newImpForm.Dispose()

    End Sub

End Class
End Namespace
