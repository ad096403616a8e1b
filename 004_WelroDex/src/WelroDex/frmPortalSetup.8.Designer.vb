Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Protected WithEvents PnlAllowStaff As System.Windows.Forms.Panel
    Protected WithEvents PnlEmailReceive As System.Windows.Forms.Panel
    Protected WithEvents pnlViewCompleteRoster As System.Windows.Forms.Panel
    Protected WithEvents pnlViewRoster As System.Windows.Forms.Panel
    Protected WithEvents Panel18 As System.Windows.Forms.Panel
    Protected WithEvents Panel19 As System.Windows.Forms.Panel
    Protected WithEvents pnlStaffCounts As System.Windows.Forms.Panel
    Protected WithEvents lblValidLogin As System.Windows.Forms.Label
    Protected WithEvents lblInvalidLogin As System.Windows.Forms.Label
    Protected WithEvents Label102 As System.Windows.Forms.Label
    Protected WithEvents Label103 As System.Windows.Forms.Label
    Protected WithEvents Label104 As System.Windows.Forms.Label
    Protected WithEvents pnlexpMaxStaffOnleave As System.Windows.Forms.Panel
    Protected WithEvents eMsgTxtemailaddressforadmin As System.Windows.Forms.Label
    Protected WithEvents eMsgtxtAdminstaffname As System.Windows.Forms.Label
    Protected WithEvents validateadminselect As System.Windows.Forms.Label
    Protected WithEvents pnlBtns As System.Windows.Forms.Panel
    Protected WithEvents tabMobileApp As System.Windows.Forms.TabPage
    Protected WithEvents lblMobileappRolePromptText As System.Windows.Forms.Label
    Protected WithEvents lblMobileappDeptPromptText As System.Windows.Forms.Label
    Protected WithEvents txtMobileappRolePromptText As System.Windows.Forms.TextBox
    Protected WithEvents txtMobileappDeptPromptText As System.Windows.Forms.TextBox
    Protected WithEvents chkShowPaidtimesOnApp As System.Windows.Forms.CheckBox
    Protected WithEvents chkShowClocktimesOnApp As System.Windows.Forms.CheckBox
    Protected WithEvents chkAllowBlankLocOnManualClock As System.Windows.Forms.CheckBox
    Protected WithEvents chkDoNotAllowManualClockin As System.Windows.Forms.CheckBox
    Protected WithEvents Label12 As System.Windows.Forms.Label
    Protected WithEvents Panel21 As System.Windows.Forms.Panel
    Protected WithEvents divEnablemobileapp As System.Windows.Forms.Panel
    Protected WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents pnlSetup As System.Windows.Forms.Panel
    Protected WithEvents chkAllowPrivateTravelRecording As System.Windows.Forms.CheckBox
    Protected WithEvents chkStaffShiftSwapRequests As WelroDex.uctGroupCheck
    Protected WithEvents txtPushEmpSwapRequestTo As System.Windows.Forms.TextBox
    Protected WithEvents txtEmailEmpSwapRequestTo As System.Windows.Forms.TextBox
    Protected WithEvents Label70 As System.Windows.Forms.Label
    Protected WithEvents Label13 As System.Windows.Forms.Label
    Protected WithEvents chkUpdateRosterforShiftSwap As System.Windows.Forms.CheckBox
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents Label77 As System.Windows.Forms.Label
    Protected WithEvents chkEnableClockAlerts As WelroDex.uctGroupCheck
    Protected WithEvents chkCheckClockins As WelroDex.uctGroupCheck
    Protected WithEvents txtLateClockPushTo As System.Windows.Forms.TextBox
    Protected WithEvents txtLateClockEmailTo As System.Windows.Forms.TextBox
    Protected WithEvents Label106 As System.Windows.Forms.Label

End Class
End Namespace
