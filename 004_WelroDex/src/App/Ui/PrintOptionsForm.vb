Imports WelroDex

Namespace App.Ui
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

    '
    'purpose of this form is to allow user to select sort criteria
    'and reports for time card printing module

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only on the explicit Dispose path, because during finalization the container's
        ' components may already have been collected.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        ' This runs on both paths so the base form still releases its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in other partial files hook these fields. Renaming a field
    ''' breaks those clauses, and assigning a new object moves the handlers to it.
    ''' </summary>
    Friend WithEvents previewPrint As GoodPrintPreviewDialog
    Friend WithEvents docPrint As System.Drawing.Printing.PrintDocument
    Friend WithEvents lstSort As System.Windows.Forms.ListBox
    Friend WithEvents pnlNavigate As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents lblInstruct As System.Windows.Forms.Label
    Friend WithEvents dlgPrint As System.Windows.Forms.PrintDialog
    Friend WithEvents btnPageSetup As System.Windows.Forms.Button
    Friend WithEvents WeeksList As System.Windows.Forms.ListView
    Friend WithEvents btnToFile As System.Windows.Forms.Button
    Friend WithEvents fbdOutput As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents rdoPrintHoursByDepartment As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPrintTimesheet As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPrintByPayGroup As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPrintDetailedComparison As System.Windows.Forms.RadioButton

    Private _printer As clPrint
    Private _printData As clPrintData
    Public SelectedSite As WelroDex.clGarviDexSettings.clSite
    Private _isLoading As Boolean
End Class
End Namespace
