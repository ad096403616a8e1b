' Adds a private nested type pairing display text with an integer sequence number.
Namespace WelroDex
Partial Public Class frmNewLookStaffEdit_API
    Inherits WelroDex.frmStaffEdit_API

    Private Class LookupItem
        Public Label As String = ""
        Public Sequence As Integer = 0

        Public Sub New(text As String, sequenceNo As Integer)
            Label = text
            Sequence = sequenceNo
        End Sub

        ''' <summary>
        ''' Returning Label lets list controls that display items through ToString show the text
        ''' instead of the type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Label
        End Function
    End Class

End Class
End Namespace
