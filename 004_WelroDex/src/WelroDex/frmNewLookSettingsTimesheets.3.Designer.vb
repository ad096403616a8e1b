Namespace WelroDex
Partial Class frmNewLookSettingsTimesheets
    Inherits System.Windows.Forms.Form

    Friend WithEvents nraDB As NewGroupOption
    Friend WithEvents fbdOutput As System.Windows.Forms.FolderBrowserDialog
End Class
End Namespace
