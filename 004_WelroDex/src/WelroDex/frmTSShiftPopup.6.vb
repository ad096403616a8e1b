' Declares shared String fields on the nested colNames class; each stays Nothing until something
' assigns it.
Namespace WelroDex
Partial Public Class frmTSShiftPopup
    Inherits System.Windows.Forms.Form

    Partial Public Class colNames
        Public Shared START_TIME, END_TIME, DEPT, ROLE, OPTALLOW As String
        Public Shared Clock_TIME, Clock_IN, Clock_MobileLoc, Clock_Admin As String
    End Class

End Class
End Namespace
