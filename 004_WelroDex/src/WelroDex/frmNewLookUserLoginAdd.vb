Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class frmNewLookUserLoginAdd

    Private Sub frmNewLookUserLoginAdd_Load(sender As Object, e As EventArgs) Handles Me.Load
        ntbDisplay.Focus()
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

End Class
End Namespace
