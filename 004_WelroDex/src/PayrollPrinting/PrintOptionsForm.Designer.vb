Namespace PayrollPrinting
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintOptionsForm
    Inherits RosterPrinting.RosterPrintForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Private _components As System.ComponentModel.IContainer
    Friend WithEvents nlTitleBar As WelroDex.NewTitleBar
    Friend WithEvents nlPanelOverlay As System.Windows.Forms.Panel
    Friend WithEvents nlbtnPrintByEmployee As WelroDex.NewButton
    Friend WithEvents nlbutScrnPrint As WelroDex.NewButton
    Friend WithEvents nlPnlFilters As System.Windows.Forms.Panel
    Friend WithEvents PaysPanel As System.Windows.Forms.Panel
    Friend WithEvents nlchkOnlyInclude As WelroDex.NewCheckBox
    Friend WithEvents nlradShowTimes As WelroDex.NewRadioButton
    Friend WithEvents nlradShowHours As WelroDex.NewRadioButton
    Friend WithEvents nlpnlhidenames As System.Windows.Forms.Panel
    Friend WithEvents nlchkPrintNames As WelroDex.NewCheckBox
    Friend WithEvents nlpnldeptPerPage As System.Windows.Forms.Panel
    Friend WithEvents nlchkDepartmentPerPage As WelroDex.NewCheckBox
    Friend WithEvents nlPnlColors As System.Windows.Forms.Panel
    Friend WithEvents nlchkPrintColours As WelroDex.NewCheckBox
    Friend WithEvents nlradManagement As WelroDex.NewRadioButton
    Friend WithEvents nlradCompact As WelroDex.NewRadioButton
    Friend WithEvents nlradstandard As WelroDex.NewRadioButton
    Friend WithEvents nlbtnExport As WelroDex.NewButton
    Friend WithEvents nlbtnPreview As WelroDex.NewButton
    Friend WithEvents nlbtnPrint As WelroDex.NewButton
    Friend WithEvents nlbtnClose As WelroDex.NewButton
    Friend WithEvents nlbtnPageSetup As WelroDex.NewButton
    Friend WithEvents DepartmentsPanel As System.Windows.Forms.Panel
    Friend WithEvents nlchkDepartmentsList As WelroDex.NewCheckedListBox
    Friend WithEvents nlchkSelectAll As WelroDex.NewCheckBox
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlpnlManagement As System.Windows.Forms.Panel
    Friend WithEvents nlpnlCompact As System.Windows.Forms.Panel
    Friend WithEvents StandardPanel As System.Windows.Forms.Panel
    Friend Shared Instance As PrintOptionsForm
End Class
End Namespace
