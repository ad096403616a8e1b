Namespace WelroDex
Partial Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblavg As System.Windows.Forms.Label
    Friend WithEvents lblSum As System.Windows.Forms.Label
    Friend WithEvents lblavglbl As System.Windows.Forms.Label
    Friend WithEvents lblsumlbl As System.Windows.Forms.Label
    Friend WithEvents lblcntlbl As System.Windows.Forms.Label
    Friend WithEvents CopySelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopySelectionWithHeadingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyTheReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnhideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkSaveValues As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveRunTimeSettings As System.Windows.Forms.CheckBox
    Friend WithEvents btnUseDefaultSelections As System.Windows.Forms.Button
    Friend WithEvents tmrHideSites As System.Windows.Forms.Timer
    Friend WithEvents nlpnlButtons As System.Windows.Forms.Panel
    Friend WithEvents nlpnlGrdTotal As System.Windows.Forms.Panel
    Friend WithEvents nlpnlstart As System.Windows.Forms.Panel
    Friend WithEvents nlbtnPrevious As NewButton
    Friend WithEvents nlbtnstart As NewButton
    Friend WithEvents nlpnlFinished As System.Windows.Forms.Panel
    Friend WithEvents nlbtnFinished As NewButton
    Friend WithEvents nlbtnNext As NewButton
    Friend WithEvents nlPnlPrint As System.Windows.Forms.Panel
    Friend WithEvents nlbtnPrint As NewButton
    Friend WithEvents nlbtnPrintPreview As NewButton
    Friend WithEvents nlbtnExport As NewButton
    Friend WithEvents nlchkLandscape As NewCheckBox
    Friend WithEvents nlchkShrinkToFit As NewCheckBox
    Friend WithEvents nlpnlCloseButton As System.Windows.Forms.Panel
    Friend WithEvents nlbtnClose As NewButton
    Friend WithEvents nlbtnUseDefaultSelections As NewButton
    Friend WithEvents FreezeColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
