Namespace WelroDex
Partial Class uctWelcome
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents btnTpl_9 As System.Windows.Forms.Button
    Friend WithEvents btnTpl_8 As System.Windows.Forms.Button
    Friend WithEvents btnTpl_7 As System.Windows.Forms.Button
    Friend WithEvents btnTpl_6 As System.Windows.Forms.Button
    Friend WithEvents btnTpl_5 As System.Windows.Forms.Button
    Friend WithEvents btnTpl_4 As System.Windows.Forms.Button
    Friend WithEvents btnTpl_3 As System.Windows.Forms.Button
    Friend WithEvents btnTpl_2 As System.Windows.Forms.Button
    Friend WithEvents btnTpl_1 As System.Windows.Forms.Button
    Friend WithEvents picBG As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents picOpen As System.Windows.Forms.PictureBox
    Friend WithEvents picClosed As System.Windows.Forms.PictureBox
    Friend WithEvents picHelpdesk As System.Windows.Forms.PictureBox
    Friend WithEvents lblNo2 As System.Windows.Forms.Label
    Friend WithEvents lblNo1 As System.Windows.Forms.Label
    Friend WithEvents lnkEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlHelpdesk As System.Windows.Forms.Panel
    Friend WithEvents lblPubHols As System.Windows.Forms.Label
    Friend WithEvents lnkWeb As System.Windows.Forms.LinkLabel
    Friend WithEvents pbNewimg As System.Windows.Forms.PictureBox
    Friend WithEvents uctwelcome_tooltip As System.Windows.Forms.ToolTip
    Friend WithEvents UCTWelcomeSwitchSites As System.Windows.Forms.ComboBox
End Class
End Namespace
