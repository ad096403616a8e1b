Namespace WelroDex
Partial Class frmNewLookSettingsDepartments_API
    Inherits frmDepartments_API

End Class
End Namespace
