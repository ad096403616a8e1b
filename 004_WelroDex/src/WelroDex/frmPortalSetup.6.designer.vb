Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Protected WithEvents Panel14 As System.Windows.Forms.Panel
    Protected WithEvents Panel15 As System.Windows.Forms.Panel
    Protected WithEvents txtemailaddressforadmin As System.Windows.Forms.TextBox
    Protected WithEvents txtAdminstaffname As System.Windows.Forms.TextBox
    Protected WithEvents Label100 As System.Windows.Forms.Label
    Protected WithEvents Label99 As System.Windows.Forms.Label
    Protected WithEvents Label98 As System.Windows.Forms.Label
    Protected WithEvents grdEmailDetails As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents Admin_Access_Now_Div As System.Windows.Forms.Panel
    Protected WithEvents Admin_Entry_NonStaff_Div As System.Windows.Forms.Panel
    Protected WithEvents Admin_Selectionlist_Div As System.Windows.Forms.Panel
    Protected WithEvents Panel16 As System.Windows.Forms.Panel
    Protected WithEvents chkexp_showcomplete As System.Windows.Forms.CheckBox
    Protected WithEvents Panel5 As System.Windows.Forms.Panel
    Protected WithEvents rdExp_YesRosters As System.Windows.Forms.RadioButton
    Protected WithEvents rdExp_NoRosters As System.Windows.Forms.RadioButton
    Protected WithEvents Email_Admin_For_Requests_Div As System.Windows.Forms.Panel
    Protected WithEvents divgrid As System.Windows.Forms.Panel
    Protected WithEvents p188 As System.Windows.Forms.Panel
    Protected WithEvents Roster_Div As System.Windows.Forms.Panel
    Protected WithEvents LeaveInfo_Div As System.Windows.Forms.Panel
    Protected WithEvents staffnotesemail_div As System.Windows.Forms.Panel
    Protected WithEvents staffnotesdiv_emails As System.Windows.Forms.Panel
    Protected WithEvents staffnotesdiv_emailaddress As System.Windows.Forms.Panel
    Protected WithEvents chkEmailStaffLeave As System.Windows.Forms.CheckBox
    Protected WithEvents showothersx As System.Windows.Forms.Panel
    Protected WithEvents grdDailyStaffNotes As C1.Win.C1FlexGrid.C1FlexGrid
End Class
End Namespace
