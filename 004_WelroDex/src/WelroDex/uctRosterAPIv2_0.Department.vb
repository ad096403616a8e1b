Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0

    ''' <summary>
    ''' The department the control was placed for by the form's designer (Nothing: none).
    ''' </summary>
    Public Property Department_ID As String

End Class
End Namespace
