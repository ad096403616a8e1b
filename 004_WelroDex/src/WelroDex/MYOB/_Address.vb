Namespace WelroDex.MYOB
    ''' <summary>
    ''' One address of a contact (customer or employee) as the accounting API sends and takes it.
    ''' Members stay Nothing when the API leaves them out.
    ''' </summary>
    Public Class _Address
        Public Street As Object
        Public City As Object
        Public State As Object
        Public PostCode As Object
        Public Phone1 As Object
        Public Phone2 As Object
        Public Phone3 As Object
        Public Email As Object
    End Class
End Namespace
