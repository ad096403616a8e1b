Namespace WelroDex
Partial Class frmNewLookImportAccruals
    Inherits frmImportAccruals

    Protected WithEvents NewTitleBar1 As NewTitleBar
    Protected WithEvents nbtPrevious As NewButton
    Protected WithEvents nbtNext As NewButton
    Protected WithEvents nbtCancel As NewButton
    Protected WithEvents nlpnlImport As System.Windows.Forms.Panel
    Protected WithEvents nlchkCheckAll As NewCheckBox
    Protected WithEvents nlGridConverted As NewuctGrid
    Protected WithEvents nlcboFormat As NewCombo
    Protected WithEvents nllblFormat As NewLabel
    Protected WithEvents nllblSelectFile As NewLabel
    Protected WithEvents nltxtSelectFile As NewTextBox
    Protected WithEvents nlbtnImport As NewButton
End Class
End Namespace
