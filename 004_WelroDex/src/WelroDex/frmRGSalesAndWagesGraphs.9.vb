' Declares an enumeration, nested in this partial report form, of six report kinds, each either
' current or history.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart

Namespace WelroDex
Partial Public Class frmRGSalesAndWagesGraphs
    Inherits frmRGBaseReport


    Public Enum eWhichReport
        SalesCurrent
        SalesHistory
        WagesCurrent
        WagesHistory
        WagePercCurrent
        WagePercHistory
    End Enum

End Class
End Namespace
