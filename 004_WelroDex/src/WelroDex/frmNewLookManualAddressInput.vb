' Builds the manual address entry form and hands each designer-made label, text box and button to
' a shared helper with its counterpart.
Namespace WelroDex
Public Class frmNewLookManualAddressInput

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent, since the designer controls must exist first.
        AppSettings.ControlHelpers.ReplaceControl(lblAddress, nllblAddress)
        AppSettings.ControlHelpers.ReplaceControl(lblLatLong, nllblPostcode)
        AppSettings.ControlHelpers.ReplaceControl(txtAddress, nltxtAddress)
        AppSettings.ControlHelpers.ReplaceControl(txtLatLong, nltxtLatLong)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
    End Sub

End Class
End Namespace
