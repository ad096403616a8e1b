Namespace WelroDex.MYOB
Public Class _TimesheetLineEntry

    Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
    Private DateValue
    Public Hours As Single
    Public Processed As Boolean = False

    ''' <summary>
    ''' Bracketed because Date is a keyword. A stored Date comes back as API_Date_Format text, and
    ''' other values pass through unchanged.
    ''' </summary>
    Public Property [Date]
        Get
            If TypeOf (DateValue) Is Date OrElse TypeOf (DateValue) Is Date? Then
                Return Format(DateValue, API_Date_Format)
            End If

            Return DateValue
        End Get
        Set(ByVal value)
            DateValue = value
        End Set
    End Property

End Class
End Namespace
