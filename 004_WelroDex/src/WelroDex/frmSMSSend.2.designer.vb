Namespace WelroDex
Partial Class frmSMSSend
    Inherits System.Windows.Forms.Form

    Protected WithEvents btnSelNone As System.Windows.Forms.Button
    Protected WithEvents lblNoMessages As System.Windows.Forms.Label
    Protected WithEvents lblLeft As System.Windows.Forms.Label
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents txtMessage As System.Windows.Forms.TextBox
    Protected WithEvents lblInstruct As System.Windows.Forms.Label
    Protected WithEvents pnlMessage As System.Windows.Forms.Panel
    Protected WithEvents pnlRoster As System.Windows.Forms.Panel
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents cboRoster As System.Windows.Forms.ComboBox
    Protected WithEvents colMsgText As System.Windows.Forms.ColumnHeader
    Protected WithEvents colMember As System.Windows.Forms.ColumnHeader
    Protected WithEvents btnSelAll As System.Windows.Forms.Button
    Protected WithEvents lvwMain As System.Windows.Forms.ListView
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents colSMSCount As System.Windows.Forms.ColumnHeader
    Protected WithEvents Panel1 As System.Windows.Forms.Panel
    Protected WithEvents pnlDepts As System.Windows.Forms.Panel
    Protected WithEvents lblfilter As System.Windows.Forms.Label
    Protected WithEvents cmbChkDepts As WelroDex.ucChkcombo
    Public WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Protected WithEvents lblPublishDate As System.Windows.Forms.Label
    Protected WithEvents cboPublishDate As System.Windows.Forms.ComboBox
End Class
End Namespace
