' Stand-in for ComponentOne's schedule control (C1.Win.C1Schedule): the program only names the
' arguments of its selection-changed event.
Namespace C1.Win.C1Schedule

    Public Class SelectionChangedEventArgs
        Inherits EventArgs
    End Class
End Namespace
