' Builds the four margin boxes and the OK and Cancel buttons in code, without a designer. It loads
' the stored margins into the boxes and writes them back when OK is clicked.
Imports WelroDex

Namespace ExportLibrary
''' <summary>
''' Lets the user set the page margins used when printing, in centimetres. OK stores them in the
''' location options and saves those; Cancel leaves them as they were.
''' </summary>
Friend Class PrintMarginsForm
    Inherits System.Windows.Forms.Form

    Private ReadOnly _left As New NumericUpDown
    Private ReadOnly _right As New NumericUpDown
    Private ReadOnly _top As New NumericUpDown
    Private ReadOnly _bottom As New NumericUpDown
    Private ReadOnly _ok As New Button
    Private ReadOnly _cancel As New Button

    Public Sub New()
        Me.Text = "Print Margins"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(260, 190)

        ' Rows sit 30 pixels apart, starting 15 pixels from the top.
        AddRow("Left (cm)", _left, 15)
        AddRow("Right (cm)", _right, 45)
        AddRow("Top (cm)", _top, 75)
        AddRow("Bottom (cm)", _bottom, 105)

        _ok.Text = "OK"
        _ok.Location = New Point(90, 145)
        ' Clicking OK, or pressing Enter through AcceptButton, runs OnOkClick and also closes the
        ' dialog with OK; Escape closes it with Cancel.
        _ok.DialogResult = DialogResult.OK
        AddHandler _ok.Click, AddressOf OnOkClick
        _cancel.Text = "Cancel"
        _cancel.Location = New Point(172, 145)
        _cancel.DialogResult = DialogResult.Cancel
        Me.Controls.Add(_ok)
        Me.Controls.Add(_cancel)
        Me.AcceptButton = _ok
        Me.CancelButton = _cancel

        ' Must come after AddRow. Until then the boxes lack the 0 to 10 range that ToUpDownValue
        ' clamps to, and setting Value outside a box's range throws.
        With _comodFiles.LocOpts.Printing
            _left.Value = ToUpDownValue(.LeftMargin)
            _right.Value = ToUpDownValue(.RightMargin)
            _top.Value = ToUpDownValue(.TopMargin)
            _bottom.Value = ToUpDownValue(.BottomMargin)
        End With
    End Sub

    Private Sub AddRow(ByVal caption As String, ByVal upDown As NumericUpDown, ByVal top As Integer)
        Dim label As New Label
        label.Text = caption
        label.AutoSize = True
        label.Location = New Point(15, top + 3)
        ' Each box takes 0 to 10 cm in steps of 0.1, shown to two decimals.
        upDown.DecimalPlaces = 2
        upDown.Increment = 0.1D
        upDown.Minimum = 0D
        upDown.Maximum = 10D
        upDown.Location = New Point(120, top)
        upDown.Width = 80
        Me.Controls.Add(label)
        Me.Controls.Add(upDown)
    End Sub

    ''' <summary>Keeps a stored margin inside the range the box accepts.</summary>
    Private Function ToUpDownValue(ByVal margin As Single) As Decimal
        ' Every box gets the same range from AddRow, so _left's limits serve all four. A stored
        ' 12.5 shows as 10 and -1 shows as 0.
        Return Math.Min(Math.Max(CDec(margin), _left.Minimum), _left.Maximum)
    End Function

    Private Sub OnOkClick(ByVal sender As Object, ByVal e As EventArgs)
        With _comodFiles.LocOpts.Printing
            .LeftMargin = CSng(_left.Value)
            .RightMargin = CSng(_right.Value)
            .TopMargin = CSng(_top.Value)
            .BottomMargin = CSng(_bottom.Value)
        End With
        ' Saved only after all four margins are set, so the stored options always hold a full set.
        _comodSerialise.WriteLocOpts(Me)
    End Sub

End Class
End Namespace
