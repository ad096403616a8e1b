Namespace WelroDex
''' <summary>
''' The Companion payroll export: one CSV file per store in the chosen folder, written as
''' clDB_PaySauce_CSV writes its files (date, payroll code, category, code, hours and job on each
''' line). The job is Job1, which carries the page allocation when the company file sets one.
''' </summary>
Public Class clDB_Companion_CSV
    Inherits clDB_PaySauce_CSV
    Implements PayrollExporter.IAppInfo

    Public Shadows ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Companion"
        End Get
    End Property

End Class
End Namespace
