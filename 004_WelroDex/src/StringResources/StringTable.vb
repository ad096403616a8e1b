' Nine public string fields in a module act as values shared across the program; none is
' initialized here, so each is Nothing until assigned.
Namespace StringResources
    Friend Module StringTable
        Public ResourceString01 As String
        Public ResourceString02 As String
        Public ResourceString03 As String
        Public ResourceString04 As String
        Public ResourceString05 As String
        Public ResourceString06 As String
        Public ResourceString07 As String
        Public ResourceString08 As String
        Public ResourceString09 As String
    End Module
End Namespace
