Namespace WelroDex
Partial Class frmImportAccruals
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Protected WithEvents UctGridConvertedData As WelroDex.uctGrid
    Protected WithEvents pnlWizardOne As System.Windows.Forms.Panel
    Protected WithEvents lblDataFormat As System.Windows.Forms.Label
    Protected WithEvents cboDataFormat As System.Windows.Forms.ComboBox
    Protected WithEvents rdoTabDelimitation As System.Windows.Forms.RadioButton
    Protected WithEvents txtOtherDelimitation As System.Windows.Forms.TextBox
    Protected WithEvents rdoSemicolonDelimitation As System.Windows.Forms.RadioButton
    Protected WithEvents rdoOtherDelimitation As System.Windows.Forms.RadioButton
    Protected WithEvents rdoCommaDelimitation As System.Windows.Forms.RadioButton
    Protected WithEvents lblFileToImport As System.Windows.Forms.Label
    Protected WithEvents rdoSpaceDelimitation As System.Windows.Forms.RadioButton
    Protected WithEvents btnFileToImportBrowse As System.Windows.Forms.Button
    Public WithEvents txtFileToImport As System.Windows.Forms.TextBox
    Protected WithEvents pnlBottom As System.Windows.Forms.Panel
    Protected WithEvents pbrXero As System.Windows.Forms.ProgressBar
    Protected WithEvents btnCancelWizard As System.Windows.Forms.Button
    Protected WithEvents btnPreviousStep As System.Windows.Forms.Button
    Protected WithEvents btnNextStep As System.Windows.Forms.Button
    Protected WithEvents pnlWizardTwo As System.Windows.Forms.Panel
    Protected WithEvents lblInstruct As System.Windows.Forms.Label
    Protected WithEvents chkCheckUncheckAll As System.Windows.Forms.CheckBox
    Protected WithEvents grpDelim As System.Windows.Forms.GroupBox
    Protected WithEvents btnDefineImportFormat As System.Windows.Forms.Button
#End Region
End Class
End Namespace
