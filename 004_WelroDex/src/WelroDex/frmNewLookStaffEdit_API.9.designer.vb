Namespace WelroDex
Partial Class frmNewLookStaffEdit_API
    Inherits WelroDex.frmStaffEdit_API

End Class
End Namespace
