' Prepares the report form for printing and tracks when its filter controls change.
' SetChangeFilters walks the control tree and attaches FilterHasChanged to each supported
' control's change event; that handler sets SelectionFilterChanged unless the form is busy or
' restoring. ShowGridContextMenu shows the column menu items only when the grid selection spans a
' single column. btnPrintPreview_Click switches the total styles to print colours, hides row 1
' when the filter row is on, prints through clGridPrint, and then puts the screen colours and row
' 1 back.
Imports System.Math
Imports WelroDex._comodFiles
Imports System.Drawing.Printing
Imports C1.C1Pdf
Imports C1.Win.C1FlexGrid
Imports MessageDialogs


Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Recurses through the control tree. Each handler is removed before it is added, so calling
    ''' this again on the same controls leaves one subscription rather than stacking duplicates.
    ''' </summary>
    Public Sub SetChangeFilters(ByRef WhichObject As System.Windows.Forms.Control)

        ' A form has no change event of its own, so only its child controls are visited.
        If TypeOf WhichObject Is System.Windows.Forms.Form Then
            For Each obj As Object In WhichObject.Controls
                SetChangeFilters(obj)
            Next
        Else
            ' The match is on the exact runtime type name, so a control derived from one of these
            ' types falls to Case Else and gets no handler.
            Select Case WhichObject.GetType.ToString
                Case GetType(System.Windows.Forms.RadioButton).ToString
                    RemoveHandler DirectCast(WhichObject, RadioButton).CheckedChanged, AddressOf FilterHasChanged
                    AddHandler DirectCast(WhichObject, RadioButton).CheckedChanged, AddressOf FilterHasChanged

                Case GetType(System.Windows.Forms.ComboBox).ToString
                    RemoveHandler DirectCast(WhichObject, ComboBox).SelectedIndexChanged, AddressOf FilterHasChanged
                    AddHandler DirectCast(WhichObject, ComboBox).SelectedIndexChanged, AddressOf FilterHasChanged

                Case GetType(System.Windows.Forms.DateTimePicker).ToString
                    RemoveHandler DirectCast(WhichObject, DateTimePicker).ValueChanged, AddressOf FilterHasChanged
                    AddHandler DirectCast(WhichObject, DateTimePicker).ValueChanged, AddressOf FilterHasChanged

                Case GetType(System.Windows.Forms.TextBox).ToString
                    RemoveHandler DirectCast(WhichObject, TextBox).TextChanged, AddressOf FilterHasChanged
                    AddHandler DirectCast(WhichObject, TextBox).TextChanged, AddressOf FilterHasChanged

                Case GetType(System.Windows.Forms.CheckBox).ToString
                    RemoveHandler DirectCast(WhichObject, CheckBox).CheckedChanged, AddressOf FilterHasChanged
                    AddHandler DirectCast(WhichObject, CheckBox).CheckedChanged, AddressOf FilterHasChanged

                Case GetType(System.Windows.Forms.NumericUpDown).ToString
                    RemoveHandler DirectCast(WhichObject, NumericUpDown).ValueChanged, AddressOf FilterHasChanged
                    AddHandler DirectCast(WhichObject, NumericUpDown).ValueChanged, AddressOf FilterHasChanged

                Case GetType(System.Windows.Forms.ListBox).ToString
                    RemoveHandler DirectCast(WhichObject, ListBox).SelectedIndexChanged, AddressOf FilterHasChanged
                    AddHandler DirectCast(WhichObject, ListBox).SelectedIndexChanged, AddressOf FilterHasChanged

                Case GetType(System.Windows.Forms.CheckedListBox).ToString
                    RemoveHandler DirectCast(WhichObject, CheckedListBox).ItemCheck, AddressOf FilterHasChanged
                    AddHandler DirectCast(WhichObject, CheckedListBox).ItemCheck, AddressOf FilterHasChanged

                Case GetType(System.Windows.Forms.ListView).ToString
                    RemoveHandler DirectCast(WhichObject, ListView).ItemChecked, AddressOf FilterHasChanged
                    AddHandler DirectCast(WhichObject, ListView).ItemChecked, AddressOf FilterHasChanged

                Case GetType(C1.Win.C1FlexGrid.C1FlexGrid).ToString
                    RemoveHandler DirectCast(WhichObject, C1.Win.C1FlexGrid.C1FlexGrid).AfterEdit, AddressOf FilterHasChanged
                    AddHandler DirectCast(WhichObject, C1.Win.C1FlexGrid.C1FlexGrid).AfterEdit, AddressOf FilterHasChanged


                ' Unsupported controls get no handler, but the check below still walks their
                ' children.
                Case Else

            End Select

            ' This lets containers such as panels and group boxes pass the wiring down to the
            ' filter controls they hold.
            If WhichObject.Controls.Count > 0 Then
                For Each obj As Object In WhichObject.Controls
                    SetChangeFilters(obj)
                Next
            End If
        End If
    End Sub

    Public Sub FilterHasChanged(ByVal sender As Object, ByVal e As EventArgs)

        ' The settings checkbox, and any change made while busy or restoring, must not mark the
        ' filters as changed.
        If sender Is chkSaveRunTimeSettings Then Exit Sub
        If IsBusy = True Then Exit Sub
        If IsRestoring Then Exit Sub

        SelectionFilterChanged = True
    End Sub

#Region " Totals "

    ''' <summary>
    ''' Returns X as the column and Y as the row. A negative hit-test row or column means the point
    ''' lies outside the grid cells, and that raises an ArgumentException.
    ''' </summary>
    Private Function GetGridCell(ByVal p As System.Drawing.Point) As System.Drawing.Point
        ' Given a point, find the row and column coordinates on the report grid

        Dim hti As HitTestInfo = ReportGrid.HitTest(p)
        If hti.Row < 0 OrElse hti.Column < 0 Then

            Throw New ArgumentException(Translate("FSGC0001E"))
        Else
            Dim cp As New System.Drawing.Point(hti.Column, hti.Row)
            Return cp
        End If

    End Function

    ''' <summary>
    ''' Hit-tests at the current mouse position. A click on row 0 also makes the clicked column
    ''' current.
    ''' </summary>
    Private Sub ShowGridContextMenu(ByVal a As Object, ByVal b As MouseEventArgs)

        Dim cp As HitTestInfo

        cp = ReportGrid.HitTest()

        If cp.Row = 0 Then

            ReportGrid.Col = cp.Column

        End If


        ' Bitwise test, so the menu items are adjusted only for right-button presses.
        If (b.Button And MouseButtons.Right) <> 0 Then

            Dim g As CellRange = ReportGrid.Selection

            ' Column-level actions need exactly one column. Selection c1=2, c2=2 shows the four
            ' items; c1=2, c2=4 hides them.
            If g.c1 = g.c2 Then

                TotalToolStripMenuItem.Visible = True

                AverageToolStripMenuItem.Visible = True

                PageBreakToolStripMenuItem.Visible = True

                HideToolStripMenuItem.Visible = True

            Else

                TotalToolStripMenuItem.Visible = False

                AverageToolStripMenuItem.Visible = False

                PageBreakToolStripMenuItem.Visible = False

                HideToolStripMenuItem.Visible = False

            End If

        End If

    End Sub

    Public Sub btnPrintPreview_Click(sender As Object, e As EventArgs) Handles btnPrintPreview.Click

        Dim lstTotalText As List(Of String)
        Dim iScratch As Integer = 0

        ' The form stays disabled until the end of this method. The Catch does not rethrow, so
        ' EnableMe(True) is reached even when printing fails.
        EnableMe(False)

        lstTotalText = New List(Of String) From {
            _moStrings(16777277), _moStrings(16777273), _moStrings(16777280),
            _moStrings(16777283), _moStrings(16777274),
            _moStrings(16777266)
        }

        Dim _boolSupressCharts As Boolean = False

        Try

            ' When the group has a filter row, row 1 is hidden so it does not print.
            _boolSupressCharts = ReportGroup.FilterRow

            If _boolSupressCharts Then

                ReportGrid.Rows(1).Visible = False

            End If

            ' print colours for the total styles
            For iScratch = 0 To lstTotalText.Count - 1
                ' Each of the six total styles, looked up by name through _moStrings, gets the
                ' print colours.
                ReportGrid.Styles(lstTotalText(iScratch)).BackColor = Color.FromArgb(Colours.Standard.ReportGenPrintTotalBackColor)
                ReportGrid.Styles(lstTotalText(iScratch)).ForeColor = Color.FromArgb(Colours.Standard.ReportGenPrintTotalTextColor)
            Next

            For iRows As Integer = 0 To ReportGrid.Rows.Count - 1

                ' Outline node rows are given the first total style so they print with those
                ' colours.
                If ReportGrid.Rows(iRows).IsNode Then

                    ReportGrid.Rows(iRows).Style = ReportGrid.Styles(_moStrings(16777277))

                End If

            Next

            ' The page layout comes from _reportInfo (orientation, shrink-to-fit, columns repeated
            ' on overflow), along with the page-break column names from GridActions and the
            ' alternate row colour.
            Dim oGridPrint As clGridPrint = New clGridPrint(ReportGrid, Me.Text, lblReportId.Text, _reportInfo.Landscape, True,
                                GridActions.PageBreaksColNames, Colours.Standard.AlternateRowBackColour,
                                1, Int32.MaxValue, _reportInfo.ShrinkToFit, _reportInfo.ColsToRepeatonOverflow)

            oGridPrint.Print()

            If _boolSupressCharts Then

                ReportGrid.Rows(1).Visible = True

            End If

        Catch oErr As Exception

            ' Row 1 is restored before the error message, so a failed print does not leave it
            ' hidden.
            If _boolSupressCharts Then ReportGrid.Rows(1).Visible = True

            MessageBoxCompat.ShowMessage(Me, oErr.Message, MsgBoxStyle.OkOnly, Nothing)

        End Try

        ' back to the screen colours for the total styles
        For iScratch = 0 To lstTotalText.Count - 1
            ' Runs on both success and caught failure, returning the total styles to their
            ' on-screen colours.
            ReportGrid.Styles(lstTotalText(iScratch)).BackColor = Color.FromArgb(Colours.Standard.ReportGenViewTotalBackColor)
            ReportGrid.Styles(lstTotalText(iScratch)).ForeColor = Color.FromArgb(Colours.Standard.ReportGenViewTotalTextColor)
        Next

        For iRow As Integer = 0 To ReportGrid.Rows.Count - 1

            ' Node rows get the first total style again after the screen colours are restored.
            If ReportGrid.Rows(iRow).IsNode Then

                ReportGrid.Rows(iRow).Style = ReportGrid.Styles(_moStrings(16777277))

            End If

        Next

        EnableMe(True)

    End Sub


#End Region
End Class
End Namespace
