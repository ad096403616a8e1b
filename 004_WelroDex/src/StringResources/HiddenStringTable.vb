' Stands in for the program's hidden-string table and token resolver, which this repository does not hold.
' Nothing is decoded: every text lookup returns String.Empty and every token lookup the default handle.

Namespace StringTable
    Friend Module StringTable
        Friend Function GetMessageText(ByVal index As Integer) As String
            Return String.Empty
        End Function
    End Module
End Namespace

Namespace WelroDex.StringResources2
    Friend NotInheritable Class StringTable
        Friend Shared Function GetMessageText(ByVal index As Integer) As String
            Return Global.StringTable.StringTable.GetMessageText(index)
        End Function
    End Class
End Namespace

Namespace WelroDex.Resources2
    Friend NotInheritable Class StringTable
        Friend Shared Function GetMessageText(ByVal index As Integer) As String
            Return Global.StringTable.StringTable.GetMessageText(index)
        End Function
    End Class
End Namespace

Namespace WelroDex.Localization
    Friend NotInheritable Class StringTable
        Friend Shared Function GetMessageText(ByVal index As Integer) As String
            Return Global.StringTable.StringTable.GetMessageText(index)
        End Function
    End Class
End Namespace

Namespace WelroDex
    Friend NotInheritable Class WLStrings
        Friend Shared Function Read(ByVal index As Integer) As String
            Return Global.StringTable.StringTable.GetMessageText(index)
        End Function
    End Class
End Namespace

Namespace Generated
    Friend Module ModuleTokenResolver
        Friend Function GetTypeHandleByToken(ByVal token As Integer) As RuntimeTypeHandle
            Return Nothing
        End Function
    End Module
End Namespace
