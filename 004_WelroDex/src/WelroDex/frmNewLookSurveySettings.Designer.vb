Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSurveySettings
    Inherits WelroDex.frmSurveySettings

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents pnlnlbuttons As System.Windows.Forms.Panel
    Friend WithEvents nlbtnPrint As WelroDex.NewButton
    Friend WithEvents nlbtnPreview As WelroDex.NewButton
    Friend WithEvents nlbtnClose As WelroDex.NewButton
    Friend WithEvents nlbtnDone As WelroDex.NewButton
    Friend WithEvents nlscmain As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents nlPnlQB As System.Windows.Forms.Panel
    Friend WithEvents nlBTNAddQuestion As WelroDex.NewButton
    Friend WithEvents nlFPQuestions As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents nlbtnAdd As WelroDex.NewButton
    Friend WithEvents nlbtnClearQuestions As WelroDex.NewButton
    Friend WithEvents nldtToDate As WelroDex.NewDateTimePicker
    Friend WithEvents NewLabel4 As WelroDex.NewLabel
    Friend WithEvents nldtFromDate As WelroDex.NewDateTimePicker
    Friend WithEvents NewLabel3 As WelroDex.NewLabel
    Friend WithEvents nltxtSurveyName As WelroDex.NewTextBox
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents nlCMBsurveyName As WelroDex.NewCombo
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlbtnDeleteSurvey As WelroDex.NewButton
    Friend WithEvents nlchksendemail As WelroDex.NewGroupCheck
    Friend WithEvents nltxtemail As WelroDex.NewTextBox
    Friend WithEvents NewLabel7 As WelroDex.NewLabel
    Friend WithEvents NewLabel6 As WelroDex.NewLabel
    Friend WithEvents nlDTDefer As WelroDex.NewDateTimePicker
    Friend WithEvents NewLabel5 As WelroDex.NewLabel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents nlbtnRemoveQ As WelroDex.NewButton
    Friend WithEvents nlGrdQuestions As WelroDex.NewFlexGrid
    Friend WithEvents nlBtnCopy As WelroDex.NewButton
    Friend WithEvents nlChkShowAllQuestions As WelroDex.NewCheckBox
    Friend WithEvents nlcmbWhentoShowSurvey As WelroDex.NewCombo
    Friend WithEvents NewLabel8 As WelroDex.NewLabel
    Friend WithEvents NewCombo1 As WelroDex.NewCombo
    Friend WithEvents nlchkShowOnEverySelection As WelroDex.NewCheckBox
    Friend WithEvents nchkForceCompletion As WelroDex.NewCheckBox
End Class
End Namespace
