' Gives UserInfo a lookup that returns the position of the first Items entry whose Name equals a
' site string.
Imports WelroDex.clAccess

Namespace WelroDex
Partial Public Class frmAccess_API
    Inherits System.Windows.Forms.Form

#Region "Classes"
    Partial Public Class UserInfo
        Inherits WelroDex.SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails

        Public Function IndexOf(ByVal Site As String) As Integer
            For x As Integer = 0 To Items.Count - 1
                If Items(x).Name = Site Then
                    Return x
                End If
            Next
            ' Reached when nothing matches or Items is empty, so callers get -1 as the not-found
            ' result.
            Return -1
        End Function
    End Class
#End Region
End Class
End Namespace
