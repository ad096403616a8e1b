Namespace WelroDex
Partial Class frmLeave
    Inherits System.Windows.Forms.Form

    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents _calMain As WelroDex.uctCalendar
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents butClearLeaves As System.Windows.Forms.Button
    Public WithEvents TabControl1 As System.Windows.Forms.TabControl
    Public WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents grdStaff As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents tpRequests As System.Windows.Forms.TabPage
    Public WithEvents grdRequests As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents butDecline As System.Windows.Forms.Button
    Public WithEvents butApprove As System.Windows.Forms.Button
    Public WithEvents butapproveandbook As System.Windows.Forms.Button
    Public WithEvents butRefreshRequests As System.Windows.Forms.Button
    Public WithEvents Panel2 As System.Windows.Forms.Panel
End Class
End Namespace
