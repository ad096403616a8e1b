Imports System.Data

Namespace WelroDex.LorvoNo.BridaToClasses

Partial Public Class clSimpleSalonStaffMappings

    ''' <summary>
    ''' The mappings of the rows read from the staff mapping table.
    ''' </summary>
    Public Sub New(ByVal StaffRows As DataTable)
        Me.New()
        StaffItemTb = StaffRows
        MakeTable()
    End Sub

    Partial Friend Class DomeOperatorIndex
        ''' <summary>
        ''' The index of Config's staff mappings by operator, built at once.
        ''' </summary>
        Public Sub New(ByVal Config As clLorvoNoConfig)
            SlScl = Config
            OperatorIndex = New SortedList(Of String, List(Of SiteStaffPair))
            BuildIndex()
        End Sub

        Partial Friend Class SiteStaffPair
            Public Sub New(ByVal Site As clSimpleSalonSiteMappings.clSiteMapping, ByVal Staff As clStaffMapping)
                Me.Site = Site
                Me.Staff = Staff
            End Sub
        End Class
    End Class

End Class
End Namespace
