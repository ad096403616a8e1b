Namespace WelroDex
Partial Class frmNewLookStaffEdit_API
    Inherits WelroDex.frmStaffEdit_API

    Friend WithEvents NewLabel29 As NewLabel
    Friend WithEvents txtFundAccountNo As NewTextBox
    Friend WithEvents NewLabel28 As NewLabel
    Friend WithEvents txtFundBSB As NewTextBox
    Friend WithEvents txtFundAddressLine2 As NewTextBox
    Friend WithEvents nlpPayment As System.Windows.Forms.Panel
    Friend WithEvents NewLabel27 As NewLabel
    Friend WithEvents txtAccountNo_0 As NewTextBox
    Friend WithEvents NewLabel30 As NewLabel
    Friend WithEvents txtBSB_0 As NewTextBox
    Friend WithEvents NewLabel32 As NewLabel
    Friend WithEvents txtAccountName_0 As NewTextBox
    Friend WithEvents lblDollars_0 As NewLabel
    Friend WithEvents chkSplit As NewGroupCheck
    Friend WithEvents updSplit As NewNumericUpDown
    Friend WithEvents updSplit_0 As NewNumericUpDown
    Friend WithEvents pnlSplit_0 As System.Windows.Forms.Panel
    Friend WithEvents lblPercent_0 As NewLabel
    Friend WithEvents pnlSplit_1 As System.Windows.Forms.Panel
    Friend WithEvents chkSplitByPercent As NewCheckBox
    Friend WithEvents pnlSplit_3 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel45 As NewLabel
    Friend WithEvents NewLabel46 As NewLabel
    Friend WithEvents txtAccountNo_3 As NewTextBox
    Friend WithEvents NewLabel47 As NewLabel
    Friend WithEvents NewLabel48 As NewLabel
    Friend WithEvents txtBSB_3 As NewTextBox
    Friend WithEvents txtAccountName_3 As NewTextBox
    Friend WithEvents pnlSplit_2 As System.Windows.Forms.Panel
    Friend WithEvents lblPercent_2 As NewLabel
    Friend WithEvents lblDollars_2 As NewLabel
    Friend WithEvents updSplit_2 As NewNumericUpDown
    Friend WithEvents NewLabel41 As NewLabel
    Friend WithEvents txtAccountNo_2 As NewTextBox
    Friend WithEvents NewLabel42 As NewLabel
    Friend WithEvents NewLabel43 As NewLabel
    Friend WithEvents txtBSB_2 As NewTextBox
    Friend WithEvents txtAccountName_2 As NewTextBox
    Friend WithEvents lblPercent_1 As NewLabel
    Friend WithEvents lblDollars_1 As NewLabel
    Friend WithEvents updSplit_1 As NewNumericUpDown
End Class
End Namespace
