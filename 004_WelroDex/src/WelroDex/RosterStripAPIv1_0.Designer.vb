Namespace WelroDex
Partial Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents tsmiPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssUntil As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmiUntilTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiUntilClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiUntilRequired As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiInsertRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCopyAcross As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiInsertIntoShift As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tstbSearchSeperator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tstbSearch As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsmiFromOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiOpenUntilClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiOpenUntilRequired As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmiFromFirstPatient As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
