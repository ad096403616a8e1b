Namespace DepartmentPrinting
Partial Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

    Public WithEvents btnPrint As Button

    Public WithEvents btnPreview As Button

    Public WithEvents btnClose As Button

    Public WithEvents btnExport As Button

    Public WithEvents btnPageSetup As Button

    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    Public WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    Public WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Public WithEvents chkOpt As System.Windows.Forms.CheckBox
    Public WithEvents chkOpt2 As System.Windows.Forms.CheckBox
    Public WithEvents pnlDepts As System.Windows.Forms.Panel
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Public WithEvents chkDepartmentsList As System.Windows.Forms.CheckedListBox
    Public WithEvents chkPrintNames As System.Windows.Forms.CheckBox
    Public WithEvents chkDepartmentPerPage As System.Windows.Forms.CheckBox
    Public WithEvents pnlFilters As System.Windows.Forms.Panel
    Public WithEvents pnldeptPerPage As System.Windows.Forms.Panel
    Public WithEvents pnlprintnames As System.Windows.Forms.Panel
    Public WithEvents pnlColors As System.Windows.Forms.Panel
    Public WithEvents pnlpaygroup As System.Windows.Forms.Panel
    Public WithEvents radPrintHourlyBreakdown As System.Windows.Forms.RadioButton

End Class
End Namespace
