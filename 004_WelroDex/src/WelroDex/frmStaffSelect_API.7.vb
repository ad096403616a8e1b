' Declares a form-nested comparer that stores a column index, a match text and a shared instance.
Namespace WelroDex
Partial Public Class frmStaffSelect_API
    Inherits System.Windows.Forms.Form

    Partial Private Class ColumnComparer
        Implements IComparer

        Private _columnIndex As Integer
        Private _matchText As String
        ''' <summary>
        ''' A Shared field, so every user of the class reads and replaces this one reference.
        ''' </summary>
        Friend Shared Instance As frmStaffSelect_API.ColumnComparer
    End Class

End Class
End Namespace
