' Configures and drives a C1FlexGrid that shows exception records as an outline tree. SetupGrid
' resets the grid to a single header row, names and captions 13 columns, rebuilds the cell styles,
' sets subtotals, and appends a trailing filler column. ToggleExpansion then collapses or expands
' the outline to a level chosen by the two expansion check boxes.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmExceptionReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the outline level from the check boxes. The staff box takes priority: when it is
    ''' checked, level 2 is shown whatever the site box says. Otherwise level 1 is shown if the site
    ''' box is checked, and level 0 if it is not.
    ''' </summary>
    Sub ToggleExpansion()
        Select Case True
            Case chkExpSite.Checked
                If chkexpstaff.Checked Then
                    grdExceptions.Tree.Show(2)
                Else
                    grdExceptions.Tree.Show(1)
                End If
            Case Not chkExpSite.Checked
                If chkexpstaff.Checked Then
                    grdExceptions.Tree.Show(2)
                Else
                    grdExceptions.Tree.Show(0)
                End If
            Case Else
                grdExceptions.Tree.Show(0)
        End Select

    End Sub

    Sub SetupGrid()
        ' Cutting the rows back to the single fixed header row clears any earlier data and
        ' subtotal rows before the columns are rebuilt.
        grdExceptions.Rows.Count = 1
        grdExceptions.Rows.Fixed = 1
        grdExceptions.Cols.Count = 13
        grdExceptions.ClearFilter()
        grdExceptions.SubtotalPosition = SubtotalPositionEnum.AboveData
        grdExceptions.VisualStyle = VisualStyle.Office2010Blue
        With grdExceptions
            .Cols(0).Caption = "raw"
            .Cols(0).Name = "raw"
            .Cols(1).Caption = "raw"
            .Cols(1).Name = "Staff ID"
            .Cols(2).Caption = "Staff Name"
            .Cols(2).Name = "Staff Name"
            .Cols(3).Caption = "staffid"
            .Cols(3).Name = "staffid"
            ' The integer type and the "0" format make this the numeric column that the Subtotal
            ' call below sums.
            .Cols(3).DataType = GetType(Integer)
            .Cols(3).Format = "0"
            .Cols(4).Caption = "Staff Member"
            .Cols(4).Name = "finalstuff"
            .Cols(4).TextAlign = TextAlignEnum.CenterCenter
            .Cols(5).Caption = "Date"
            .Cols(5).Name = "Date"
            .Cols(5).Format = ""
            .Cols(5).TextAlign = TextAlignEnum.RightCenter
            .Cols(6).Caption = "Scheduled Start Time"
            .Cols(6).Name = "schedstart"
            .Cols(6).TextAlign = TextAlignEnum.CenterCenter
            .Cols(7).Caption = "Scheduled End Time"
            .Cols(7).Name = "schedend"
            .Cols(7).Format = ""
            .Cols(7).TextAlign = TextAlignEnum.RightCenter
            .Cols(8).Caption = "Exception"
            .Cols(8).Name = "exception"
            .Cols(8).TextAlign = TextAlignEnum.CenterCenter
            .Cols(9).Caption = "Clock In"
            .Cols(9).Name = "clockin"
            .Cols(9).Format = ""
            .Cols(9).TextAlign = TextAlignEnum.RightCenter
            .Cols(10).Caption = "Empty"
            .Cols(10).Name = "empty"
            .Cols(10).Format = ""
            .Cols(10).TextAlign = TextAlignEnum.RightCenter
            .Cols(11).Caption = "Clock Out"
            .Cols(11).Name = "clockout"
            .Cols(11).Format = ""
            .Cols(11).TextAlign = TextAlignEnum.RightCenter
            .Cols(12).Caption = "Total Hours Worked"
            .Cols(12).Name = "totalhours"
            .Cols(12).Format = ""
            .Cols(12).TextAlign = TextAlignEnum.RightCenter
            With .Styles.Add("Header", "Fixed")
                .TextAlign = TextAlignEnum.CenterTop
                .Font = New Font(grdExceptions.Font.Name, 12, FontStyle.Regular)
            End With
            ' The "raw" and "Highlight" styles are removed before being added again, and any
            ' exception during removal is ignored. This lets SetupGrid run more than once on the
            ' same grid.
            Try
                .Styles.Remove("raw")
            Catch ex As Exception
            End Try
            Try
                .Styles.Remove("Highlight")
            Catch ex As Exception
            End Try
            With .Styles.Add("Subtotal", "Normal")
                Dim subtotalColor As Color = Color.CornflowerBlue
                subtotalColor = clsSkin2.AdjustColor(subtotalColor, 0.4)
                .BackColor = subtotalColor
                .Font = New Font(grdExceptions.Font.Name, 11, FontStyle.Bold)
            End With
            With .Styles.Add("raw", "Normal")
                Dim rawColor As Color = Color.CornflowerBlue
                rawColor = clsSkin2.AdjustColor(rawColor, 0.4)
                .BackColor = rawColor
            End With
            .Styles.Add("alt", "Normal").BackColor = Color.AliceBlue
            .Rows(0).Style = .Styles("Header")
        End With
        ' Puts the outline tree's expand and collapse buttons in column 1.
        grdExceptions.Tree.Column = 1
        ' Adds a level-0 Sum subtotal that groups on column 0, totals column 3 and carries the
        ' "Exception Count:" caption. These subtotal rows are the outline nodes that
        ' ToggleExpansion shows or hides.
        grdExceptions.Subtotal(AggregateEnum.Sum, 0, 0, 3, "Exception Count:")
        grdExceptions.Cols.Fixed = 0
        ' The extra column is added after the 13 configured ones and named only after AutoSizeCols
        ' has run.
        grdExceptions.Cols.Count = grdExceptions.Cols.Count + 1
        grdExceptions.AutoSizeCols()
        grdExceptions.Cols(grdExceptions.Cols.Count - 1).Name = "filler"
    End Sub

End Class
End Namespace
