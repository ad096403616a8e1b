' Adds a helper that removes character code 30 from strings, and a Cancel handler that disposes
' the form.
Namespace WelroDex
Partial Public Class frmNewLookSettingsRoster
    Inherits Form

    'Utilities

    Public Function StripCtlChars(ByVal fromString As String) As String
        ' Removes every occurrence of character code 30 and leaves all other characters unchanged.
        Return Replace(fromString, Chr(30), "")
    End Function

    Private Sub nbtCancel_Click(sender As Object, e As EventArgs) Handles nbtCancel.Click
        ' Disposing the form closes it.
        Me.Dispose()
    End Sub

End Class
End Namespace
