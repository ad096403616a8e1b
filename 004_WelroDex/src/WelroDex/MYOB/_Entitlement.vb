' Holds one leave entitlement's category, assignment flag, and carry-over, year-to-date and total
' amounts.
Namespace WelroDex.MYOB
Public Class _Entitlement

    Public EntitlementCategory As _Key_Name_Type
    Public IsAssigned As Boolean = False
    Public CarryOver As Single = 0
    Public YearToDate As Single = 0
    Public Total As Single = 0

End Class
End Namespace
