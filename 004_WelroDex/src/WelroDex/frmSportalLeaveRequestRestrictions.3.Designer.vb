Namespace WelroDex
Partial Class frmSportalLeaveRequestRestrictions
  Inherits System.Windows.Forms.Form

  Public WithEvents Label8 As System.Windows.Forms.Label
  Public WithEvents grdEmailNotifications As C1.Win.C1FlexGrid.C1FlexGrid
  Public WithEvents tpvisibility As System.Windows.Forms.TabPage
  Public WithEvents grdAccrualCodes As C1.Win.C1FlexGrid.C1FlexGrid
  Public WithEvents grdLeaveCodes As C1.Win.C1FlexGrid.C1FlexGrid
  Public WithEvents pnlDeptLimits As System.Windows.Forms.Panel
  Public WithEvents Label9 As System.Windows.Forms.Label
  Public WithEvents pnlDeptLeaveEmails As System.Windows.Forms.Panel
  Public WithEvents Label10 As System.Windows.Forms.Label
  Public WithEvents scVisibility As System.Windows.Forms.SplitContainer
  Public WithEvents Label11 As System.Windows.Forms.Label
  Public WithEvents Label12 As System.Windows.Forms.Label
  Public WithEvents btnRefreshLimits As System.Windows.Forms.Button
  Public WithEvents btnRefreshDeptEmails As System.Windows.Forms.Button
  Public WithEvents btnLoadVisibility As System.Windows.Forms.Button
  Public WithEvents Label13 As System.Windows.Forms.Label
  Public WithEvents Label14 As System.Windows.Forms.Label
  Public WithEvents cboShowOnCal As System.Windows.Forms.ComboBox
  Public WithEvents pnlExcludeFromCap As System.Windows.Forms.Panel
  Public WithEvents grdCapExclusions As C1.Win.C1FlexGrid.C1FlexGrid
  Public WithEvents Label16 As System.Windows.Forms.Label
  Public WithEvents scRestrictCountPanels As System.Windows.Forms.SplitContainer
  Public WithEvents Panel1 As System.Windows.Forms.Panel
  Public WithEvents Panel2 As System.Windows.Forms.Panel
  Public WithEvents Panel3 As System.Windows.Forms.Panel
  Public WithEvents Panel4 As System.Windows.Forms.Panel
  Public WithEvents pnlDeptLimitsWrapper As System.Windows.Forms.Panel
  Public WithEvents pnlDeptLimitsControlPanel As System.Windows.Forms.Panel

End Class
End Namespace
