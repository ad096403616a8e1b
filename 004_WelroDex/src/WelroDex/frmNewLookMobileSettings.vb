' Restyles the inherited mobile clock settings form: once the designer has created the controls,
' the constructor pairs each inherited control with its new counterpart through shared helper
' calls.
Namespace WelroDex
Partial Public Class frmNewLookMobileSettings
    Inherits WelroDex.frmMobileClockSettings

    Public Sub New()
        InitializeComponent()
        ' These calls must follow InitializeComponent, because both controls in each pair have to
        ' exist first.
        AppSettings.ControlHelpers.ReplaceControl(lblAddress, nllblAddress)
        AppSettings.ControlHelpers.ReplaceControl(lblDistanceMeters, nllblAlert)
        AppSettings.ControlHelpers.ReplaceControl(txtAddress, nltbAddress)
        AppSettings.ControlHelpers.ReplaceControl(btnLookupAddress, nlbtnLookupAddress)
        AppSettings.ControlHelpers.ReplaceControl(btnClear, nlbtnClear)
        AppSettings.ControlHelpers.ReplaceControl(uctgrpProximityToSite, nluctgrpProximityToSite)
        AppSettings.ControlHelpers.ReplaceControl(uctgrpProximityByDepartment, nluctgrpProximityByDepartment)
        ' The numeric box here and the two grids below use separate helpers instead of
        ' ReplaceControl.
        AppSettings.ControlHelpers.CopyNumericUpDownSettings(updProximityMeters, nlnudProximityAmount)
        AppSettings.ControlHelpers.ReplaceControl(uctgrpProximityByRole, nluctgrpProximityByRole)
        AppSettings.ControlHelpers.CopyUctGridSettings(uctDept, nluctDept, True)
        AppSettings.ControlHelpers.CopyUctGridSettings(uctRole, nluctRole, True)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
    End Sub

End Class
End Namespace
