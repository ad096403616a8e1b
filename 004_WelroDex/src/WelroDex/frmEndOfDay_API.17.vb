' Declares one private Boolean flag on this Windows Forms form class.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Visual Basic initializes this field to False.
    ''' </summary>
    Private blnBackupMode As Boolean

End Class
End Namespace
