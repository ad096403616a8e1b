Namespace WelroDex
Partial Class frmNewLookImportStaff_API
   Inherits frmImportStaff_API

    Protected WithEvents nTitle As NewTitleBar
    Protected WithEvents nbtNext As NewButton
    Protected WithEvents nbtCancel As NewButton
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Protected WithEvents nlpnlMain As System.Windows.Forms.Panel
    Protected WithEvents nlbtFile As NewButton
    Protected WithEvents nllblDateFormat As NewLabel
    Protected WithEvents nllblFileImport As NewLabel
    Protected WithEvents nltxtLocation As NewTextBox
    Protected WithEvents nlcboFormat As NewCombo
    Protected WithEvents nllblMatchEmployee As NewLabel
    Protected WithEvents nltxtOther As NewTextBox
    Protected WithEvents nlpnlMappings As System.Windows.Forms.Panel
    Protected WithEvents NewLabel14 As NewLabel
    Protected WithEvents nlnudStartDate As NewNumericUpDown
    Protected WithEvents NewLabel13 As NewLabel
    Protected WithEvents nlnudGender As NewNumericUpDown
    Protected WithEvents NewLabel12 As NewLabel
    Protected WithEvents nlnudInactive As NewNumericUpDown
    Protected WithEvents NewLabel11 As NewLabel
    Protected WithEvents nlnudEmailAddress As NewNumericUpDown
    Protected WithEvents NewLabel10 As NewLabel
    Protected WithEvents nlnudPayGroup As NewNumericUpDown
    Protected WithEvents NewLabel9 As NewLabel
    Protected WithEvents nlnudBaseHourly As NewNumericUpDown
    Protected WithEvents NewLabel7 As NewLabel
    Protected WithEvents nlnudDateOfBirth As NewNumericUpDown
    Protected WithEvents NewLabel6 As NewLabel
    Protected WithEvents nlnudFirstName As NewNumericUpDown
    Protected WithEvents NewLabel5 As NewLabel
    Protected WithEvents nlnudSurname As NewNumericUpDown
    Protected WithEvents NewLabel4 As NewLabel
    Protected WithEvents NewLabel8 As NewLabel
    Protected WithEvents nlnudPayrollCodeMappings As NewNumericUpDown
    Protected WithEvents nbtPrevious As NewButton
    Protected WithEvents nlgrdMapping As NewuctGrid
    Protected WithEvents nlraComma As NewRadioButton
    Protected WithEvents nlraTabs As NewRadioButton
    Protected WithEvents nlraSpace As NewRadioButton
    Protected WithEvents nlraSemi As NewRadioButton
    Protected WithEvents nlraOther As NewRadioButton
    Protected WithEvents nlraPayrollCode As NewRadioButton
    Protected WithEvents nlraName As NewRadioButton
End Class
End Namespace
