Namespace WelroDex
Partial Class frmNewLookSalesSettings
    Inherits WelroDex.frmSalesSettings

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nlpnlSettings As System.Windows.Forms.Panel
    Friend WithEvents nlpnlSelect As System.Windows.Forms.Panel
    Friend WithEvents nlchkEnableInterface As WelroDex.NewCheckBox
    Friend WithEvents nllblSelectPOS As WelroDex.NewLabel
    Friend WithEvents nlpnlTop As System.Windows.Forms.Panel
    Friend WithEvents nlcbSalesType As WelroDex.NewCombo
    Friend WithEvents nlpnlServer As System.Windows.Forms.Panel
    Friend WithEvents nltxtServerName As WelroDex.NewTextBox
    Friend WithEvents nllblServerName As WelroDex.NewLabel
    Friend WithEvents nlpnlDepts As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents nlcbDefaultDept As WelroDex.NewCombo
    Friend WithEvents nllblSelectDept As WelroDex.NewLabel
    Friend WithEvents nllblNotLinked As WelroDex.NewLabel
    Friend WithEvents nlbtnRemoveAll As WelroDex.NewButton
    Friend WithEvents nlbtnScanPOS As WelroDex.NewButton
    Friend WithEvents nlpnlDeptLinks As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents nlcbDeptToLink As WelroDex.NewCombo
    Friend WithEvents nllblDeptLink As WelroDex.NewLabel
    Friend WithEvents nllblSelectItems As WelroDex.NewLabel
    Friend WithEvents nllblEnterPOSUnit As WelroDex.NewLabel
    Friend WithEvents nltxtPOSUnit As WelroDex.NewTextBox
    Friend WithEvents nlbtnAdd As WelroDex.NewButton
    Friend WithEvents nllblCurrentlyLinkedUnits As WelroDex.NewLabel
    Friend WithEvents nllbLinkedUnits As WelroDex.NewCheckedListBox
    Friend WithEvents nlbtnMove As WelroDex.NewButton
    Friend WithEvents nlbtnRemove As WelroDex.NewButton
    Friend WithEvents nlcbMoveToDept As WelroDex.NewCombo
    Friend WithEvents nllblSelectDeptToMove As WelroDex.NewLabel
    Friend WithEvents nlchkLoadExternalSales As WelroDex.NewCheckBox
    Friend WithEvents nlcmbTills As WelroDex.NewCombo
    Friend WithEvents ntbStoreCode As WelroDex.NewTextBox
    Friend WithEvents nlblStoreCode As WelroDex.NewLabel
    Friend WithEvents nbtRefreshCompanyFiles As WelroDex.NewButton
    Friend WithEvents ncbCompanyFiles As WelroDex.NewCombo
    Friend WithEvents nlpnlMYOB As System.Windows.Forms.Panel
    Friend WithEvents nllblPassword As WelroDex.NewLabel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nltxtPassword As WelroDex.NewTextBox
    Friend WithEvents nltxtUsername As WelroDex.NewTextBox
    Friend WithEvents nlbtnUnlink As WelroDex.NewButton
End Class
End Namespace
