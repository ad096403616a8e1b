Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Protected WithEvents rd_Yes_Setup_Admin_Now As System.Windows.Forms.RadioButton
    Protected WithEvents rd_No_Setup_Admin_Now As System.Windows.Forms.RadioButton
    Protected WithEvents Label14 As System.Windows.Forms.Label
    Protected WithEvents lblSkipSetup As System.Windows.Forms.Label
    Protected WithEvents lblNoNeedSetup As System.Windows.Forms.Label
    Protected WithEvents CurrentAdminCountDiv As System.Windows.Forms.Label
    Protected WithEvents Label10 As System.Windows.Forms.Label
    Protected WithEvents Label9 As System.Windows.Forms.Label
    Protected WithEvents Label8 As System.Windows.Forms.Label
    Protected WithEvents Label7 As System.Windows.Forms.Label
    Protected WithEvents Label6 As System.Windows.Forms.Label
    Protected WithEvents Label5 As System.Windows.Forms.Label
    Protected WithEvents Label4 As System.Windows.Forms.Label
    Protected WithEvents Label15 As System.Windows.Forms.Label
    Protected WithEvents rd_NON_Staffmember_Asadmin As System.Windows.Forms.RadioButton
    Protected WithEvents rd_Staffmember_Asadmin As System.Windows.Forms.RadioButton
    Protected WithEvents Label18 As System.Windows.Forms.Label
    Protected WithEvents Label17 As System.Windows.Forms.Label
    Protected WithEvents Label16 As System.Windows.Forms.Label
    Protected WithEvents cmbFormatOfName As System.Windows.Forms.ComboBox
    Protected WithEvents Label23 As System.Windows.Forms.Label
    Protected WithEvents chkViewCompleteRoster As System.Windows.Forms.CheckBox
    Protected WithEvents chkViewUnpublished As System.Windows.Forms.CheckBox
    Protected WithEvents Label22 As System.Windows.Forms.Label
    Protected WithEvents rd_Yes_Roster As System.Windows.Forms.RadioButton
    Protected WithEvents rd_No_Roster As System.Windows.Forms.RadioButton
    Protected WithEvents Label21 As System.Windows.Forms.Label
    Protected WithEvents Label20 As System.Windows.Forms.Label
    Protected WithEvents Label19 As System.Windows.Forms.Label
    Protected WithEvents chkBackDateLeave As System.Windows.Forms.CheckBox
    Protected WithEvents chkAllowLVIntoPubRoster As System.Windows.Forms.CheckBox
    Protected WithEvents chkShowOtherCounts As System.Windows.Forms.CheckBox
End Class
End Namespace
