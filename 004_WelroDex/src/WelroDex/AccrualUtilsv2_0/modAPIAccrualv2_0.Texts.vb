Namespace WelroDex.AccrualUtilsv2_0
Partial Public Module modAPIAccrualv2_0

    ''' <summary>How balances and accrued amounts are shown in warnings and adjustment notes.</summary>
    Private Const BalFormat As String = "0.00"

    ''' <summary>The pay named in the note of an adjustment accrued on non-overtime hours, as the column note names it.</summary>
    Private Const PayTypeText As String = "main pay"

End Module
End Namespace
