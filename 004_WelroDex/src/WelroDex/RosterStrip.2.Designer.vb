Namespace WelroDex
Partial Class RosterStrip
    Inherits System.Windows.Forms.UserControl
#Region " Component Designer generated code "

    Friend WithEvents tsmiClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiUntilTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiInsertIntoShift As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
End Namespace
