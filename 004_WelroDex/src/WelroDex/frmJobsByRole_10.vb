' Builds and prints a tree-style timesheet grid. SetupGrid resets the grid to one fixed header row
' and twelve columns, defines subtotal and named cell styles, runs a sum subtotal, freezes the
' first three columns and appends one named last column. AddGroupSubtotals then walks the data
' rows and inserts a tree node wherever a grouping column's value changes. PrintTimeSheetReport
' hides that last column while printing and shows it again afterward. ForwardSenderEvent hands its
' event on to ValidateAndRefresh.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports System.Data.SqlClient

Namespace WelroDex
Partial Public Class frmJobsByRole
    Inherits System.Windows.Forms.Form

#Region "Setup Grid"


    Sub SetupGrid()

        ' Detaching the data source first lets the counts below reset the grid to an unbound one
        ' with only the header row and twelve empty columns.
        grdTimeSheets.DataSource = Nothing
        grdTimeSheets.Rows.Count = 1
        grdTimeSheets.Rows.Fixed = 1
        grdTimeSheets.Cols.Count = 12
        grdTimeSheets.ClearFilter()
        ' Subtotal rows are placed above the rows they summarize, so they act as node headers in
        ' the tree outline.
        grdTimeSheets.SubtotalPosition = SubtotalPositionEnum.AboveData

        grdTimeSheets.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue

        With grdTimeSheets
            .Styles.Fixed.Font = New Font(grdTimeSheets.Font.Name, 12, FontStyle.Bold)

            With .Styles(CellStyleEnum.Subtotal0)
                .BackColor = Color.Blue
                .ForeColor = Color.White
                .Font = New Font(grdTimeSheets.Font.Name, 12, FontStyle.Bold)
            End With

            With .Styles(CellStyleEnum.Subtotal1)
                .BackColor = Color.Bisque
                .ForeColor = Color.Black
                .Font = New Font(grdTimeSheets.Font.Name, 11, FontStyle.Regular)
            End With

            With .Styles(CellStyleEnum.Subtotal2)
                .BackColor = Color.PowderBlue
                .ForeColor = Color.Black
                .Font = New Font(grdTimeSheets.Font.Name, 11, FontStyle.Regular)
            End With

            ' Three columns are fixed only while styles and captions are set; further down they
            ' are switched to frozen columns, which scroll-lock but stay part of the data area.
            .Cols.Fixed = 3
        End With

        With grdTimeSheets
            .Cols(0).Caption = Global.StringTable.StringTable.GetMessageText(319492)
            .Cols(0).Name = CStr(LookupItem(319492))
            .Cols(1).Caption = CStr(LookupItem(319434))
            .Cols(1).Name = CStr(LookupItem(29224))

            ' Any exception from removing a named style, for example when it does not exist yet,
            ' is swallowed so setup carries on.
            Try
                .Styles.Remove(CStr(LookupItem(496330)))
            Catch ex As Exception

            End Try

            Try
                .Styles.Remove(CStr(LookupItem(496558)))
            Catch ex As Exception

            End Try

            Dim stl As CellStyle = .Styles.Add(CStr(LookupItem(496600)), CStr(LookupItem(32746)))
            Dim clr As Color = Color.CornflowerBlue
            clr = clsSkin2.AdjustColor(clr, 0.4)
            stl.BackColor = clr
            stl.Font = New Font(grdTimeSheets.Font.Name, 11, FontStyle.Bold)

            Dim stlGroup As CellStyle = .Styles.Add(CStr(LookupItem(496330)), CStr(LookupItem(32746)))
            Dim clrGroup As Color = Color.CornflowerBlue
            clrGroup = clsSkin2.AdjustColor(clrGroup, 0.4)
            stlGroup.BackColor = clrGroup

            .Styles.Add(CStr(LookupItem(496372)), Global.StringTable.StringTable.GetMessageText(32746)).BackColor = Color.AliceBlue

            .Rows(0).Style = .Styles(CStr(LookupItem(496540)))
            .AllowSorting = AllowSortingEnum.None
            .AllowEditing = False
            .AllowDragging = AllowDraggingEnum.None
        End With

        grdTimeSheets.Tree.Column = 1
        ' Sums column 3 into level-0 subtotal rows grouped by changes in column 0, captioned with
        ' the looked-up text.
        grdTimeSheets.Subtotal(AggregateEnum.Sum, 0, 0, 3, Global.StringTable.StringTable.GetMessageText(496640))

        grdTimeSheets.Cols.Fixed = 0
        grdTimeSheets.Cols.Frozen = 3

        ' The count grows from twelve to thirteen, so the new column at index 12 is the one named
        ' below and hidden by PrintTimeSheetReport.
        grdTimeSheets.Cols.Count = grdTimeSheets.Cols.Count + 1
        grdTimeSheets.AutoSizeCols()
        grdTimeSheets.Cols(grdTimeSheets.Cols.Count - 1).Name = Global.StringTable.StringTable.GetMessageText(510620)

    End Sub

    ''' <summary>
    ''' Example: grouping values A, A, B give node A, A, A, node B, B. The first data row gets a
    ''' node unless its value is Nothing, because previous starts as Nothing and Object.Equals
    ''' treats two Nothings as equal.
    ''' </summary>
    Private Sub AddGroupSubtotals(ByVal groupColumn As String, ByVal level As Integer)
        Dim previous As Object = Nothing
        Dim current As Object = Nothing

        Dim rnum As Integer = grdTimeSheets.Rows.Fixed

        ' Rows.Count is read on every pass because InsertNode grows the grid during the loop.
        Do While rnum < grdTimeSheets.Rows.Count
            ' Node rows are skipped and leave previous unchanged, so a node just inserted at rnum
            ' is stepped over on the next pass.
            If Not grdTimeSheets.Rows(rnum).IsNode Then
                current = grdTimeSheets(rnum, groupColumn)

                If Not Object.Equals(current, previous) Then
                    grdTimeSheets.Rows.InsertNode(rnum, level)
                    ' The group value goes into the first non-fixed column, which is column 0 once
                    ' SetupGrid has set Cols.Fixed to 0.
                    grdTimeSheets(rnum, grdTimeSheets.Cols.Fixed) = current

                    previous = current
                End If
            End If

            rnum += 1
        Loop

    End Sub
#End Region

#Region "Control Events"
    Private Sub PrintTimeSheetReport(ByVal sender As Object, ByVal e As System.EventArgs)

        With Me.grdTimeSheets
            Dim objPrintDialog As New PrintDialog

            If objPrintDialog.ShowDialog(Me) = DialogResult.OK Then
                ' Nothing is printed or changed when the dialog is cancelled.
                .PrintParameters.PrintDocument.PrinterSettings = objPrintDialog.PrinterSettings

                'dont print the column which contains the grouping
                .Cols(.Cols.Count - 1).Visible = False

                'define the fonts to print with
                .PrintParameters.HeaderFont = New Font("Arial", 14, FontStyle.Bold)
                .PrintParameters.FooterFont = New Font("Arial", 8, FontStyle.Italic)

                'firstly add a footer
                Dim tSavedForm As String = "Printed On: " & Format(Date.Now, "MM-dd-yyyy @ h:mm tt") & _
                                                        vbCr & " Note: You must right click the " & _
                                                        "report and click fit to page once you are in preview"
                ' The same header and footer strings are also passed straight to PrintGrid below.
                .PrintParameters.Footer = tSavedForm

                Dim varHeader As String = "Job By Role Report" & vbCr & _
                                  "Selected Date Frame: " & dtpStartDate.Value.ToShortDateString & " To " & dtpEndDate.Value.ToShortDateString
                .PrintParameters.Header = varHeader

                .BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None

                .PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = 40
                .PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = 50
                .PrintParameters.PrintDocument.DefaultPageSettings.Landscape = True

                'now print!
                .PrintGrid("Grid Report", PrintGridFlags.FitToPageWidth Or PrintGridFlags.ShowPreviewDialog, varHeader, tSavedForm)

                ' The last column is shown again once PrintGrid returns.
                .Cols(.Cols.Count - 1).Visible = True
            End If
        End With
    End Sub

    Private Sub EmptyEventHandlerOne(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub EmptyEventHandlerTwo(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub EmptyEventHandlerThree(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ForwardSenderEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The original sender and arguments are passed through unchanged.
        ValidateAndRefresh(sender, e)
    End Sub

#End Region
End Class
End Namespace
