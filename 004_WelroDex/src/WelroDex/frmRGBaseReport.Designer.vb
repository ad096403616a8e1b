Namespace WelroDex
Partial Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlInstructions As System.Windows.Forms.Panel
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnFinished As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Public WithEvents C1TabControl As C1.Win.C1Command.C1DockingTab
    Friend WithEvents pnlstatus As System.Windows.Forms.Panel
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents ReportProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblReportId As System.Windows.Forms.Label
    Friend WithEvents LBLRLBL As System.Windows.Forms.Label
    Friend WithEvents scReport As System.Windows.Forms.SplitContainer
    Friend WithEvents _ReportGroup As FlexGroupControl
    Friend WithEvents ToolTips2 As System.Windows.Forms.ToolTip
    Friend WithEvents btnSaveCustom As System.Windows.Forms.Button
    Friend WithEvents cmbCustomReports As System.Windows.Forms.ComboBox
    Friend WithEvents lblusecustomformatting As System.Windows.Forms.Label
    Friend WithEvents btnRemoveCustom As System.Windows.Forms.Button
    Friend WithEvents mnuReport As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TotalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AverageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
