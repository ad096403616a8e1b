' Holds an hourly cost and a billing rate excluding tax.
Namespace WelroDex.MYOB
Public Class _TimeBilling

    Public EmployeeBillingRateExcludingTax As Single = 0
    Public CostPerHour As Single = 0

End Class
End Namespace
