Namespace WelroDex
Partial Class frmSalesSettings
    Inherits System.Windows.Forms.Form

    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents txtServerName As System.Windows.Forms.TextBox
    Protected WithEvents lblServerName As System.Windows.Forms.Label
    Protected WithEvents chkLoadExternalSales As System.Windows.Forms.CheckBox
    Protected WithEvents cbSalesType As System.Windows.Forms.ComboBox
    Protected WithEvents pnlRalderex As System.Windows.Forms.Panel
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents lblDeptdef As System.Windows.Forms.Label
    Protected WithEvents tcDepts As System.Windows.Forms.TabControl
    Protected WithEvents tpDeptLinking As System.Windows.Forms.TabPage
    Protected WithEvents pnldeptlinks As System.Windows.Forms.Panel
    Protected WithEvents lblposnotlinked As System.Windows.Forms.Label
    Protected WithEvents cmbDefaultDept As System.Windows.Forms.ComboBox
    Protected WithEvents btnRemove As System.Windows.Forms.Button
    Protected WithEvents btnAdd As System.Windows.Forms.Button
    Protected WithEvents lblforCmb As System.Windows.Forms.Label
    Protected WithEvents cmbDepttoLink As System.Windows.Forms.ComboBox
    Protected WithEvents lblDeptLink As System.Windows.Forms.Label
    Protected WithEvents lbCurrentUnits As System.Windows.Forms.CheckedListBox
    Protected WithEvents Label5 As System.Windows.Forms.Label
    Protected WithEvents cmbMoveToDept As System.Windows.Forms.ComboBox
    Protected WithEvents btnmoveUnitsTo As System.Windows.Forms.Button
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents pnlbottom As System.Windows.Forms.Panel
    Protected WithEvents pnlTop As System.Windows.Forms.Panel
    Protected WithEvents Panel2 As System.Windows.Forms.Panel
    Protected WithEvents Panel3 As System.Windows.Forms.Panel
    Protected WithEvents Panel1 As System.Windows.Forms.Panel
    Protected WithEvents pnlSettings As System.Windows.Forms.Panel
End Class
End Namespace
