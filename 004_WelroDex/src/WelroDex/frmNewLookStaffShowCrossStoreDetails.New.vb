Namespace WelroDex
Partial Public Class frmNewLookStaffShowCrossStoreDetails

    ''' <summary>
    ''' Shows the stores of each member of Staff; with a SiteName, only members sited there.
    ''' </summary>
    Public Sub New(ByVal Staff As clStaff, ByVal SiteName As String)
        InitializeComponent()
        oStaff = Staff
        strSiteName = SiteName
    End Sub

End Class
End Namespace
