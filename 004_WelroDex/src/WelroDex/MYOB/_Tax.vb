' Groups tax settings: file number, tax table, withholding variation rate, yearly rebates, extra
' tax per pay and category.
Namespace WelroDex.MYOB
Public Class _Tax

    Public TaxFileNumber
    Public TaxTable As _Key_Name
    Public WithholdingVariationRate As Double = 0
    Public TotalRebatesPerYear As Single = 0
    Public ExtraTaxPerPay As Single = 0
    Public TaxCategory As _Key_Name_Type

End Class
End Namespace
