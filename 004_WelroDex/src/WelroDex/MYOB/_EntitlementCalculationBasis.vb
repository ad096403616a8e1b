' A plain container of untyped fields and one payroll-category reference; its empty constructor
' leaves every field as Nothing.
Namespace WelroDex.MYOB

    Public Class _EntitlementCalculationBasis
        Public Type
        Public PercentageOf
        Public PayrollCategory As _Key_Name_Type
        Public FixedHoursOf
        Public AccrualPeriod

        Public Sub New()
        End Sub

    End Class
End Namespace
