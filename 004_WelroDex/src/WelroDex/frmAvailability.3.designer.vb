Namespace WelroDex
Partial Class frmAvailability
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents butDecline As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents UctComboboxChecklist1 As uctComboboxChecklist
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkShowDetail As System.Windows.Forms.CheckBox
End Class
End Namespace
