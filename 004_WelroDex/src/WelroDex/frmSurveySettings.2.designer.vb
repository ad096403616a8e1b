Namespace WelroDex
Partial Class frmSurveySettings
    Inherits System.Windows.Forms.Form

    Protected WithEvents cmbSurveyName As System.Windows.Forms.ComboBox
    Protected WithEvents btnNewSurvey As System.Windows.Forms.Button
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents dtFromDate As System.Windows.Forms.DateTimePicker
    Protected WithEvents dtToDate As System.Windows.Forms.DateTimePicker
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents scMain As System.Windows.Forms.SplitContainer

    Protected WithEvents Label3 As System.Windows.Forms.Label
    Protected WithEvents tcMain As System.Windows.Forms.TabControl
    Protected WithEvents tpQuestions As System.Windows.Forms.TabPage
    Protected WithEvents scQuestions As System.Windows.Forms.SplitContainer
    Protected WithEvents pnlQB As System.Windows.Forms.Panel
    Protected WithEvents btnRemoveQ As System.Windows.Forms.Button
    Protected WithEvents btnNewQuestion As System.Windows.Forms.Button
    Protected WithEvents tpDeptFilter As System.Windows.Forms.TabPage
    Protected WithEvents pnlButtons As System.Windows.Forms.Panel
    Protected WithEvents btnClose As System.Windows.Forms.Button
    Protected WithEvents btnDone As System.Windows.Forms.Button
    Protected WithEvents btnDeleteSurvey As System.Windows.Forms.Button
    Protected WithEvents btnAddUpdateQuestion As System.Windows.Forms.Button
    Protected WithEvents btnClearQuestions As System.Windows.Forms.Button
    Protected WithEvents Label7 As System.Windows.Forms.Label
    Protected WithEvents txtSurveyName As System.Windows.Forms.TextBox
    Protected WithEvents uctChkUseDeptFilter As uctGroupCheck
    Protected WithEvents lvDeptFilter As System.Windows.Forms.ListView
End Class
End Namespace
