Namespace WelroDex
''' <summary>
''' Message texts the program names by constant.
''' </summary>
Public Module _comodEnums
    ''' <summary>
    ''' Shown with the retry prompt when a save did not go through and reading the data back failed too.
    ''' </summary>
    Public Const errCouldNotSave As String = "The changes could not be saved."
End Module
End Namespace
