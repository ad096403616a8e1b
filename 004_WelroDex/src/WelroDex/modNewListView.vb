' Wraps a column index in an EventArgs subclass so event handlers receive it.
Imports System.Windows.Forms

Namespace WelroDex
Public Module modNewListView

    Public Class NewListViewArgs
        Inherits EventArgs
        Public ColumnIndex As Int32

        Public Sub New(ByVal ColumnIndex As Int32)
            Me.ColumnIndex = ColumnIndex
        End Sub
    End Class
End Module

End Namespace
