Namespace WelroDex
Partial Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form

    Protected WithEvents pnlFilters As System.Windows.Forms.Panel
    Protected WithEvents pnlStaff As System.Windows.Forms.Panel
    Protected WithEvents cmbstaff As System.Windows.Forms.ComboBox
    Protected WithEvents Label3 As System.Windows.Forms.Label
    Protected WithEvents pnlDepts As System.Windows.Forms.Panel
    Protected WithEvents cmbDeptFilter As ucChkcombo
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents pnlbuttons As System.Windows.Forms.Panel
    Protected WithEvents btnClose As System.Windows.Forms.Button
    Protected WithEvents butClearLeaves As System.Windows.Forms.Button
    Protected WithEvents pnlRequests As System.Windows.Forms.Panel
    Protected WithEvents tcRequests As System.Windows.Forms.TabControl
    Protected WithEvents tpPending As System.Windows.Forms.TabPage
    Protected WithEvents grdRequests As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents tpConfirmedOrDeclined As System.Windows.Forms.TabPage
    Protected WithEvents grdConfirmedDeclinedRequests As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents pnlRequestActions As System.Windows.Forms.Panel
    Protected WithEvents btnPrint As System.Windows.Forms.Button
    Protected WithEvents butDecline As System.Windows.Forms.Button
    Protected WithEvents butApprove As System.Windows.Forms.Button
    Protected WithEvents pnlRequestTopbuttons As System.Windows.Forms.Panel
    Protected WithEvents btnShowCollisions As System.Windows.Forms.Button
End Class
End Namespace
