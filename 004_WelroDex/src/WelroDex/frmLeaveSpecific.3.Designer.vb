Namespace WelroDex
Partial Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents cboStaff As WelroDex.uctSortedCombo
    Public WithEvents vscMain As System.Windows.Forms.VScrollBar
    Public WithEvents lblDailyHours As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents butCancel As System.Windows.Forms.Button
    Public WithEvents pnlleave As System.Windows.Forms.Panel
    Public WithEvents cboDepts As WelroDex.uctSortedCombo
    Public WithEvents lblDepts As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblLastPay As System.Windows.Forms.Label
    Public WithEvents grdLeaveInfo As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents _lblwarning As System.Windows.Forms.Label
    Public WithEvents butClearWeekends As System.Windows.Forms.Button
    Public WithEvents butClearPHols As System.Windows.Forms.Button
    Public WithEvents btnClearAll As System.Windows.Forms.Button
    Public WithEvents btnAddFromTemplate As System.Windows.Forms.Button
    Public WithEvents Panel1 As System.Windows.Forms.Panel
End Class
End Namespace
