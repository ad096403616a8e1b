Namespace WelroDex
Partial Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form

#Region " Form Designer Generated Code "


    Public WithEvents lblPublished As System.Windows.Forms.Label

#End Region

End Class
End Namespace
