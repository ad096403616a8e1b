Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookReports : Inherits WelroDex.frmConsolidatedReports2

    'Required by the Windows Form Designer
    Private Components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Components IsNot Nothing Then
                    Components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents pnlMain As Panel
    Friend WithEvents pnlTop As Panel
    Friend WithEvents pnlBelowTop As Panel
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nlpReports As Panel
    Friend WithEvents nbtReport_0 As WelroDex.NewButton
    Friend WithEvents nbtReport_19 As WelroDex.NewButton
    Friend WithEvents nbtReport_17 As WelroDex.NewButton
    Friend WithEvents nbtReport_15 As WelroDex.NewButton
    Friend WithEvents nbtReport_13 As WelroDex.NewButton
    Friend WithEvents nbtReport_11 As WelroDex.NewButton
    Friend WithEvents nbtReport_9 As WelroDex.NewButton
    Friend WithEvents nbtReport_7 As WelroDex.NewButton
    Friend WithEvents nbtReport_5 As WelroDex.NewButton
    Friend WithEvents nbtReport_3 As WelroDex.NewButton
    Friend WithEvents nbtReport_1 As WelroDex.NewButton
    Friend WithEvents nbtReport_18 As WelroDex.NewButton
    Friend WithEvents nbtReport_16 As WelroDex.NewButton
    Friend WithEvents nbtReport_14 As WelroDex.NewButton
    Friend WithEvents nbtReport_12 As WelroDex.NewButton
    Friend WithEvents nbtReport_10 As WelroDex.NewButton
    Friend WithEvents nbtReport_8 As WelroDex.NewButton
    Friend WithEvents nbtReport_6 As WelroDex.NewButton
    Friend WithEvents nbtReport_4 As WelroDex.NewButton
    Friend WithEvents nbtReport_2 As WelroDex.NewButton
    Friend WithEvents NewButton1 As WelroDex.NewButton
    Friend WithEvents ntbSearch As WelroDex.NewTextBox
End Class
End Namespace
