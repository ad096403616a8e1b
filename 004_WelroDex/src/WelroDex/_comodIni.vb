Namespace WelroDex
''' <summary>
''' Formats the payroll database files are written in.
''' </summary>
Public Module _comodIni

    ''' <summary>Times of day in a payroll import file, e.g. 09:30.</summary>
    Public Const DBTimeFormat As String = "HH:mm"

End Module
End Namespace
