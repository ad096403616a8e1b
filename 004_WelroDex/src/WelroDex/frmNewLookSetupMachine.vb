' Builds a variant of the inherited machine setup form. The location-aware constructor runs the
' base setup, then passes each inherited button, panel, text box, link, option and combo box to
' ReplaceControl with a matching control from this form's own layout. The parameterless
' constructor only builds the layout and makes no such pairs.
Namespace WelroDex
Public Class frmNewLookSetupMachine
   Inherits frmSetupMachine

    Public Sub New(ByVal useLocationSettings As clLocation)
        MyBase.New(useLocationSettings)
        InitializeComponent()
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(btnPrev, nbtPrev)
        AppSettings.ControlHelpers.ReplaceControl(btnNext, nbtNext)
        AppSettings.ControlHelpers.ReplaceControl(pnlStep1, nlpnlStep1)
        AppSettings.ControlHelpers.ReplaceControl(txtDisplayName, ntbDisplayName)
        AppSettings.ControlHelpers.ReplaceControl(txtEmail, ntbEmail)
        AppSettings.ControlHelpers.ReplaceControl(txtPassword, ntbPassword)
        AppSettings.ControlHelpers.ReplaceControl(lnkResetPassword, nllResetPassword)
        AppSettings.ControlHelpers.ReplaceControl(pnlStep2, nlpnlStep2)
        AppSettings.ControlHelpers.ReplaceControl(optNew, nloptNewInstall)
        AppSettings.ControlHelpers.ReplaceControl(optReinstall, nloptReinstall)
        AppSettings.ControlHelpers.ReplaceControl(txtLocation, nltxtComputerName)
        AppSettings.ControlHelpers.ReplaceControl(cboExist, nlcbUsername)
    End Sub

    ''' <summary>
    ''' Only the layout is built here, so the inherited controls are never paired with the new ones.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
