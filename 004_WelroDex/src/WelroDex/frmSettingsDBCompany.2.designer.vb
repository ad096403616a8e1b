Namespace WelroDex
Partial Class frmSettingsDBCompany
    Inherits System.Windows.Forms.Form

    Public WithEvents txtJobNumber As System.Windows.Forms.TextBox
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents txtLocation As System.Windows.Forms.TextBox
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents txtTaldetecCoNo As System.Windows.Forms.TextBox
    Public WithEvents lblTaldetecCoNo As System.Windows.Forms.Label
    Public WithEvents pnlMYOBCloud As System.Windows.Forms.Panel
    Public WithEvents cboCloudFile As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents fbdFile As System.Windows.Forms.FolderBrowserDialog
    Public WithEvents pnlTaldeTec As System.Windows.Forms.Panel
    Public WithEvents cbTrackingCats As System.Windows.Forms.ComboBox
    Public WithEvents btnXeroSingleAuth As System.Windows.Forms.Button
    Public WithEvents pnlMYOBAdvanced As System.Windows.Forms.Panel
    Public WithEvents lblAuthSecret As System.Windows.Forms.Label
    Public WithEvents txtAuthSecret As System.Windows.Forms.TextBox
    Public WithEvents lblAuthStoreID As System.Windows.Forms.Label
    Public WithEvents txtAuthStoreID As System.Windows.Forms.TextBox
    Public WithEvents lblCompanyURL As System.Windows.Forms.Label
    Public WithEvents txtCompanyURL As System.Windows.Forms.TextBox
End Class
End Namespace
