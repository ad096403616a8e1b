' Orders ListView items by comparing their Text values, giving a comparer that can be assigned to
' a ListView for sorting.
Namespace RosterSettings
Partial Class ClockSettingsForm
    Inherits System.Windows.Forms.Form

    Private Class ListViewItemTextComparer
        Implements System.Collections.IComparer

        Public Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' The comparison is culture-sensitive and case-sensitive, and any argument that is not
            ' a ListViewItem makes the cast throw.
            Return String.Compare(CType(x, System.Windows.Forms.ListViewItem).Text, CType(y, System.Windows.Forms.ListViewItem).Text)
        End Function
    End Class
End Class
End Namespace
