' Creates bold, white-backed caption labels inside a given parent control, storing each one in the
' shared _totalLabels array at the caller's index.
Namespace WelroDex
Partial Class frmViewTimesheet
    Inherits System.Windows.Forms.Form

    'cols
    ''' <summary>
    ''' _totalLabels must already be sized past Index, or this throws.
    ''' </summary>
    Protected Sub CreateCaption(ByVal Index As Integer, ByVal Text As String, ByVal TextAlign As System.Drawing.ContentAlignment, ByVal X As Integer, ByVal Width As Integer, ByVal DoubleHeight As Boolean, ByVal Name As String, ByVal Parent As System.Windows.Forms.Control)
        _totalLabels(Index) = New System.Windows.Forms.Label
        _totalLabels(Index).BackColor = System.Drawing.Color.White
        ' Setting Parent adds the label to that control's Controls collection, which makes it
        ' display there.
        _totalLabels(Index).Parent = Parent
        _totalLabels(Index).Text = Text
        _totalLabels(Index).Name = Name
        _totalLabels(Index).TextAlign = TextAlign
        ' The new font is built from the label's current font, changing only its style to Bold.
        _totalLabels(Index).Font = New System.Drawing.Font(_totalLabels(Index).Font, System.Drawing.FontStyle.Bold)
        ' When DoubleHeight is set, the label starts 15 pixels down and is 22 tall; otherwise it
        ' starts at the top and is 44 tall.
        If DoubleHeight Then
            Call _totalLabels(Index).SetBounds(X, 15, Width, 22)
        Else
            Call _totalLabels(Index).SetBounds(X, 0, Width, 44)
        End If
    End Sub
End Class
End Namespace
