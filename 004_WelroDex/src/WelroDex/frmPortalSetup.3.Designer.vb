Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Protected WithEvents chkShowOtherNames As System.Windows.Forms.CheckBox
    Protected WithEvents Label31 As System.Windows.Forms.Label
    Protected WithEvents Label30 As System.Windows.Forms.Label
    Protected WithEvents rd_Yes_Allowleave As System.Windows.Forms.RadioButton
    Protected WithEvents rd_No_Allowleave As System.Windows.Forms.RadioButton
    Protected WithEvents Label29 As System.Windows.Forms.Label
    Protected WithEvents Label28 As System.Windows.Forms.Label
    Protected WithEvents Label27 As System.Windows.Forms.Label
    Protected WithEvents Label26 As System.Windows.Forms.Label
    Protected WithEvents Label25 As System.Windows.Forms.Label
    Protected WithEvents Label24 As System.Windows.Forms.Label
    Protected WithEvents rd_Yes_Unavailability As System.Windows.Forms.RadioButton
    Protected WithEvents rd_No_Unavailability As System.Windows.Forms.RadioButton
    Protected WithEvents Label36 As System.Windows.Forms.Label
    Protected WithEvents Label35 As System.Windows.Forms.Label
    Protected WithEvents Label34 As System.Windows.Forms.Label
    Protected WithEvents Label33 As System.Windows.Forms.Label
    Protected WithEvents Label32 As System.Windows.Forms.Label
    Protected WithEvents Label42 As System.Windows.Forms.Label
    Protected WithEvents chkMultipleAuth As System.Windows.Forms.CheckBox
    Protected WithEvents txtAdminEmailsForLeave As System.Windows.Forms.TextBox
    Protected WithEvents Label41 As System.Windows.Forms.Label
    Protected WithEvents Label40 As System.Windows.Forms.Label
    Protected WithEvents chkEmailAdminLeave As System.Windows.Forms.CheckBox
    Protected WithEvents Label39 As System.Windows.Forms.Label
    Protected WithEvents Label38 As System.Windows.Forms.Label
    Protected WithEvents Label37 As System.Windows.Forms.Label
    Protected WithEvents Label49 As System.Windows.Forms.Label
    Protected WithEvents chkMultipleAuthDailyStf As System.Windows.Forms.CheckBox
    Protected WithEvents Label48 As System.Windows.Forms.Label
    Protected WithEvents txtAdminStaffnotes As System.Windows.Forms.TextBox
End Class
End Namespace
