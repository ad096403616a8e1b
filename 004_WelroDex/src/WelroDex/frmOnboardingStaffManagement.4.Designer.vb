Namespace WelroDex
Partial Class frmOnboardingStaffManagement
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkCentralPayrollBureau As System.Windows.Forms.CheckBox

End Class
End Namespace
