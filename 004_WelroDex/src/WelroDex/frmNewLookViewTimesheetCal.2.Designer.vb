Namespace WelroDex
Partial Class frmNewLookViewTimesheetCal
    Inherits WelroDex.frmViewTimesheet

End Class
End Namespace
