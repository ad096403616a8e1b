Namespace WelroDex
''' <summary>
''' Fixed key formats the program's stored values are written in. A class, not a module, so that
''' its members are reached only by qualified name and DateFormat does not hide VB's DateFormat.
''' </summary>
Public NotInheritable Class _comodKeyDefinitions

    ''' <summary>
    ''' The date-only form the overtime cycle start dates are read back through (ISO order, so
    ''' CDate gives the same date under any regional setting).
    ''' </summary>
    Public Const DateFormat As String = "yyyy-MM-dd"

End Class
End Namespace
