Namespace WelroDex
Partial Class frmOnboardingConfig
    Inherits System.Windows.Forms.Form

    Public WithEvents cmbSuperFunds As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents pnlSuper As System.Windows.Forms.Panel
    Public WithEvents btnViewsuperurl As System.Windows.Forms.Button
    Public WithEvents chkCollectSuperInfo As System.Windows.Forms.CheckBox
    Public WithEvents pnlTaxDetails As System.Windows.Forms.Panel
    Public WithEvents chkCollectTaxDetails As System.Windows.Forms.CheckBox
    Public WithEvents rdNOATOTFNForm As System.Windows.Forms.RadioButton
    Public WithEvents rdNoSuperForm As System.Windows.Forms.RadioButton
    Public WithEvents tpAdditionalInformation As C1.Win.C1Command.C1DockingTabPage
    Public WithEvents chkShowPay As System.Windows.Forms.CheckBox
    Public WithEvents txtPromptID As System.Windows.Forms.TextBox
    Public WithEvents chkShowEmployeePosition As System.Windows.Forms.CheckBox
    Public WithEvents tpWelcomemail As C1.Win.C1Command.C1DockingTabPage
    Public WithEvents scEditor As System.Windows.Forms.SplitContainer
    Public WithEvents pnlAddTags As System.Windows.Forms.Panel
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents pnltstrips As System.Windows.Forms.Panel
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents txtPayrollContact_Email As System.Windows.Forms.TextBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents txtPayrollContact_Mobile As System.Windows.Forms.TextBox
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents txtPayrollContact_PhNumber As System.Windows.Forms.TextBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents txtCentralisedContact_Name As System.Windows.Forms.TextBox
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents btnDelConfig As System.Windows.Forms.Button
    Public WithEvents tpPayrollNotificationEmail As C1.Win.C1Command.C1DockingTabPage
    Public WithEvents pnlSendEmailToPayroll As System.Windows.Forms.Panel
    Public WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer

    Public WithEvents pnlAddPayrollTag As System.Windows.Forms.Panel
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Panel3 As System.Windows.Forms.Panel
    Public WithEvents pnlbuttons As System.Windows.Forms.Panel
End Class
End Namespace
