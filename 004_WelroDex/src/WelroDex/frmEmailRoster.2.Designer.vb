Namespace WelroDex
Partial Class frmEmailRoster
    Inherits System.Windows.Forms.Form

    Protected WithEvents lblInstruct As System.Windows.Forms.Label
    Protected WithEvents btnSelNone As System.Windows.Forms.Button
    Protected WithEvents btnSelAll As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents pnlRoster As System.Windows.Forms.Panel
    Protected WithEvents lblSelect As System.Windows.Forms.Label
    Protected WithEvents cboRoster As System.Windows.Forms.ComboBox
    Protected WithEvents txtFromEmail As System.Windows.Forms.TextBox
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents chkReadReceipt As System.Windows.Forms.CheckBox
    Protected WithEvents chkWeekByWeek As System.Windows.Forms.CheckBox
    Protected WithEvents chkMessage As WelroDex.uctGroupCheck
    Protected WithEvents txtMessage As System.Windows.Forms.TextBox
    Protected WithEvents chkBCC As System.Windows.Forms.CheckBox
    Protected WithEvents lbldept As System.Windows.Forms.Label
    Protected WithEvents cmbDeptList As WelroDex.ucChkcombo
    Protected WithEvents pnlattach As System.Windows.Forms.Panel
    Protected WithEvents pnlAttachments As System.Windows.Forms.Panel
    Protected WithEvents btnAddAttachment As System.Windows.Forms.Button
    Protected WithEvents chkSendNoShiftToOtherStaff As System.Windows.Forms.CheckBox
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents txtCC As System.Windows.Forms.TextBox
    Protected WithEvents Panel2 As System.Windows.Forms.Panel
End Class
End Namespace
