Namespace WelroDex
Partial Public Class frmUserSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' To Strip a string of certain Control Characters
    ''' </summary>
    Public Function StripCtlChars(ByVal fromString As String) As String
        ' Only line feeds, Chr(10), are removed. Carriage returns stay, so "a" & vbCrLf & "b"
        ' becomes "a" & vbCr & "b".
        Return Replace(fromString, Chr(10), "")
    End Function

End Class
End Namespace
