Namespace WelroDex
''' <summary>
''' Adds no code; the designer half inherits frmPubHolsAdd and restyles it.
''' </summary>
Public Class frmNewLookPubHolsAdd

End Class
End Namespace
