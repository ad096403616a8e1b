Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class frmNewLookUserLoginAdd

    Private Sub frmNewLookUserLoginAdd_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.ActiveControl = ntbDisplay.C1TextBox1
    End Sub

    ''' <summary>
    ''' Runs on Shown, after Load, so brand colours replace the designer's White background; buttons
    ''' and title bar keep their own colours.
    ''' </summary>
    Public Sub UpdateBrandTheme() Handles Me.Shown

        Dim FGColour As Color
        Dim BGColour As Color

        FGColour = NewLook.Colours.modNewLookColours.REBRAND_FG
        BGColour = NewLook.Colours.modNewLookColours.REBRAND_BG

        Me.BackColor = BGColour

        nlbDisplayName.BackColor = BGColour
        nlbDisplayName.ForeColor = FGColour

        nlbEmailAddress.BackColor = BGColour
        nlbEmailAddress.ForeColor = FGColour

        ' Password controls and nllAtBridaTo start hidden; colouring them now keeps them matching
        ' once shown.
        nlbPassword.BackColor = BGColour
        nlbPassword.ForeColor = FGColour

        nllAtBridaTo.BackColor = BGColour
        nllAtBridaTo.ForeColor = FGColour

        ntbDisplay.BackColor = BGColour
        ntbDisplay.ForeColor = FGColour

        ntbEmail.BackColor = BGColour
        ntbEmail.ForeColor = FGColour

        ntbPassword.BackColor = BGColour
        ntbPassword.ForeColor = FGColour

    End Sub

    ''' <summary>
    ''' The new-look login form in add, edit or engineer mode, as frmUserLoginAdd's constructor:
    ''' the base controls, then this form's own, then the mode set up by Initialise.
    ''' </summary>
    Public Sub New(ByVal ForSysEngineer As Boolean, ByVal ForEdit As Boolean, ByVal EditDisplayName As String, ByVal EditEmailAddress As String)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' As in frmNewLookAddSite: the base form's handlers and Initialise follow each control to its restyled one.
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(txtDisplay, ntbDisplay)
        AppSettings.ControlHelpers.ReplaceControl(txtEmail, ntbEmail)
        AppSettings.ControlHelpers.ReplaceControl(txtPassword, ntbPassword)
        AppSettings.ControlHelpers.ReplaceControl(lblPassword, nlbPassword)
        AppSettings.ControlHelpers.ReplaceControl(lblAtBridaTo, nllAtBridaTo)

        Initialise(ForSysEngineer, ForEdit, EditDisplayName, EditEmailAddress)
    End Sub
End Class
End Namespace
