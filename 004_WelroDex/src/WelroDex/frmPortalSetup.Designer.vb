Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Protected WithEvents tbsPortalSetup As System.Windows.Forms.TabControl
    ' Pages, panels and inputs the setup code shows, hides and reads beside the ones above.
    Protected WithEvents tabEmployeeSetup As System.Windows.Forms.TabPage
    Protected WithEvents tabManagementSetup As System.Windows.Forms.TabPage
    Protected WithEvents tabProcessingtypes As System.Windows.Forms.TabPage
    Protected WithEvents TAbStaff As System.Windows.Forms.TabPage
    Protected WithEvents tabRestore As System.Windows.Forms.TabPage
    Protected WithEvents Tabconnection As System.Windows.Forms.TabPage
    Protected WithEvents tabReview As System.Windows.Forms.TabPage
    Protected WithEvents pnlEmailDetails As System.Windows.Forms.Panel
    Protected WithEvents pnlBackDateLeave As System.Windows.Forms.Panel
    Protected WithEvents pnlSetupDetails As System.Windows.Forms.Panel
    Protected WithEvents pnlDelegates As System.Windows.Forms.Panel
    Protected WithEvents Admin_Details_Div As System.Windows.Forms.Panel
    Protected WithEvents Leave_Div As System.Windows.Forms.Panel
    Protected WithEvents StaffNotes_Div As System.Windows.Forms.Panel
    Protected WithEvents EmailStaffNotes_Div As System.Windows.Forms.Panel
    Protected WithEvents StaffNotesEmailList_Div As System.Windows.Forms.Panel
    Protected WithEvents MultipleListenerList_Div As System.Windows.Forms.Panel
    Protected WithEvents DailyStfListenerList_Div As System.Windows.Forms.Panel
    Protected WithEvents lblHelp As System.Windows.Forms.Label
    Protected WithEvents updMaxLeavePerDay As System.Windows.Forms.NumericUpDown
    Protected WithEvents updMaxLeaveCountForDay As System.Windows.Forms.NumericUpDown
    Protected WithEvents flexexpenseTypes As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents TxtNoLogin As System.Windows.Forms.TextBox
    Protected WithEvents txtWithLogin As System.Windows.Forms.TextBox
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
