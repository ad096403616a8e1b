Imports WelroDex

Namespace CompilerShims
Partial Friend Module RosterHelpers

    ''' <summary>The per-window cache of open site files, keyed by window handle.</summary>
    Friend Function FormSiteLists() As SortedList(Of Long, SortedList(Of String, clsSiteFiles))
        Return SiteFilesByKey
    End Function

    Friend Function GetWindowSiteFiles() As SortedList(Of Long, SortedList(Of String, clsSiteFiles))
        Return SiteFilesByKey
    End Function

    ''' <summary>The site values read from Sportal, loaded on first use.</summary>
    Friend Function LoadSportalValues() As SortedList(Of String, String)
        Return SportalValues
    End Function

    ''' <summary>Makes sure the Sportal site values are loaded before a page index reads them.</summary>
    Friend Sub InitializeRuntime()
        LoadSportalValues()
    End Sub

End Module
End Namespace
