' Builds the form from its designer layout, hands each of fourteen designer buttons and a paired
' control to a shared helper, then runs the form's own setup for the given area.
Namespace WelroDex
Public Class frmNewLookPubHolsDownload

    Public Sub New(ByVal Area As String)
        MyBase.New()
        InitializeComponent()

        ' Keep these calls after InitializeComponent, which in Windows Forms creates the
        ' designer's controls; before it, these fields would still be Nothing.
        AppSettings.ControlHelpers.ReplaceControl(btnACT, nbtACT)
        AppSettings.ControlHelpers.ReplaceControl(btnNSW, nbtNSW)
        AppSettings.ControlHelpers.ReplaceControl(btnNTAlice, nbtNTAliceSprings)
        AppSettings.ControlHelpers.ReplaceControl(btnNTTennant, nbtNTTennantCreek)
        AppSettings.ControlHelpers.ReplaceControl(btnQLDInclShow, nbtQLDincShow)
        AppSettings.ControlHelpers.ReplaceControl(btnQLDExclShow, nbtQLDexcShow)
        AppSettings.ControlHelpers.ReplaceControl(btnSA, nbtSA)
        AppSettings.ControlHelpers.ReplaceControl(btnTasInclRegatta, nbtTASincRegatta)
        AppSettings.ControlHelpers.ReplaceControl(btnTasExclRegatta, nbtTASExcRegatta)
        AppSettings.ControlHelpers.ReplaceControl(btnVic, nbtVIC)
        AppSettings.ControlHelpers.ReplaceControl(btnWAPHWeekend, nbtWAPHWeekend)
        AppSettings.ControlHelpers.ReplaceControl(btnWAPHWeekday, nbtWAPHWeekday)
        AppSettings.ControlHelpers.ReplaceControl(btnNZ, nbtNZ)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)

        ' Initialise runs last, so the area is applied only after every replacement above has been
        ' made.
        Initialise(Area)

    End Sub

End Class
End Namespace
