Namespace WelroDex
Partial Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents pnlWizardOne As System.Windows.Forms.Panel
    Protected WithEvents lblDataFormat As System.Windows.Forms.Label
    Protected WithEvents cboDataFormat As System.Windows.Forms.ComboBox
    Protected WithEvents lblDelimitation As System.Windows.Forms.Label
    Protected WithEvents rdoTabDelimitation As System.Windows.Forms.RadioButton
    Protected WithEvents txtOtherDelimitation As System.Windows.Forms.TextBox
    Protected WithEvents rdoSemicolonDelimitation As System.Windows.Forms.RadioButton
    Protected WithEvents rdoOtherDelimitation As System.Windows.Forms.RadioButton
    Protected WithEvents rdoCommaDelimitation As System.Windows.Forms.RadioButton
    Protected WithEvents lblFileToImport As System.Windows.Forms.Label
    Protected WithEvents rdoSpaceDelimitation As System.Windows.Forms.RadioButton
    Protected WithEvents btnFileToImportBrowse As System.Windows.Forms.Button
    Protected WithEvents txtFileToImport As System.Windows.Forms.TextBox
    Protected WithEvents pnlWizardTwo As System.Windows.Forms.Panel
    Protected WithEvents chkCheckUncheckAll As System.Windows.Forms.CheckBox
    Protected WithEvents lblInactiveKey As System.Windows.Forms.Label
    Protected WithEvents lblColumnMappings As System.Windows.Forms.Label
    Protected WithEvents lblCardStatusColumn As System.Windows.Forms.Label
    Protected WithEvents nudCardStatusMappings As System.Windows.Forms.NumericUpDown
    Protected WithEvents nudPayrollCodeMappings As System.Windows.Forms.NumericUpDown
    Protected WithEvents nudMiscMappings As System.Windows.Forms.NumericUpDown
    Protected WithEvents nudDOBMappings As System.Windows.Forms.NumericUpDown
    Protected WithEvents nudRateMappings As System.Windows.Forms.NumericUpDown
    Protected WithEvents nudGivenNamesMappings As System.Windows.Forms.NumericUpDown
    Protected WithEvents nudSurnameMappings As System.Windows.Forms.NumericUpDown
    Protected WithEvents cboSetAllPayGroupsTo As System.Windows.Forms.ComboBox
    Protected WithEvents lblSetAllPaygroupsTo As System.Windows.Forms.Label
    Protected WithEvents uctGridUnconvertedData As uctGrid
    Protected WithEvents lblInstruct As System.Windows.Forms.Label
    Protected WithEvents pnlBottom As System.Windows.Forms.Panel
End Class
End Namespace
