Namespace WelroDex
''' <summary>
''' Fixed key formats the program's stored values are written in.
''' </summary>
Public Module _comodKeyDefinitions

    ''' <summary>
    ''' The date-only form the overtime cycle start dates are read back through (ISO order, so
    ''' CDate gives the same date under any regional setting).
    ''' </summary>
    Public Const DateFormat As String = "yyyy-MM-dd"

End Module
End Namespace
