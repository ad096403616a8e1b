Namespace WelroDex
''' <summary>
''' The program's text table by number, as the report generator reads it:
''' LanguageStringsData.Default.Strings.Item(n) is the hidden-string layer's text n.
''' </summary>
Public Class LanguageStringsData

    Private Shared ReadOnly _default As New LanguageStringsData

    Public Shared ReadOnly Property [Default] As LanguageStringsData
        Get
            Return _default
        End Get
    End Property

    Public ReadOnly Property Strings As StringList
        Get
            Return New StringList
        End Get
    End Property

    Public Class StringList
        Default Public ReadOnly Property Item(ByVal Index As Integer) As String
            Get
                Return Global.StringTable.StringTable.GetMessageText(Index)
            End Get
        End Property
    End Class

End Class
End Namespace
