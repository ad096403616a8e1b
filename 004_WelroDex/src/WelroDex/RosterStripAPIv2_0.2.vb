#Region "Imports"

Imports WelroDex.ObsaTo.BridaToAPI_PayServiceRefv2_1
Imports System.Timers

#End Region

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

#Region "Events"

#End Region

End Class
End Namespace
