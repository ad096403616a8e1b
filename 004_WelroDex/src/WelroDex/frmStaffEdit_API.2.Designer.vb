Namespace WelroDex
Partial Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents chkTerminate As uctGroupCheck
    Protected WithEvents dtpTerminate As System.Windows.Forms.DateTimePicker
    Protected WithEvents lvwOtherStores As System.Windows.Forms.ListView
    Protected WithEvents colStore As System.Windows.Forms.ColumnHeader
    Protected WithEvents chkExcludeFromBudgets As System.Windows.Forms.CheckBox
    Protected WithEvents tbcMain As System.Windows.Forms.TabControl
    Protected WithEvents tabPayDetails As System.Windows.Forms.TabPage
    Protected WithEvents tabAllow As System.Windows.Forms.TabPage
    Protected WithEvents dgvAllow As System.Windows.Forms.DataGridView
    Protected WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Protected WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Protected WithEvents grdRates As uctGrid
    Protected WithEvents chkHideOnPayroll As System.Windows.Forms.CheckBox
    Protected WithEvents btnDBRefresh As System.Windows.Forms.Button
    Protected WithEvents chkOverride As uctGroupCheck
    Protected WithEvents updHrsBefOT As System.Windows.Forms.NumericUpDown
    Protected WithEvents pnlHrsPer As System.Windows.Forms.Panel
    Protected WithEvents lvwEntitlements As System.Windows.Forms.ListView
    Protected WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Protected WithEvents tabVisibility As System.Windows.Forms.TabPage
    Protected WithEvents tabAccruals As System.Windows.Forms.TabPage
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents lvwAccruals As System.Windows.Forms.ListView
    Protected WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Protected WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Protected WithEvents Label5 As System.Windows.Forms.Label
    Protected WithEvents btnAdjust As System.Windows.Forms.Button
    Protected WithEvents dteStart As uctDate
    Protected WithEvents dteAccrueAsAt As uctDate
End Class
End Namespace
