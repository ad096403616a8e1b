Namespace WelroDex
Partial Class frmNewLookImportStaff_API
    Inherits WelroDex.frmImportStaff_API

    Protected WithEvents nlpnlMatch As System.Windows.Forms.Panel
    Protected WithEvents nlpnlImport As System.Windows.Forms.Panel
    Protected WithEvents nlchkGreen As WelroDex.NewCheckBox
    Protected WithEvents nlchkBlue As WelroDex.NewCheckBox
    Protected WithEvents nlchkCheckAll As WelroDex.NewCheckBox
    Protected WithEvents nllblSetPayGroupTo As WelroDex.NewLabel
    Protected WithEvents nlcbPayGroups As WelroDex.NewCombo
    Protected WithEvents nlGridConverted As WelroDex.NewuctGrid
    Protected WithEvents NewLabel2 As WelroDex.NewLabel
    Protected WithEvents NewLabel1 As WelroDex.NewLabel
    Protected WithEvents NewLabel3 As WelroDex.NewLabel
    Protected WithEvents nlnudMobileNumber As WelroDex.NewNumericUpDown
End Class
End Namespace
