Namespace RosterForms
Partial Class RosterForm
    Inherits System.Windows.Forms.Form

    Public WithEvents chkRosterByEmployee As System.Windows.Forms.CheckBox
    Public WithEvents pnlRosterDate As System.Windows.Forms.Panel
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblDate As System.Windows.Forms.Label
    Public WithEvents lblDay As System.Windows.Forms.Label
    Public WithEvents radPays As System.Windows.Forms.RadioButton
    Public WithEvents tmrAutoSave As System.Windows.Forms.Timer
    Public WithEvents btnCoverage As System.Windows.Forms.Button
    Public WithEvents btnRedo As System.Windows.Forms.Button
    Public WithEvents btnUndo As System.Windows.Forms.Button
    Public WithEvents btnCheckAccruals As System.Windows.Forms.Button
    Public WithEvents ctlRosterAPIv2_0 As WelroDex.uctRosterAPIv2_0
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents btnHours As System.Windows.Forms.Button
    Public WithEvents lblLastModified As System.Windows.Forms.LinkLabel
    Public WithEvents UctComboboxChecklist1 As WelroDex.uctComboboxChecklist
    Public WithEvents btnFinaliseRoster As System.Windows.Forms.Button
    Public WithEvents btnAlerts As System.Windows.Forms.Button
    Public WithEvents lblPublished As System.Windows.Forms.Label

End Class
End Namespace
