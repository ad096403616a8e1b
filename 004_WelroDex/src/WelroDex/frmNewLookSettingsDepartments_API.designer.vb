Namespace WelroDex
Partial Class frmNewLookSettingsDepartments_API
    Inherits WelroDex.frmDepartments_API

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlvDepartments As WelroDex.NewListView
    Friend WithEvents nbtDelete As WelroDex.NewButton
    Friend WithEvents nbtCreate As WelroDex.NewButton
    Friend WithEvents nbtEdit As WelroDex.NewButton
    Friend WithEvents ndgMain As WelroDex.NewFlexGrid
    Friend WithEvents nckPromptDeptAtClockOn As WelroDex.NewCheckBox
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nckShowClockedInRegardless As WelroDex.NewCheckBox
    Friend WithEvents nckShowDeptFilter As WelroDex.NewGroupCheck
    Friend WithEvents nckLinkDeptsRoles As WelroDex.NewCheckBox
    Friend WithEvents nbtUp As WelroDex.NewButton
    Friend WithEvents nbtDown As WelroDex.NewButton
    Friend WithEvents btnLink As WelroDex.NewButton
    Friend WithEvents nlbtnShowImages As WelroDex.NewButton
    Friend WithEvents nlpnlImage As System.Windows.Forms.Panel
    Friend WithEvents nlbtnRemoveImage As WelroDex.NewButton
    Friend WithEvents nlbtnAddImage As WelroDex.NewButton
    Friend WithEvents nlpbDept As System.Windows.Forms.PictureBox
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nchkDeptRequiredAtClockin As WelroDex.NewCheckBox
    Friend WithEvents nlbtImport As NewButton
End Class
End Namespace
