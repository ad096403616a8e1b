Namespace RosterPrinting
Partial Friend Class RosterPrintForm
    Inherits System.Windows.Forms.Form

    Public WithEvents btnPrint As System.Windows.Forms.Button
    Public WithEvents btnPreview As System.Windows.Forms.Button
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents btnExport As System.Windows.Forms.Button
    Public WithEvents btnPageSetup As System.Windows.Forms.Button
    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Public WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Public WithEvents fbdMain As System.Windows.Forms.FolderBrowserDialog
    Public WithEvents chkPrintColours As System.Windows.Forms.CheckBox
    Public WithEvents butScrnPrint As System.Windows.Forms.Button
    Public WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents chkDepartmentsList As System.Windows.Forms.CheckedListBox
    Public WithEvents chkPrintNames As System.Windows.Forms.CheckBox
    Public WithEvents chkDepartmentPerPage As System.Windows.Forms.CheckBox
    Public WithEvents chkOnlyInclude As System.Windows.Forms.CheckBox
    Public WithEvents radCompact As System.Windows.Forms.RadioButton
    Public WithEvents radStandard As System.Windows.Forms.RadioButton
End Class
End Namespace
