Namespace WelroDex
Partial Class frmNewLookSettingsPayrollConnection
    Inherits frmSettingsDB

End Class
End Namespace
