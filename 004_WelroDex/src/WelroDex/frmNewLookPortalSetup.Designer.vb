Namespace WelroDex
Partial Class frmNewLookPortalSetup
    Inherits frmPortalSetup

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlbutCancel As WelroDex.NewButton
    Friend WithEvents nlrdExpress As WelroDex.NewRadioButton
    Friend WithEvents nlgrdStaff As WelroDex.NewFlexGrid
    Friend WithEvents nlbutLast As WelroDex.NewButton
    Friend WithEvents nlbutnext As WelroDex.NewButton
    Friend WithEvents nlbutback As WelroDex.NewButton
    Friend WithEvents nlbutFirst As WelroDex.NewButton
    Friend WithEvents nlpnlBtns As System.Windows.Forms.Panel
    Friend WithEvents nlbutProceedToHome As WelroDex.NewButton
    Friend WithEvents nlrdAdvanced As WelroDex.NewRadioButton
    Friend WithEvents nlrd_Staffmember_Asadmin As WelroDex.NewRadioButton
    Friend WithEvents nlrd_NON_Staffmember_Asadmin As WelroDex.NewRadioButton
    Friend WithEvents nltxtAdminstaffname As WelroDex.NewTextBox
    Friend WithEvents nltxtemailaddressforadmin As WelroDex.NewTextBox
    Friend WithEvents nlrd_No_Setup_Admin_Now As WelroDex.NewRadioButton
    Friend WithEvents nlrd_Yes_Setup_Admin_Now As WelroDex.NewRadioButton
    Friend WithEvents nlrdExp_YesRosters As WelroDex.NewRadioButton
    Friend WithEvents nlrdExp_NoRosters As WelroDex.NewRadioButton
    Friend WithEvents nlchkexp_showcomplete As WelroDex.NewCheckBox
    Friend WithEvents nlrdExp_YesLeave As WelroDex.NewRadioButton
    Friend WithEvents nlrdExp_NoLeave As WelroDex.NewRadioButton
    Friend WithEvents nlchkEXPShowNames As WelroDex.NewCheckBox
    Friend WithEvents nlchkEXPSupressnames As WelroDex.NewCheckBox
    Friend WithEvents nlrdExp_YesAvailability As WelroDex.NewRadioButton
    Friend WithEvents nlrdExp_NoAvailability As WelroDex.NewRadioButton
    Friend WithEvents nlrd_Yes_Roster As WelroDex.NewRadioButton
    Friend WithEvents nlrd_No_Roster As WelroDex.NewRadioButton
    Friend WithEvents nlchkViewCompleteRoster As WelroDex.NewCheckBox
    Friend WithEvents nlchkViewUnpublished As WelroDex.NewCheckBox
    Friend WithEvents nlcmbFormatOfName As WelroDex.NewCombo
    Friend WithEvents nlrd_Yes_Allowleave As WelroDex.NewRadioButton
    Friend WithEvents nlrd_No_Allowleave As WelroDex.NewRadioButton
    Friend WithEvents nlchkBackDateLeave As WelroDex.NewCheckBox
    Friend WithEvents nlchkAllowLVIntoPubRoster As WelroDex.NewCheckBox
    Friend WithEvents nlchkShowOtherCounts As WelroDex.NewCheckBox
    Friend WithEvents nlchkShowOtherNames As WelroDex.NewCheckBox
    Friend WithEvents nlrd_Yes_Unavailability As WelroDex.NewRadioButton
    Friend WithEvents nlrd_No_Unavailability As WelroDex.NewRadioButton
    Friend WithEvents nlchkEmailStaffLeave As WelroDex.NewCheckBox
    Friend WithEvents nlchkEmailAdminLeave As WelroDex.NewCheckBox
    Friend WithEvents nltxtAdminEmailsForLeave As WelroDex.NewTextBox
    Friend WithEvents nlchkMultipleAuth As WelroDex.NewCheckBox
    Friend WithEvents nlgrdEmailDetails As WelroDex.NewFlexGrid
    Friend WithEvents nlrdNoStaffNotes As WelroDex.NewRadioButton
    Friend WithEvents nlrdYesStaffNotes As WelroDex.NewRadioButton
    Friend WithEvents nlchkEmailStaffNotes As WelroDex.NewCheckBox
End Class
End Namespace
