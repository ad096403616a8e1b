Namespace WelroDex
    Partial Class frmEndOfDay_API_Faster
        Inherits System.Windows.Forms.Form

        Public WithEvents pnlNoDoubleClick As System.Windows.Forms.Panel
        Public WithEvents lblAccruals As System.Windows.Forms.Label
        Public WithEvents pnlStaffAccruals As System.Windows.Forms.Panel
        Public WithEvents grpStaffAccruals As System.Windows.Forms.GroupBox
        Public WithEvents pnlTimes As System.Windows.Forms.Panel
        Public WithEvents vscMain As System.Windows.Forms.VScrollBar
        Public WithEvents tipMain As System.Windows.Forms.ToolTip
        Public WithEvents tmrHidePanel As System.Windows.Forms.Timer
        Public WithEvents grdSales As System.Windows.Forms.DataGridView
        Public WithEvents radOnlyShowExceptions As System.Windows.Forms.RadioButton
        Public WithEvents radHideNoPay As System.Windows.Forms.RadioButton
        Public WithEvents radShowAllStaff As System.Windows.Forms.RadioButton
        Public WithEvents grpShow As System.Windows.Forms.GroupBox
        Public WithEvents btnReloadSales As System.Windows.Forms.Button
        Public WithEvents pnlHeadings As System.Windows.Forms.Panel
        Public WithEvents grpNotes As System.Windows.Forms.GroupBox
        Public WithEvents txtNotes As System.Windows.Forms.TextBox
        Public WithEvents pnlNavigate As System.Windows.Forms.Panel
        Public WithEvents chkHideRoleDept As System.Windows.Forms.CheckBox
        Public WithEvents btnLockDay As System.Windows.Forms.Button
    End Class
End Namespace
