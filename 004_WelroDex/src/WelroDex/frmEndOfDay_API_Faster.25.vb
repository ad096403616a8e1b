Imports WelroDex.clGroups
Imports System.Drawing.Drawing2D
Imports WelroDex.ClockTimeUtilsv2_0.modAPIClockTimev2_0
Imports SolriNia
Imports WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0
Imports ObsaTo.Core.Timesheet
Imports ObsaTo.Core
Imports WelroDex.MessageBox.modMessageBox

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits Form

End Class
End Namespace
