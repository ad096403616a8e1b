' Declares a public class inside the WelroDex namespace that has no members.
Namespace WelroDex
Public Class NewSortedCombo

End Class
End Namespace
