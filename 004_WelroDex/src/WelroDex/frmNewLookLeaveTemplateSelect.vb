Namespace WelroDex
Public Class frmNewLookLeaveTemplateSelect
    Inherits frmLeaveTemplateSelect

    Sub New(ByVal RoleList As List(Of String))
        ' The base constructor must create the original controls before they are swapped for the
        ' new-look ones below.
        MyBase.New(RoleList)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'Change the standard controls into the new look controls
        AppSettings.ControlHelpers.ReplaceControl(cmbLeaveType, nlcmbleave)
        AppSettings.ControlHelpers.ReplaceControl(lblInfo, nllblinfo)
        AppSettings.ControlHelpers.ReplaceControl(OkButton, OkButton2)
        AppSettings.ControlHelpers.ReplaceControl(bClose, nlbClose)
    End Sub

End Class
End Namespace
