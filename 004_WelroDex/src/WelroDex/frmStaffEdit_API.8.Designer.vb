Namespace WelroDex
Partial Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlAvgWeeklyHrs As System.Windows.Forms.Panel
    Friend WithEvents tabOverrides As System.Windows.Forms.TabPage
End Class
End Namespace
