Namespace WelroDex
Partial Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents chkOverrideMobileSet As WelroDex.uctGroupCheck
    Protected WithEvents Label11 As System.Windows.Forms.Label
    Protected WithEvents txtOverrideMobileValue As System.Windows.Forms.TextBox
    Protected WithEvents tabLeaveTemplate As System.Windows.Forms.TabPage
    Protected WithEvents btnDeleteLeaveTemplate As System.Windows.Forms.Button
    Protected WithEvents btnCopyFromEmployee As System.Windows.Forms.Button
    Protected WithEvents btnCopyFromAnotherWeek As System.Windows.Forms.Button
    Protected WithEvents btnCreateLeaveTemplate As System.Windows.Forms.Button
    Protected WithEvents lblStartTemplateFrom As System.Windows.Forms.Label
    Protected WithEvents dtpStartTemplateFrom As System.Windows.Forms.DateTimePicker
    Protected WithEvents cbTemplateName As System.Windows.Forms.ComboBox
    Protected WithEvents pnlLeaveStrips As System.Windows.Forms.Panel
    Protected WithEvents _lblmw1 As System.Windows.Forms.Label
    Protected WithEvents pnlMobileApp As System.Windows.Forms.Panel
    Protected WithEvents chkNewMobileApp As WelroDex.uctGroupCheck
    Protected WithEvents _lblRequirePortal As System.Windows.Forms.Label
    Protected WithEvents pbapple As System.Windows.Forms.PictureBox
    Protected WithEvents pbgoogleplay As System.Windows.Forms.PictureBox
    Protected WithEvents _Label20 As System.Windows.Forms.Label
    Protected WithEvents _lblmobileappinfo As System.Windows.Forms.Label
    Protected WithEvents Label12 As System.Windows.Forms.Label
    Protected WithEvents btnsendmobileappemail As System.Windows.Forms.Button
End Class
End Namespace
