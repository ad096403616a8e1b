' Presents the login dialog with new-look controls. The constructor passes the three login
' settings to the base form, then swaps each base control for its counterpart on this form. Once
' the form is shown, the rebrand colours are painted onto the swapped-in labels and boxes, and in
' dark mode onto the check box.
Imports WelroDex.NewLook.Colours

Namespace LoginDialogs
Class LoginForm

    ''' <summary>
    ''' The new-look login: the login's settings as the plain form takes them, with this form's
    ''' own controls.
    ''' </summary>
    Public Sub New(ByVal pbDoLogin As Boolean, ByVal pbAllowSiteSwitch As Boolean, ByVal pbRememberLogin As Boolean)
        ' Runs first, so the base form's controls already exist when the replacements below are
        ' made.
        MyBase.New(pbDoLogin, pbAllowSiteSwitch, pbRememberLogin)
        InitializeComponent()
        ' As in frmNewLookSetupMachine: the login's handlers follow each control to its restyled one.
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(cboUsername, ncoUsername)
        AppSettings.ControlHelpers.ReplaceControl(txtPassword, ntbPassword)
        AppSettings.ControlHelpers.ReplaceControl(lnkForgot, nllForgotPassword)
        AppSettings.ControlHelpers.ReplaceControl(chkTSAutoAuth, nckTSAuthAuth)
        AppSettings.ControlHelpers.ReplaceControl(cboAction, ncoAction)
        AppSettings.ControlHelpers.ReplaceControl(lblUsername, NewlblUsername)
        AppSettings.ControlHelpers.ReplaceControl(Label2, NewLabel3)
    End Sub

    Private Sub LoginForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Raising and then dropping TopMost brings the dialog to the front once, without keeping
        ' it above other windows afterwards.
        Me.TopMost = True
        Me.TopMost = False
    End Sub

    Public Sub ApplyRebrandTheme()
        Me.BackColor = modNewLookColours.REBRAND_BG
        Me.NewLabel3.BackColor = modNewLookColours.REBRAND_BG
        Me.NewLabel3.ForeColor = modNewLookColours.REBRAND_FG
        Me.NewlblUsername.BackColor = modNewLookColours.REBRAND_BG
        Me.NewlblUsername.ForeColor = modNewLookColours.REBRAND_FG
        Me.ncoUsername.BackColor = modNewLookColours.REBRAND_BG
        Me.ncoUsername.ForeColor = modNewLookColours.REBRAND_FG
        Me.ntbPassword.BackColor = modNewLookColours.REBRAND_BG
        Me.ntbPassword.ForeColor = modNewLookColours.REBRAND_FG
        ' The check box takes the rebrand colours only in dark mode; otherwise it keeps the
        ' colours it already had.
        If WelroDex._comodMain.UseRebrandDarkMode() Then
            Me.nckTSAuthAuth.BackColor = modNewLookColours.REBRAND_BG
            Me.nckTSAuthAuth.ForeColor = modNewLookColours.REBRAND_FG
        End If
    End Sub

#Region " New Theme "

    ''' <summary>
    ''' Colours are applied at Shown, after Load and after the control swaps made in the
    ''' constructor.
    ''' </summary>
    Private Sub LoginForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.ApplyRebrandTheme()
    End Sub

#End Region

End Class
End Namespace
