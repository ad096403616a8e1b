Namespace WelroDex
Partial Class frmNewLookSettingsPayrollConnection
    Inherits WelroDex.frmSettingsDB

End Class
End Namespace
