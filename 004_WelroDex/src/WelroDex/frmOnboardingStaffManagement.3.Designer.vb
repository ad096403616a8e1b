Namespace WelroDex
Partial Class frmOnboardingStaffManagement
    Inherits System.Windows.Forms.Form

    Friend WithEvents dteStart As C1.Win.C1Input.C1DateEdit
    Friend WithEvents txtEmail As C1.Win.C1Input.C1TextBox
    Friend WithEvents txtPinCode As C1.Win.C1Input.C1TextBox
    Friend WithEvents txtFirstName As C1.Win.C1Input.C1TextBox
    Friend WithEvents txtSurname As C1.Win.C1Input.C1TextBox
End Class
End Namespace
