Namespace WelroDex
Partial Public Class frmTSShiftPopup
    Inherits System.Windows.Forms.Form

    Partial Public Class colNames

    End Class

End Class
End Namespace
