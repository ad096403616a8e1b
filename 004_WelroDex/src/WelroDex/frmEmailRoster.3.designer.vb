Namespace WelroDex
Partial Class frmEmailRoster
    Inherits System.Windows.Forms.Form

    Friend WithEvents grdMain As C1.Win.C1FlexGrid.C1FlexGrid
End Class
End Namespace
