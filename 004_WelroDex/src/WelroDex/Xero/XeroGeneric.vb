Namespace WelroDex
''' <summary>
''' Names shared by the payroll exports.
''' </summary>
Public Module XeroGeneric

    ''' <summary>
    ''' The key of the customised-award batch the day's cost is worked from. Its text is hidden and
    ''' not rebuilt; empty, it is the key every other caller of
    ''' CustomisedAwardBatches.Items passes ("").
    ''' </summary>
    Public Const sBATCH_OTHER As String = ""
End Module
End Namespace
