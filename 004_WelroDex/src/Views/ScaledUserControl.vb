' Declares an empty class, visible only within its assembly, with no members.
Namespace Views
Friend Class ScaledUserControl

End Class
End Namespace
