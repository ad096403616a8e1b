' Describes one payroll-category line with untyped hours and amount, a calculated flag that starts
' False, and a job reference.
Namespace WelroDex.MYOB

    Public Class _EmployeeStandardPayPayrollCategory
        Public PayrollCategory As _Key_Name_Type
        Public Hours
        Public Amount
        Public IsCalculated As Boolean
        Public Job As _Key_Name_Number

        Public Sub New()
            IsCalculated = False
        End Sub

    End Class
End Namespace
