Namespace ElraVia
''' <summary>
''' The face-scanning time clocks that frmSelmedorFaceCheck reads. The form only holds a Scanners
''' reference; nothing reads members of it.
''' </summary>
Public Class clsExternalFacialRecognition

    Public Class Scanners
    End Class

End Class
End Namespace
