Namespace WelroDex
Partial Public Class frmUserSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' To Strip a string of certain Control Characters
    ''' </summary>
    Public Function StripCtlChars(ByVal fromString As String) As String
        ' Only line feeds, ControlChars.Lf, are removed. Carriage returns stay, so "a" & vbCrLf & "b"
        ' becomes "a" & vbCr & "b".
        Return Replace(fromString, ControlChars.Lf, "")
    End Function

End Class
End Namespace
