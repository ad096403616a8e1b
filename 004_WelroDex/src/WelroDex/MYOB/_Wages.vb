' Holds pay settings: salary, hourly rate and weekly hours are Single, while pay basis and
' frequency are untyped Object fields.
Namespace WelroDex.MYOB

    Public Class _Wages
        Public PayBasis
        Public AnnualSalary As Single
        Public HourlyRate As Single
        Public PayFrequency
        Public HoursInWeeklyPayPeriod As Single
        Public WagesExpenseAccount As _Key_Name_DisplayID
        Public WageCategories As List(Of _Key_Name_Type)

        Public Sub New()
        End Sub

    End Class
End Namespace
