Namespace WelroDex
Partial Class frmNewLookPayroll_API
    Inherits frmPayroll_API
    Friend WithEvents nlpMain As System.Windows.Forms.Panel
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents nbtExport As NewButton
    Friend WithEvents nlpReady As System.Windows.Forms.Panel
    Friend WithEvents nlpNotSubmitted As System.Windows.Forms.Panel
    Friend WithEvents nlpProcessed As System.Windows.Forms.Panel
    Friend WithEvents nlvReady As NewListView
    Friend WithEvents nlvNotSubmitted As NewListView
    Friend WithEvents nlvProcessed As NewListView
    Friend WithEvents ndtEnding As NewDateTimePicker
    Friend WithEvents nlbEnding As NewLabel
    Friend WithEvents nbtReallocate As NewButton
    Friend WithEvents pnlBelowTop As System.Windows.Forms.Panel
    Friend WithEvents nbtChangeOutputPath As NewButton
    Friend WithEvents ncoPrint As NewCombo
    Friend WithEvents nbtCompare As NewButton
    Friend WithEvents nbtRecalculate As NewButton
    Friend WithEvents nbtExportPartPeriod As NewButton
    Friend WithEvents nlpButtons1 As System.Windows.Forms.Panel
    Friend WithEvents nlpButtons2 As System.Windows.Forms.Panel
    Friend WithEvents nlpProgress As System.Windows.Forms.Panel
    Friend WithEvents npbProgress As NewProgressBar
    Friend WithEvents nlbProcess As NewLabel
    Friend WithEvents nbtnViewCalcs As NewButton
    Friend WithEvents chkNLEnableProcessing As NewCheckBox
End Class
End Namespace
