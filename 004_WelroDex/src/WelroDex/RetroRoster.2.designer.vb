Namespace WelroDex
Partial Class RetroRoster
    Inherits System.Windows.Forms.Form

    Friend WithEvents grdWeek1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmbroster As System.Windows.Forms.ComboBox
    Friend WithEvents SplitContOuter As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContWeeks As System.Windows.Forms.SplitContainer
    Friend WithEvents grdWeek2 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grdStaff As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grdLegend As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmdprintgrid As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents _Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbDepts As System.Windows.Forms.ComboBox
    Friend WithEvents cxtMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDepts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents D1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRoles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents R1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
