' Holds one page of records as a list of Item objects, with a next-page link and a count. Each
' Item ties a person reference and a payroll-details key to a pay frequency, an hours figure and a
' list of payroll-category lines.
Namespace WelroDex.MYOB

    Public Class _EmployeeStandardPayList
        Public Items As List(Of Item)
        Public NextPageLink
        Public Count

        Public Class Item

            Public UID As Guid
            Public Employee As _Key_Name_DisplayID
            Public EmployeePayrollDetails As _Key
            Public PayFrequency
            Public HoursPerPayFrequency As Single
            Public Category As _Key_Name_DisplayID
            Public Memo
            Public PayrollCategories As List(Of _EmployeeStandardPayPayrollCategory)
            Public URI
            Public RowVersion As Long

            Public Sub New()
                UID = New Guid("3faae7fb-dc8b-4c0d-9037-6e8e25d1d846")
                HoursPerPayFrequency = 0
                RowVersion = 0
            End Sub

        End Class

    End Class
End Namespace
