Namespace WelroDex
Partial Class uctWelcome
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents grpRotate As System.Windows.Forms.GroupBox
    Friend WithEvents btnRot_1 As System.Windows.Forms.Button
    Friend WithEvents btnRot_6 As System.Windows.Forms.Button
    Friend WithEvents btnRot_5 As System.Windows.Forms.Button
    Friend WithEvents btnRot_4 As System.Windows.Forms.Button
    Friend WithEvents btnRot_3 As System.Windows.Forms.Button
    Friend WithEvents btnRot_2 As System.Windows.Forms.Button
    Friend WithEvents btnRot_12 As System.Windows.Forms.Button
    Friend WithEvents btnRot_11 As System.Windows.Forms.Button
    Friend WithEvents btnRot_10 As System.Windows.Forms.Button
    Friend WithEvents btnRot_9 As System.Windows.Forms.Button
    Friend WithEvents btnRot_8 As System.Windows.Forms.Button
    Friend WithEvents btnRot_7 As System.Windows.Forms.Button
    Friend WithEvents grpTemplate As System.Windows.Forms.GroupBox
    Friend WithEvents btnTpl_12 As System.Windows.Forms.Button
    Friend WithEvents btnTpl_11 As System.Windows.Forms.Button
    Friend WithEvents btnTpl_10 As System.Windows.Forms.Button
End Class
End Namespace
