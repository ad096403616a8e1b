Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucSurveyQuestionEntry
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents pnlQ As System.Windows.Forms.Panel
    Friend WithEvents btnRemoveOption As System.Windows.Forms.Button
    Friend WithEvents lvOptions As System.Windows.Forms.ListView
    Friend WithEvents btnSubQuestionForOption As System.Windows.Forms.Button
    Friend WithEvents btnAddOption As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtOption As System.Windows.Forms.TextBox
    Friend WithEvents lblSubQuestionFor As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtQuestionText As System.Windows.Forms.TextBox
    Friend WithEvents pnlQtype As System.Windows.Forms.Panel
    Friend WithEvents chkMultipleSelection As System.Windows.Forms.CheckBox
    Friend WithEvents rdMultipleOptions As System.Windows.Forms.RadioButton
    Friend WithEvents rdFreeText As System.Windows.Forms.RadioButton
    Friend WithEvents pnlmchoice As System.Windows.Forms.Panel
    Friend WithEvents lblQno As System.Windows.Forms.Label
    Friend WithEvents nlPnlQ As System.Windows.Forms.Panel
    Friend WithEvents nlPnlMChoice As System.Windows.Forms.Panel
    Friend WithEvents nlbtnRemoveOption As WelroDex.NewButton
    Friend WithEvents nlbtnSubQuestionForOption As WelroDex.NewButton
    Friend WithEvents nlbtnAddOption As WelroDex.NewButton
    Friend WithEvents nltxtOption As WelroDex.NewTextBox
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents nlpnlqtype As System.Windows.Forms.Panel
    Friend WithEvents nlChkMultipleSelection As WelroDex.NewCheckBox
    Friend WithEvents nlrdMultipleOptions As WelroDex.NewRadioButton
    Friend WithEvents nlRDFreeText As WelroDex.NewRadioButton
    Friend WithEvents nltxtQuestionText As WelroDex.NewTextBox
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlLblQno As WelroDex.NewLabel
    Friend WithEvents chkMultiLine As System.Windows.Forms.CheckBox
    Friend WithEvents nlchkMultiLine As WelroDex.NewCheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents nllblSubQuestionFor As WelroDex.NewLabel
    Friend WithEvents btnDeleteThisQuestion As System.Windows.Forms.Button
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents nlbtnDeletethisquestion As WelroDex.NewButton
    Friend WithEvents rdReadonlyMessage As System.Windows.Forms.RadioButton
    Friend WithEvents nlrdReadOnlyMessage As WelroDex.NewRadioButton

    Public ThisQuestion As Surveys.SurveyQuestion

    Public SubQuestionPromptKey As String


    Public Event AddSubQuestion As AddSubQuestionEventHandler
    Public Event RemoveSubQuestion As RemoveSubQuestionEventHandler

End Class
End Namespace
