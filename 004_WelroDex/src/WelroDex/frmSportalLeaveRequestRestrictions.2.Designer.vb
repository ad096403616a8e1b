Namespace WelroDex
Partial Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

    Public WithEvents pnlButton As System.Windows.Forms.Panel
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents grdExclusions As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents dtTo As System.Windows.Forms.DateTimePicker
    Public WithEvents dtFrom As System.Windows.Forms.DateTimePicker
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblSelect As System.Windows.Forms.Label
    Public WithEvents chkLeaveRoles As System.Windows.Forms.CheckedListBox
    Public WithEvents btnAddDays As System.Windows.Forms.Button
    Public WithEvents btnRemove As System.Windows.Forms.Button
    Public WithEvents lbldeleted As System.Windows.Forms.Label
    Public WithEvents lblclash As System.Windows.Forms.Label
    Public WithEvents NewLabel As System.Windows.Forms.Label
    Public WithEvents btnReloadDates As System.Windows.Forms.Button
    Public WithEvents btnOk As System.Windows.Forms.Button
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents pnlDateRestrictions As System.Windows.Forms.Panel
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents tcRestrict As System.Windows.Forms.TabControl
    Public WithEvents tpMaxStaff As System.Windows.Forms.TabPage
    Public WithEvents updMaxPerDay As System.Windows.Forms.NumericUpDown
    Public WithEvents grdDeptLimits As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents tpDateRestrict As System.Windows.Forms.TabPage
    Public WithEvents tpEmailNotifications As System.Windows.Forms.TabPage
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents txtLeaveEmail As System.Windows.Forms.TextBox
End Class
End Namespace
