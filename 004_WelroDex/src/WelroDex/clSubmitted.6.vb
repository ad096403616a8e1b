' Returns True only when DayIsLocked holds for each day of the timesheet period.
Namespace WelroDex
Partial Public Class clSubmitted
    Public ReadOnly Property AllDaysLocked() As Boolean
        Get
            Dim i As Integer
            ' A fortnightly timesheet checks days 0 to 13, otherwise days 0 to 6.
            For i = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                If Not DayIsLocked(i) Then Return False
            Next
            Return True
        End Get
    End Property
End Class
End Namespace
