' Pairs a fund reference and an untyped membership number with a list of category references, all
' left Nothing by the empty constructor.
Namespace WelroDex.MYOB

    Public Class _Superannuation
        Public SuperannuationFund As _Key_Name
        Public EmployeeMembershipNumber
        Public SuperannuationCategories As List(Of _Key_Name_Type)

        Public Sub New()
        End Sub

    End Class
End Namespace
