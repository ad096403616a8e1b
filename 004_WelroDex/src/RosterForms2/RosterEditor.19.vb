' Compares file paths by last write time, so sorting with it puts files oldest first.
Imports System.IO

Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits WelroDex.uctRosterAPIv2_0

    Public Class FileWriteTimeComparer : Implements IComparer

        Public Function Compare(ByVal a As Object, ByVal b As Object) _
               As Integer Implements IComparer.Compare

            ' Each argument's ToString is used as a path. A missing file gets a fixed earliest
            ' time and sorts first.
            Dim tA As New FileInfo(a.ToString)
            Dim tB As New FileInfo(b.ToString)
            Dim pA As DateTime = tA.LastWriteTime
            Dim pB As DateTime = tB.LastWriteTime
            ' Negative means a is older.
            Return DateTime.Compare(pA, pB)
        End Function

    End Class

End Class
End Namespace
