' Serializable holder of three public, writable Boolean options.
Namespace WelroDex.LorvoNo.BridaToClasses
    <Serializable()> Public Class clOtherSettings
        Public CreateShiftForUnknownStaff As Boolean
        Public IgnoreBlankSSOperators As Boolean
        Public PreserveBridaToShiftsForUnknownOPS As Boolean
        Public Sub New()
            ' Constructor turns all three options on; without it each Boolean would stay False.
            PreserveBridaToShiftsForUnknownOPS = True
            CreateShiftForUnknownStaff = True
            IgnoreBlankSSOperators = True
        End Sub
    End Class
End Namespace
