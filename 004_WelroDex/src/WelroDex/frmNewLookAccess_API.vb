' Declares an empty class inside the namespace; it has no members, state or behavior.
Namespace WelroDex
Public Class frmNewLookAccess_API

End Class
End Namespace
