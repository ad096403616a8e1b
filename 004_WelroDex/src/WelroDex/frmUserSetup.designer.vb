Namespace WelroDex
Partial Class frmUserSetup
    Inherits System.Windows.Forms.Form

    Friend WithEvents clrPick As System.Windows.Forms.ColorDialog
    Friend WithEvents fbdOutput As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents updRotate As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dtpRotate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lvwDepartments As System.Windows.Forms.ListView
    Friend WithEvents colDepartment As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnDepartmentCreate As System.Windows.Forms.Button
    Friend WithEvents btnDepartmentDelete As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents updWagePercent As System.Windows.Forms.NumericUpDown
    Friend WithEvents colMYOBJob As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnDepartmentEdit As System.Windows.Forms.Button
    Friend WithEvents chkSeparatePercentages As System.Windows.Forms.CheckBox
    Friend WithEvents chkDailyNotes As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radSurnameLast As System.Windows.Forms.RadioButton
    Friend WithEvents radSurnameFirst As System.Windows.Forms.RadioButton
    Friend WithEvents grpSort As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents updMinShiftMins As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents updPcntLoading As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkRosterUntil As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoPrintUnassignedShifts As System.Windows.Forms.CheckBox
    Friend WithEvents updSpreadAmount As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSpreadAmount As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkAlwaysPrintAllStaff As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisableBGImage As System.Windows.Forms.CheckBox
    Friend WithEvents chkExtendNotes As System.Windows.Forms.CheckBox
    Friend WithEvents chkDailyCount As System.Windows.Forms.CheckBox
    Friend WithEvents chkSepNotesByDept As System.Windows.Forms.CheckBox
End Class
End Namespace
