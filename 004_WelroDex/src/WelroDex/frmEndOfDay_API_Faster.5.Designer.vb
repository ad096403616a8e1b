Namespace WelroDex
Partial Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    Friend WithEvents pbnotepad As System.Windows.Forms.PictureBox
    Private WithEvents chkOnlyShowWorkedHours As CheckBox
    Friend WithEvents cboSort As ComboBox
End Class
End Namespace
