Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class frmNewLookCheckAccruals
    Inherits frmCheckAccruals
    Public Sub New(ByVal rstUse As clRoster, ByVal ForDepts As List(Of String))
        MyBase.New(rstUse, ForDepts)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        AppSettings.ControlHelpers.ReplaceControl(btnClose, nbtDone)
        ' Must follow InitializeComponent, which creates nbtDone, nbtPrint and nlvAccrial; before
        ' that call they are Nothing.
        AppSettings.ControlHelpers.ReplaceControl(btnPrintAccruals, nbtPrint)
        AppSettings.ControlHelpers.CopyListViewSettings(lvwAccruals, nlvAccrial, True)
    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub UpdateBrandTheme()
        BackColor = modNewLookColours.REBRAND_BG

        nlvAccrial.BackColor = modNewLookColours.REBRAND_BG
    End Sub
    ''' <summary>
    ''' Runs on Load, so forms built with either constructor take the brand colours.
    ''' </summary>
    Private Sub UpdateTheme() Handles MyBase.Load
        UpdateBrandTheme()

    End Sub
End Class
End Namespace
