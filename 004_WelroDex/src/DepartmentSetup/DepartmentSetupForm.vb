' Lets a user set up departments for a selected site. The constructor pairs designer controls with
' their counterparts through ControlHelpers, decides whether the import link shows and passes the
' site to StoreSiteCopy. The import handler clones the payroll settings, rereads the global
' settings, clones those as well and opens the department and role import dialog; only an OK
' result reloads the department list.
Imports AppSettings
Imports WelroDex

Namespace DepartmentSetup
Friend Class DepartmentSetupForm

    Public Sub New(ByVal SelectedSite As WelroDex.clGarviDexSettings.clSite)
        Me.InitializeComponent()

        ControlHelpers.ReplaceControl(Me.chkControl, Me.nckControlFromHere)
        ControlHelpers.CopyListViewSettings(Me.lvwDepartments, Me.nlvMain, True)

        ControlHelpers.ReplaceControl(Me.btnMoveDeptUp, Me.nbtUp)
        ControlHelpers.ReplaceControl(Me.btnMoveDeptDown, Me.nbtDown)

        ControlHelpers.ReplaceControl(Me.btnDepartmentCreate, Me.nbtCreate)
        ControlHelpers.ReplaceControl(Me.btnDepartmentEdit, Me.nbtEdit)
        ControlHelpers.ReplaceControl(Me.btnDepartmentDelete, Me.nbtDelete)

        ControlHelpers.ReplaceControl(Me.btnOK, Me.nbtDone)
        ControlHelpers.ReplaceControl(Me.btnCancel, Me.nbtCancel)

        ' Only these four payroll formats set the import link's visibility; for any other format
        ' it keeps its designer value.
        Select Case _comodFiles.GarviDex.PayrollFormat
            Case modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, _
                 modEnums.enmPayrollFormat.QUICKBOOKS, _
                 modEnums.enmPayrollFormat.RECKON_HOSTED, _
                 modEnums.enmPayrollFormat.VIEWPOINT

                With Me.nlbtImport
                    ' The link is shown only when the MYOB settings are kept by department.
                    .Visible = _comodFiles.GlobalSettings.MYOB.ByDepartment
                End With

        End Select

        StoreSiteCopy(SelectedSite)

    End Sub

    Private Sub nlbtImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles nlbtImport.Click

        ' The GarviDex clone is taken before ReadGlobalSettings runs, but the global settings clone
        ' only after it.
        Dim garviDexCopy As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        Call _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)

        Dim globalCopy As clGlobalSettings = _comodMain.Clone(Of clGlobalSettings)(_comodFiles.GlobalSettings)

        ' The dialog gets only the MYOB part of the reread global settings, and Using disposes it
        ' once it closes.
        Using frm As New frmNewLookImportDepartmentsAndRoles(True, False, garviDexCopy, globalCopy.MYOB)

        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            LoadDepartments()

        End If
        End Using

    End Sub

End Class

End Namespace
