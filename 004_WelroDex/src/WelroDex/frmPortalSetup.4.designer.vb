Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Protected WithEvents rdYesStaffNotes As System.Windows.Forms.RadioButton
    Protected WithEvents rdNoStaffNotes As System.Windows.Forms.RadioButton
    Protected WithEvents chkEmailStaffNotes As System.Windows.Forms.CheckBox
    Protected WithEvents Label47 As System.Windows.Forms.Label
    Protected WithEvents Label46 As System.Windows.Forms.Label
    Protected WithEvents Label45 As System.Windows.Forms.Label
    Protected WithEvents Label44 As System.Windows.Forms.Label
    Protected WithEvents Label43 As System.Windows.Forms.Label
    Protected WithEvents Label58 As System.Windows.Forms.Label
    Protected WithEvents Label57 As System.Windows.Forms.Label
    Protected WithEvents Label56 As System.Windows.Forms.Label
    Protected WithEvents Label55 As System.Windows.Forms.Label
    Protected WithEvents Label54 As System.Windows.Forms.Label
    Protected WithEvents Label53 As System.Windows.Forms.Label
    Protected WithEvents Label52 As System.Windows.Forms.Label
    Protected WithEvents Label51 As System.Windows.Forms.Label
    Protected WithEvents Label50 As System.Windows.Forms.Label
    Protected WithEvents txtexpMaxStaffOnleave As System.Windows.Forms.NumericUpDown
    Protected WithEvents txtworkdaylength As System.Windows.Forms.TextBox
    Protected WithEvents cmbTimzezones As System.Windows.Forms.ComboBox
    Protected WithEvents txtSiteName As System.Windows.Forms.TextBox
    Protected WithEvents lblSend As System.Windows.Forms.Label
    Protected WithEvents Label71 As System.Windows.Forms.Label
    Protected WithEvents Label69 As System.Windows.Forms.Label
    Protected WithEvents Label68 As System.Windows.Forms.Label
    Protected WithEvents Label67 As System.Windows.Forms.Label
    Protected WithEvents Label66 As System.Windows.Forms.Label
    Protected WithEvents Label65 As System.Windows.Forms.Label
    Protected WithEvents Label64 As System.Windows.Forms.Label
    Protected WithEvents Label63 As System.Windows.Forms.Label
    Protected WithEvents Label62 As System.Windows.Forms.Label
    Protected WithEvents Label61 As System.Windows.Forms.Label
    Protected WithEvents Label60 As System.Windows.Forms.Label
    Protected WithEvents Label59 As System.Windows.Forms.Label
    Protected WithEvents rdyesactivate As System.Windows.Forms.RadioButton
    Protected WithEvents rdNoActivate As System.Windows.Forms.RadioButton
    Protected WithEvents Label82 As System.Windows.Forms.Label
    Protected WithEvents Label80 As System.Windows.Forms.Label
    Protected WithEvents Label76 As System.Windows.Forms.Label
    Protected WithEvents Label75 As System.Windows.Forms.Label
    Protected WithEvents Label74 As System.Windows.Forms.Label
    Protected WithEvents Label73 As System.Windows.Forms.Label
End Class
End Namespace
