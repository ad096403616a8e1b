Namespace CompilerShims
Partial Module RosterHelpers

	Partial Public Class PageIndex

        ''' <summary>
        ''' The site's place among the open sites (PageIndexes is kept sorted by site), which the
        ''' multi-site reports put in their page column so each site starts its own page; -1 when
        ''' the site is not listed.
        ''' </summary>
        Public ReadOnly Property PageIndex As Integer
            Get
                Return PageIndexes.IndexOfValue(Me)
            End Get
        End Property

        ''' <summary>
        ''' The site whose payroll this site is paid through: the main site for a site with a
        ''' separate payroll, otherwise the site itself (the index's LookupKey).
        ''' </summary>
        Public ReadOnly Property ParentSiteCode As String
            Get
                Return LookupKey
            End Get
        End Property

        ''' <summary>The same place counted from 1.</summary>
        Public ReadOnly Property PageNumber As Integer
            Get
                Return PageIndex + 1
            End Get
        End Property

    End Class

End Module
End Namespace
