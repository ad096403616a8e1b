Namespace WelroDex
Partial Class frmNewLookLeave
    Inherits WelroDex.frmCombinedLeaveUnavailability

End Class
End Namespace
