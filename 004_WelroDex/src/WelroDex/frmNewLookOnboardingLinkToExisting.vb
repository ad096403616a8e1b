Imports AppSettings

Namespace WelroDex
Public Class frmNewLookOnboardingLinkToExisting
    Inherits frmOnboardingLinkToExisting

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Must follow InitializeComponent, which creates the new-look controls; before that call
        ' they are Nothing.
        ControlHelpers.ReplaceControl(btnLink, nbtDone)
        ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        ControlHelpers.ReplaceControl(lblAPIKey, nllblFlareAPIKey)
        ControlHelpers.ReplaceControl(txtAPIKey, nltxtAPIKey)

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
End Namespace
