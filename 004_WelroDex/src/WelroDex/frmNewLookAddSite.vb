' Site-entry dialog that keeps the base form's logic but routes username and install-code reads,
' writes, focus and the completeness check to this form's own text boxes through overridden hooks.
Namespace WelroDex
Public Class frmNewLookAddSite
    Inherits frmAddSite

    Public Sub New(ExistingSiteNames As List(Of String))
        MyBase.New(ExistingSiteNames)

        InitializeComponent()

        ' Runs after InitializeComponent, so the designer-created replacement controls exist
        ' before they are passed in alongside the base controls.
        Global.AppSettings.ControlHelpers.ReplaceControl(Me.btnOK, Me.nbtDone)
        Global.AppSettings.ControlHelpers.ReplaceControl(Me.btnCancel, Me.nbtCancel)
        Global.AppSettings.ControlHelpers.ReplaceControl(Me.txtDisplayName, Me.ntbDisplay)
    End Sub
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Protected Overrides Sub SetUsername(Username As String)
        Me.ntbUsername.Text = Username
    End Sub

    Protected Overrides Sub SetInstallCode(InstallCode As String)
        Me.ntbOriginal.Text = InstallCode
    End Sub

    Protected Overrides Function GetUsername() As String
        ' Surrounding whitespace is trimmed, unlike the install code below, which is returned as
        ' typed.
        Return Me.ntbUsername.Text.Trim
    End Function

    Protected Overrides Function GetInstallCode() As String
        Return Me.ntbInstallCode.Text
    End Function
    Protected Overrides Function MaskFull() As Boolean
        ' Full only when the mask's effective text is exactly 19 characters long.
        Return Me.ntbInstallCode.EditMaskEffectiveText.Length = 19
    End Function
    Protected Overrides Sub SetFocusOnUsername()
        Me.ntbUsername.Focus()
    End Sub

    Protected Overrides Sub SetFocusOnInstallCode()
        Me.ntbInstallCode.Focus()
    End Sub
End Class
End Namespace
