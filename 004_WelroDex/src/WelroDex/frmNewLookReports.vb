Namespace WelroDex
Partial Public Class frmNewLookReports
    Inherits frmConsolidatedReports2
    ' - Custom Controls

End Class
End Namespace
