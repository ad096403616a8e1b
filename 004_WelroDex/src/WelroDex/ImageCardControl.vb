' When the header text changes, either the label wraps within the left panel or the panel widens
' to fit the text, then the picture box shows the image keyed by that text.
Namespace WelroDex
Public Class ImageCardControl

    Private Sub lblHeader_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles lblHeader.TextChanged

        Dim lngWidth As Integer
        Dim t As Size

        If lblHeader.Text.Contains("UNREADABLE_STRING") Then
            lblHeader.AutoSize = False
            ' A maximum height of zero leaves height unbounded, so the label grows downward at the
            ' panel's width.
            lblHeader.MaximumSize = New Size(lhsHEader.Width, 0)
            lblHeader.AutoSize = True
        Else
            Dim textUtils As New Utils
            t = textUtils.Textwidth(lblHeader, lblHeader.Text)
            lngWidth = t.Width

            ' The panel only grows, so a shorter header keeps the earlier width.
            If lhsHEader.Width < lngWidth Then
                lhsHEader.Width = lngWidth
            End If
        End If

        ChangeImage()

    End Sub


    Public Sub ChangeImage()
        ' Text with no matching key leaves the current image shown.
        If ImagesToUse.Images.ContainsKey(lblHeader.Text) Then
            lhsPB.Image = ImagesToUse.Images(lblHeader.Text)

        End If
    End Sub


    Private Sub Card_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lhspanel.MouseEnter, rhsPanel.MouseEnter, MyBase.MouseEnter

    End Sub

    Private Sub Card_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lhspanel.MouseLeave, rhsPanel.MouseLeave, MyBase.MouseLeave

    End Sub

End Class
End Namespace
