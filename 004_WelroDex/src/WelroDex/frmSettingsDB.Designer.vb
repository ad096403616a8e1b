Namespace WelroDex
Partial Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents btnMappings As System.Windows.Forms.Button
    Public WithEvents grpStores As System.Windows.Forms.GroupBox
    Public WithEvents lvwFiles As System.Windows.Forms.ListView
    Public WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Public WithEvents grpSynch As System.Windows.Forms.GroupBox
    Public WithEvents chkAllocMYOBStartPeriod As System.Windows.Forms.CheckBox
    Public WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Public WithEvents btnEdit As System.Windows.Forms.Button
    Public WithEvents radOnlyCheckHourly As WelroDex.uctGroupOption
    Public WithEvents chkNoNegOne As System.Windows.Forms.CheckBox
    Public WithEvents radNoUpdateOrCheckHourly As WelroDex.uctGroupOption
    Public WithEvents radUpdateHourly As WelroDex.uctGroupOption
    Public WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Public WithEvents pnlCredentials As System.Windows.Forms.Panel
    Public WithEvents btnTranslate As System.Windows.Forms.Button
    Public WithEvents lblDefaultTrack As System.Windows.Forms.Label
    Public WithEvents txtDefaultTrack As System.Windows.Forms.TextBox
    Public WithEvents btnRegFix As System.Windows.Forms.Button
    Public WithEvents chkEnterprise As System.Windows.Forms.RadioButton
    Public WithEvents chkPremier As System.Windows.Forms.RadioButton
    Public WithEvents chkMYOBIP As WelroDex.uctGroupCheck
End Class
End Namespace
