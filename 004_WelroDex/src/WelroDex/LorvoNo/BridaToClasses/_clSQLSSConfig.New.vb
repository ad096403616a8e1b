Namespace WelroDex.LorvoNo.BridaToClasses

Partial Public Class _clSQLSSConfig

    ''' <summary>
    ''' The settings of the organisation OrgName, empty until LoadFromDatabase.
    ''' </summary>
    Public Sub New(ByVal OrgName As String)
        Me.OrgName = OrgName
        SiteMappings = New clSimpleSalonSiteMappings()
        StaffMappings = New clSimpleSalonStaffMappings()
    End Sub

End Class
End Namespace
