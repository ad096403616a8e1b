Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Protected WithEvents tbsPortalSetup As System.Windows.Forms.TabControl
    Protected WithEvents tabWelcome As System.Windows.Forms.TabPage
    Protected WithEvents tabSecurity As System.Windows.Forms.TabPage
    Protected WithEvents tabExpressSelection As System.Windows.Forms.TabPage
    Protected WithEvents tabRosters As System.Windows.Forms.TabPage
    Protected WithEvents tabLeave As System.Windows.Forms.TabPage
    Protected WithEvents tabUnavailability As System.Windows.Forms.TabPage
    Protected WithEvents tabEmailDetails As System.Windows.Forms.TabPage
    Protected WithEvents tabDailyStaffNotes As System.Windows.Forms.TabPage
    Protected WithEvents tabSiteInformation As System.Windows.Forms.TabPage
    Protected WithEvents tabSetupConfirmation As System.Windows.Forms.TabPage
    Protected WithEvents tabActive As System.Windows.Forms.TabPage
    Protected WithEvents tabFinished As System.Windows.Forms.TabPage
    Protected WithEvents butFirst As System.Windows.Forms.Button
    Protected WithEvents butback As System.Windows.Forms.Button
    Protected WithEvents butnext As System.Windows.Forms.Button
    Protected WithEvents butLast As System.Windows.Forms.Button
    Protected WithEvents Panel2 As System.Windows.Forms.Panel
    Protected WithEvents rdAdvanced As System.Windows.Forms.RadioButton
    Protected WithEvents rdExpress As System.Windows.Forms.RadioButton
    Protected WithEvents pnlSelectSetup As System.Windows.Forms.Panel
    Protected WithEvents lblSitename As System.Windows.Forms.Label
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents lblSelectedSetup As System.Windows.Forms.Label
End Class
End Namespace
