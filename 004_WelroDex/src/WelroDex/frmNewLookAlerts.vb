Imports AppSettings

Namespace WelroDex
''' <summary>
''' The base list and close button stay hidden; styled replacements take their place.
''' </summary>
Public Class frmNewLookAlerts
    Inherits frmAlerts

    Sub New(ByVal Alerts As List(Of modAlert.clsAlertDetail))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Call ControlHelpers.CopyListViewSettings(lvwAlerts, nlvAlerts, True)
        Call ControlHelpers.ReplaceControl(btnClose, nbtDone)
        Call Initialise(Alerts)
    End Sub

End Class
End Namespace
