Namespace WelroDex
Partial Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents btnPreviousStep As System.Windows.Forms.Button
    Protected WithEvents btnNextStep As System.Windows.Forms.Button
    Protected WithEvents lblSurname As System.Windows.Forms.Label
    Protected WithEvents pnlWizardThree As System.Windows.Forms.Panel
    Protected WithEvents lblPayrollCode As System.Windows.Forms.Label
    Protected WithEvents Label6 As System.Windows.Forms.Label
    Protected WithEvents lblDOB As System.Windows.Forms.Label
    Protected WithEvents lblRate As System.Windows.Forms.Label
    Protected WithEvents lblGivenNames As System.Windows.Forms.Label
    Protected WithEvents btnCancelWizard As System.Windows.Forms.Button
    Protected WithEvents Label9 As System.Windows.Forms.Label
    Protected WithEvents nudPayGroupMappings As System.Windows.Forms.NumericUpDown
    Friend WithEvents pbrXero As System.Windows.Forms.ProgressBar
    ' Repeats lblRegister of frmImportStaff_API.2.vb (line 10) under its backing-field name; the designer copy is built.
#If False Then
    Protected WithEvents _lblRegister As System.Windows.Forms.Label
#End If
    Protected WithEvents lblMatchEmployeeBy As System.Windows.Forms.Label
    Protected WithEvents rdoNames As System.Windows.Forms.RadioButton
    Protected WithEvents rdoPayrollCode As System.Windows.Forms.RadioButton
    Protected WithEvents Panel1 As System.Windows.Forms.Panel
    ' Repeats lblUpdate of frmImportStaff_API.2.vb (line 9) under its backing-field name; the designer copy is built.
#If False Then
    Protected WithEvents _lblUpdate As System.Windows.Forms.Label
#End If
    Protected WithEvents UctGridConvertedData As WelroDex.uctGrid
    ' Repeats Panel2 of frmImportStaff_API.2.vb (line 8) under its backing-field name; the designer copy is built.
#If False Then
    Protected WithEvents _Panel2 As System.Windows.Forms.Panel
#End If
    Protected WithEvents chkSelGreen As System.Windows.Forms.CheckBox
    Protected WithEvents chkSelBlue As System.Windows.Forms.CheckBox
    Protected WithEvents lblStartDate As System.Windows.Forms.Label
    Protected WithEvents nudStartDateColumnMappings As System.Windows.Forms.NumericUpDown
    Protected WithEvents lblGender As System.Windows.Forms.Label
    Protected WithEvents nudGenderColumnMappings As System.Windows.Forms.NumericUpDown
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents nudEmailMappings As System.Windows.Forms.NumericUpDown
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents nudMobileMappings As System.Windows.Forms.NumericUpDown

End Class
End Namespace
