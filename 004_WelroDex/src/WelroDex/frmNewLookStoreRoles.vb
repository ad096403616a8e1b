Namespace WelroDex
Public Class frmNewLookStoreRoles

    ''' <summary>
    ''' The store's roles in the new look: the base form builds its controls, the new-look ones laid
    ''' over them are swapped in, and the site is then taken as the base form does.
    ''' </summary>
    Public Sub New(ByVal Site As clGarviDexSettings.clSite)
        MyBase.New()
        InitializeComponent()
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(btnRoleCreate, nbtCreate)
        AppSettings.ControlHelpers.ReplaceControl(btnRoleDelete, nbtDelete)
        AppSettings.ControlHelpers.ReplaceControl(chkControl, nckControlFromHere)
        AppSettings.ControlHelpers.ReplaceControl(chkShowInactive, nchkShowInactive)
        AppSettings.ControlHelpers.CopyUctGridSettings(grdRoles, ngrMain, True)
        Initialise(Site)
    End Sub

    Private Sub nlbtImport_Click(sender As Object, e As EventArgs) Handles nlbtImport.Click

        Dim Temp_LSS As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        ' Global settings are reread before the copy below is taken for the import dialog.
        _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)

        Dim Temp_GSS As clGlobalSettings = _comodMain.Clone(Of clGlobalSettings)(_comodFiles.GlobalSettings)

        ' Anything but OK skips the reload.
        Using frmImport As New frmNewLookImportDepartmentsAndRoles(False, False, Temp_LSS, Temp_GSS.MYOB)
            If frmImport.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
        End Using

        CallShown()

    End Sub

End Class
End Namespace
