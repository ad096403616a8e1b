Namespace WelroDex
Partial Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents HideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PageBreakToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents lblpb As System.Windows.Forms.Label
    Public WithEvents _fppagebreaks As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rdTotalsBottom As System.Windows.Forms.RadioButton
    Friend WithEvents rdTotalsTop As System.Windows.Forms.RadioButton
    Public WithEvents ReportTab As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents mnuGroups As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnCustomisation As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlstart As System.Windows.Forms.Panel
    Friend WithEvents pnlFinished As System.Windows.Forms.Panel
    Friend WithEvents pnlPrint As System.Windows.Forms.Panel
    Friend WithEvents pnlCloseButton As System.Windows.Forms.Panel
    Friend WithEvents chkShrinkToFit As System.Windows.Forms.CheckBox
    Friend WithEvents chkLandscape As System.Windows.Forms.CheckBox
    Friend WithEvents chkSharewithOthers As System.Windows.Forms.CheckBox
    Public WithEvents btnPrintPreview As System.Windows.Forms.Button
    Public WithEvents btnPrint As System.Windows.Forms.Button
    Public WithEvents btnExport As System.Windows.Forms.Button
    Public WithEvents tsCustomisation As System.Windows.Forms.ToolStrip
    Public WithEvents _pnltotals As System.Windows.Forms.Panel
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents pnlGrdTotal As System.Windows.Forms.Panel
    Friend WithEvents lblTotRows As System.Windows.Forms.Label
    Friend WithEvents lblrclbl As System.Windows.Forms.Label
    Friend WithEvents lblcount As System.Windows.Forms.Label

End Class
End Namespace
