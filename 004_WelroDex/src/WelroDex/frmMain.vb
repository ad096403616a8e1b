Namespace WelroDex
''' <summary>
''' The main form of the legacy look, which the start opens when the new look is off. The first
''' commit names it but holds no such form, so the legacy look opens the program's one main form,
''' with the alert list and alerts button the roster view keeps up to date on it.
''' </summary>
Public Class frmMain
    Inherits frmNewLookMain

    ''' <summary>The alerts of the roster shown (uctRosterAPIv2_0.UpdateAlertButton fills it).</summary>
    Public Alerts As New List(Of modAlert.clsAlertDetail)

    ''' <summary>The button whose caption counts the alerts.</summary>
    Public WithEvents btnAlerts As New Button
End Class
End Namespace
