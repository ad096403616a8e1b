Namespace WelroDex
Partial Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

End Class
End Namespace
