Namespace WelroDex
Partial Class frmViewTimesheet
    Inherits System.Windows.Forms.Form

    Protected WithEvents lvwWeeks As System.Windows.Forms.ListView
    Protected WithEvents pnlStep1 As System.Windows.Forms.Panel
    Protected WithEvents lvwNames As System.Windows.Forms.ListView
    Protected WithEvents grd2Weeks As System.Windows.Forms.DataGridView
    Protected WithEvents tabWeek1 As System.Windows.Forms.TabPage
    Protected WithEvents tabWeek2 As System.Windows.Forms.TabPage
    Protected WithEvents lvwStores As System.Windows.Forms.ListView
    Protected WithEvents optDateRange As WelroDex.uctGroupOption
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Protected WithEvents tabWeek1Only As System.Windows.Forms.TabPage
    Protected WithEvents TabPage3 As System.Windows.Forms.TabPage
End Class
End Namespace
