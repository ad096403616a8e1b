' Serializable settings holder with three public fields whose defaults the constructor sets.
Namespace WelroDex.LorvoNo.BridaToClasses
    <Serializable()> Public Class clAutoBreak
        Public IsSet As Boolean
        Public Mins As Integer
        Public AfterMins As Integer
        Public Sub New()
            ' Integer 0 converts to False here.
            IsSet = 0
            Mins = 30
            AfterMins = 299
        End Sub
    End Class
End Namespace
