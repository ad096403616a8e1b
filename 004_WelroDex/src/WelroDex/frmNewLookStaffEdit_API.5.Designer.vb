Namespace WelroDex
Partial Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel14 As NewLabel
    Friend WithEvents cboEmploymentBasis As NewCombo
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents chkATOLoan As NewCheckBox
    Friend WithEvents chkForeignResident As NewCheckBox
    Friend WithEvents chkWithholdExtra As NewGroupCheck
    Friend WithEvents updWithholdExtra As NewNumericUpDown
    Friend WithEvents chkTaxOffset As NewGroupCheck
    Friend WithEvents updOffset As NewNumericUpDown
    Friend WithEvents NewLabel17 As NewLabel
    Friend WithEvents lblNoTFNAdvised As NewLabel
    Friend WithEvents dtpNoTFNAdvised As NewuctDate
    Friend WithEvents nlpSuperannuation As System.Windows.Forms.Panel
    Friend WithEvents chkMedicare As NewGroupCheck
    Friend WithEvents chkMedicareVariation As NewGroupCheck
    Friend WithEvents chkHasSpouse As NewCheckBox
    Friend WithEvents NewLabel16 As NewLabel
    Friend WithEvents updWeeklyIncome As NewNumericUpDown
    Friend WithEvents NewLabel15 As NewLabel
    Friend WithEvents updDependentChildren As NewNumericUpDown
    Friend WithEvents cboMedicareVariation As NewCombo
    Friend WithEvents chkMedicareIncrease As NewGroupCheck
    Friend WithEvents cboMedicareIncrease As NewCombo
    Friend WithEvents NewLabel21 As NewLabel
    Friend WithEvents txtFundName As NewTextBox
    Friend WithEvents NewLabel20 As NewLabel
    Friend WithEvents txtFundABN As NewTextBox
    Friend WithEvents NewLabel25 As NewLabel
    Friend WithEvents txtFundPostcode As NewTextBox
    Friend WithEvents NewLabel24 As NewLabel
    Friend WithEvents cboFundState As NewCombo
    Friend WithEvents NewLabel23 As NewLabel
    Friend WithEvents txtFundSuburb As NewTextBox
    Friend WithEvents NewLabel22 As NewLabel
    Friend WithEvents txtFundAddressLine1 As NewTextBox
    Friend WithEvents NewLabel26 As NewLabel
    Friend WithEvents txtFundPhone As NewTextBox
    Friend WithEvents lblFundUSIorESA As NewLabel
    Friend WithEvents txtFundUSIorESA As NewTextBox
    Friend WithEvents chkSMSF As NewCheckBox
    Friend WithEvents lblAccountName As NewLabel
    Friend WithEvents txtFundAccountName As NewTextBox
    Friend WithEvents lblMemberNo As NewLabel
    Friend WithEvents txtMemberNo As NewTextBox
    Friend WithEvents pnlBankDetails As System.Windows.Forms.Panel
End Class
End Namespace
