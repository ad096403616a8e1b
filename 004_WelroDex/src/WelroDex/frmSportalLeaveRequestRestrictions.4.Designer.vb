Namespace WelroDex
Partial Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

    Public WithEvents pnlDeptLimitsTop As System.Windows.Forms.Panel
    Public WithEvents pnlDeptEmailsWrapper As System.Windows.Forms.Panel
    Public WithEvents pnlDeptEmailControls As System.Windows.Forms.Panel
    Public WithEvents Panel8 As System.Windows.Forms.Panel
    Public WithEvents chkUseDeptLimits As WelroDex.uctGroupCheck
    Public WithEvents chkLimitPerDay As WelroDex.uctGroupCheck
    Public WithEvents chkShowOnCal As WelroDex.uctGroupCheck
    Public WithEvents chkUseDeptEmails As WelroDex.uctGroupCheck
    Public WithEvents tpLeaveApprovalActions As System.Windows.Forms.TabPage
    Public WithEvents grdApprovalActions As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents ChkdoNotAllowRequestsIntoFinalisedRoster As System.Windows.Forms.CheckBox
    Public WithEvents uchkSendAdminEmails As WelroDex.uctGroupCheck
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents btnSetPubHol As System.Windows.Forms.Button
    Friend WithEvents btnSetWeekend As System.Windows.Forms.Button
    Friend WithEvents cmbWeekendActions As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbPayGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents ckHideUnhideNtBookable As System.Windows.Forms.CheckBox
    Friend WithEvents chkHideLeaveReqIfbooked As System.Windows.Forms.CheckBox
End Class
End Namespace
