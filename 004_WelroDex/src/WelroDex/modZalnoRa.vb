Namespace WelroDex
''' <summary>
''' The separators the payroll export files are written with.
''' </summary>
Public Module modZalnoRa

    ''' <summary>Ends each line of an export file.</summary>
    Public Const _DB_LINE_DELIMITER As String = vbCrLf

    ''' <summary>Joins a folder and a file name.</summary>
    Public ReadOnly _DB_DIRECTORY_DELIMITER As String = IO.Path.DirectorySeparatorChar.ToString()

End Module
End Namespace
