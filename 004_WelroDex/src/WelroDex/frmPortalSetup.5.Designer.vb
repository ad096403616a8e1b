Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Protected WithEvents butSaveInfo As System.Windows.Forms.Button
    Protected WithEvents Label88 As System.Windows.Forms.Label
    Protected WithEvents Label87 As System.Windows.Forms.Label
    Protected WithEvents Label86 As System.Windows.Forms.Label
    Protected WithEvents Label85 As System.Windows.Forms.Label
    Protected WithEvents Label84 As System.Windows.Forms.Label
    Protected WithEvents Label83 As System.Windows.Forms.Label
    Protected WithEvents Label81 As System.Windows.Forms.Label
    Protected WithEvents rdExp_YesAvailability As System.Windows.Forms.RadioButton
    Protected WithEvents rdExp_NoAvailability As System.Windows.Forms.RadioButton
    Protected WithEvents Label97 As System.Windows.Forms.Label
    Protected WithEvents chkEXPSupressnames As System.Windows.Forms.CheckBox
    Protected WithEvents chkEXPShowNames As System.Windows.Forms.CheckBox
    Protected WithEvents Label96 As System.Windows.Forms.Label
    Protected WithEvents rdExp_YesLeave As System.Windows.Forms.RadioButton
    Protected WithEvents rdExp_NoLeave As System.Windows.Forms.RadioButton
    Protected WithEvents Label95 As System.Windows.Forms.Label
    Protected WithEvents Label94 As System.Windows.Forms.Label
    Protected WithEvents Label93 As System.Windows.Forms.Label
    Protected WithEvents Label92 As System.Windows.Forms.Label
    Protected WithEvents Label91 As System.Windows.Forms.Label
    Protected WithEvents Label90 As System.Windows.Forms.Label
    Protected WithEvents Label89 As System.Windows.Forms.Label
    Protected WithEvents Panel4 As System.Windows.Forms.Panel
    Protected WithEvents Panel3 As System.Windows.Forms.Panel
    Protected WithEvents Panel6 As System.Windows.Forms.Panel
    Protected WithEvents Panel7 As System.Windows.Forms.Panel
    Protected WithEvents Panel8 As System.Windows.Forms.Panel
    Protected WithEvents Panel10 As System.Windows.Forms.Panel
    Protected WithEvents Panel9 As System.Windows.Forms.Panel
    Protected WithEvents Panel12 As System.Windows.Forms.Panel
    Protected WithEvents Panel11 As System.Windows.Forms.Panel
    Protected WithEvents Panel13 As System.Windows.Forms.Panel
End Class
End Namespace
