Namespace WelroDex
''' <summary>
''' Separators used when names and lists are written out for payroll files.
''' </summary>
Public Module WLL

    ''' <summary>Between a first name and a surname.</summary>
    Public Const psFNSepStr As String = " "

    ''' <summary>Between the items of a written list.</summary>
    Public Const psSepStr2 As String = ", "

End Module
End Namespace
