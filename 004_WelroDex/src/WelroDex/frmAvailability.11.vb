Namespace WelroDex
Partial Class frmAvailability
    Inherits System.Windows.Forms.Form

    Partial Public Class ListViewItemComparer
        Implements System.Collections.IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim returnVal As Integer
            Dim strx As String
            Dim stry As String

            Dim dtx As DateTime
            Dim dty As DateTime

            Dim dblX As Double

            ' Any exception from CDate here switches this pair to numeric or text comparison.
            Try
                If _column = 3 Then
                    'First Record x to datetime saved as string
                    dtx = CDate(x.SubItems(_column).Text)
                    strx = dtx.ToString("yyyy/MM/dd")
                    'Second record Y to datetime saved as string
                    dty = CDate(y.SubItems(_column).Text)
                    stry = dty.ToString("yyyy/MM/dd")
                    'Prefix both dates with the first column and compare as text
                    strx = x.SubItems(0).Text & " " & strx
                    stry = y.SubItems(0).Text & " " & stry

                    ' Dates are written year first with padded digits, so with the same first-column
                    ' value the text order matches the date order.
                    returnVal = strx.CompareTo(stry)

                Else 'All other columns sort by datecompare
                    returnVal = Date.Compare(CDate(x.SubItems(_column).Text), CDate(y.SubItems(_column).Text))

                End If

            Catch ex As Exception

                ' Reached when either value is not a date. A failed column 3 pair then sorts by
                ' its own text, without the first column.
                If IsNumeric(x.SubItems(_column).Text) AndAlso IsNumeric(y.SubItems(_column).Text) Then 'If both can be converted to numeric sort numerically
                    dblX = Val(x.SubItems(_column).Text)

                    returnVal = dblX.CompareTo(Val(y.SubItems(_column).Text))
                Else
                    returnVal = String.Compare(x.SubItems(_column).Text, y.SubItems(_column).Text) 'Otherwise sort as string

                End If
            End Try

            If _sortOrder = SortOrder.Descending Then
                ' Only Descending reverses the result. Any other order keeps ascending.
                returnVal *= -1
            End If

            Return returnVal
        End Function

    End Class

End Class
End Namespace
