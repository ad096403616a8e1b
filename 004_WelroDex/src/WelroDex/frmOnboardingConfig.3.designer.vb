Namespace WelroDex
Partial Class frmOnboardingConfig
    Inherits System.Windows.Forms.Form

    Public WithEvents btnResetToWelcomeTemplate As System.Windows.Forms.Button
    Public WithEvents btnResetToPayrollTemplate As System.Windows.Forms.Button
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents txtReplyTo As System.Windows.Forms.TextBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents pnlQuestions As System.Windows.Forms.Panel
    Public WithEvents pnlOrdering As System.Windows.Forms.Panel
    Public WithEvents grdCustomQuestions As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents pnlCustomentry As System.Windows.Forms.Panel
    Public WithEvents btnDeletePrompt As System.Windows.Forms.Button
    Public WithEvents btnAddPrompt As System.Windows.Forms.Button
    Public WithEvents btnClearPrompt As System.Windows.Forms.Button
    Public WithEvents txtCustomPrompt As System.Windows.Forms.TextBox
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents cmbCustomPromptSections As System.Windows.Forms.ComboBox
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents chkCustomPrompts As System.Windows.Forms.CheckBox
    Public WithEvents txtCustomPromptSeq As System.Windows.Forms.TextBox
    Public WithEvents chkCustomPromptEnabled As System.Windows.Forms.CheckBox
    Public WithEvents btnReseqDown As System.Windows.Forms.Button
    Public WithEvents btnReseqUp As System.Windows.Forms.Button
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents cmbPromptType As System.Windows.Forms.ComboBox
End Class
End Namespace
