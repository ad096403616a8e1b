' Builds a variant of the provisioning onboarding form: after the base form's controls exist, the
' constructor pairs each inherited button, text box and the state combo box with a counterpart
' through ReplaceControl, and handles the super fund list separately by copying its list view
' settings.
Namespace WelroDex
Public Class frmNewLookProvisionOnboarding
    Inherits frmProvisionOnboarding

    Sub New()
        InitializeComponent()

        ' InitializeComponent runs first, so both controls in each pair are set up before they are
        ' passed here.
        AppSettings.ControlHelpers.ReplaceControl(btnProvision, nbtProvision)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(txtFirstName, ntbFirstName)
        AppSettings.ControlHelpers.ReplaceControl(txtLastName, ntbLastName)
        AppSettings.ControlHelpers.ReplaceControl(txtCompanyName, ntbCompanyName)
        AppSettings.ControlHelpers.ReplaceControl(txtPhoneNumber, ntbPhoneNumber)
        AppSettings.ControlHelpers.ReplaceControl(txtABN, ntbABN)
        AppSettings.ControlHelpers.ReplaceControl(txtAddressLine1, ntbAddressLine1)
        AppSettings.ControlHelpers.ReplaceControl(txtAddressLine2, ntbAddressLine2)
        AppSettings.ControlHelpers.ReplaceControl(txtCity, ntbCity)
        AppSettings.ControlHelpers.ReplaceControl(cbState, ncbState)
        AppSettings.ControlHelpers.ReplaceControl(txtPostcode, ntbPostcode)
        AppSettings.ControlHelpers.ReplaceControl(txtSuperFundFilter, nltxtFilterSuperFunds)
        ' The super fund list is the only control that goes through CopyListViewSettings rather
        ' than ReplaceControl.
        AppSettings.ControlHelpers.CopyListViewSettings(lvwSuperFunds, nlListSuperFunds, True)
    End Sub

End Class
End Namespace
