Namespace WelroDex.LorvoNo.BridaToClasses

Partial Public Class clSimpleSalonSiteMappings

    ''' <summary>
    ''' The mappings of the rows read from the site mapping table.
    ''' </summary>
    Public Sub New(ByVal SiteRows As DataTable)
        SourceTable = SiteRows
        LoadItems()
    End Sub

End Class
End Namespace
