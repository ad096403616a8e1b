' Shows leave data from this form in two ways. The first captures the calendar, or its parent
' while a capture is in progress, as a bitmap and previews it landscape. The second builds a grid
' in a separate dialog from the request grid, adding a row of overlapping staff leave under each
' request. The bitmap is shared between ShowPrintPreview, which creates and disposes it, and
' PrintPage, which draws it. The grid dialog reads a nested sorted list that must already be
' stored in the Tag of btnShowCollisions.
Imports System.Drawing.Printing
Imports C1.C1Report
Imports C1.Win.C1FlexGrid
Imports WelroDex.Cloud.Session
Imports WelroDex.Cloud

Namespace WelroDex
Partial Public Class frmLeave
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both arrays have an upper bound of 139, so each has 140 slots indexed 0 to 139.
    ''' </summary>
    Dim DayLeaveCounts(139) As Integer
    Dim ColumnLists(139) As List(Of String)
    Dim _leaveLines As New List(Of String)
    Dim RowCount As Integer = -1

    ' Repeats the PrintDoc field of frmLeave.vb (line 8), the WithEvents copy that is built.
#If False Then
    Dim PrintDoc As New Printing.PrintDocument()
#End If
    ''' <summary>
    ''' Holds a value only while the preview dialog is open. PrintPage needs it to be set before it
    ''' runs.
    ''' </summary>
    Dim bmpGrid As Bitmap = Nothing

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

	End Sub

    ''' <summary>
    ''' Stretches the captured bitmap to fill the page margins. HasMorePages keeps its default of
    ''' False, so the document prints as one page.
    ''' </summary>
    Private Sub PrintPage(sender As Object, e As Printing.PrintPageEventArgs)
        e.Graphics.DrawImage(bmpGrid, e.MarginBounds)

    End Sub
    Private Sub ShowPrintPreview(sender As Object, e As System.EventArgs)
        ' Maximizing and then pumping messages lets the control lay out and repaint at its new
        ' size before it is measured and captured.
        Me.WindowState = FormWindowState.Maximized
        Application.DoEvents()
        Dim R As Rectangle = Nothing
        If AppSettings.ControlHelpers.CaptureInProgress Then
            R = New Rectangle(New Point(0, 0), _calMain.Parent.Size)
        Else
            R = New Rectangle(New Point(0, 0), _calMain.Size)
        End If
        ' The bitmap matches the captured area pixel for pixel. For example, a 1200x800 control
        ' gives a 1200x800 image, which PrintPage then scales into the margins.
        bmpGrid = New Bitmap(R.Size.Width, R.Size.Height)
        If AppSettings.ControlHelpers.CaptureInProgress Then
            _calMain.Parent.DrawToBitmap(bmpGrid, R)
        Else
            _calMain.DrawToBitmap(bmpGrid, R)
        End If

        Dim pd As New Printing.PrintDocument()
        pd.DefaultPageSettings.Landscape = True

        AddHandler pd.PrintPage, AddressOf PrintPage

        Dim ppv As New GoodPrintPreviewDialog
        ppv.WindowState = FormWindowState.Maximized
        ppv.Document = pd
        ' ShowDialog blocks until the preview closes. The document and bitmap are released only
        ' after that, so every preview render still has the image.
        ppv.ShowDialog()
        ppv.Dispose()
        pd.Dispose()
        bmpGrid.Dispose()
        bmpGrid = Nothing

    End Sub

    Private Sub HandleRefreshClick(sender As Object, e As System.EventArgs)
        BuildDayLeaveLists()
    End Sub

    Private Sub IgnoreEvent(sender As Object, e As System.EventArgs)

    End Sub

    Private Sub ReloadRequestsGrid()
        LoadRequestsGrid("")
    End Sub

    Private Sub ReloadRequestsGridDeferred()
        LoadRequestsGrid("")
    End Sub

#Region " Windows Form Designer generated code "
#End Region

    Private Sub BuildLeaveGrid(sender As System.Object, e As System.EventArgs)
        Dim g As C1FlexGrid

        Dim txt As String
        Dim idx As Integer
        Dim sl As SortedList(Of String, SortedList(Of String, List(Of Date)))
        Dim Users As SortedList(Of String, List(Of Date))
        Dim Username As String
        Dim key As String
        Dim lastCol As Integer
        Dim lastRow As Integer
        Dim newWidth As Integer

        ' A missing Tag means no overlap data has been stored, so the user gets a message and no
        ' dialog is built.
        If Me.btnShowCollisions.Tag Is Nothing Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "None to print", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        ' The outer key matches a value read from each request row. The inner key is a staff code,
        ' and each date list gives that person's overlapping leave days.
        sl = DirectCast(Me.btnShowCollisions.Tag, SortedList(Of String, SortedList(Of String, List(Of Date))))  'This is the structure we need to build a grid out of.
        Dim f As New Form

        g = New C1.Win.C1FlexGrid.C1FlexGrid
        Dim pn As New System.Windows.Forms.Panel
        Dim b As New Button

        f.StartPosition = FormStartPosition.CenterParent
        b.Text = "Print Leave Requests"
        f.Text = ""
        ' This button only closes the dialog; it does not print.
        AddHandler b.Click, Sub(s As Object, args As EventArgs) f.Close()
        pn.Controls.Add(b)
        pn.Height = b.Height + 20
        b.Dock = DockStyle.Right
        f.Controls.Add(pn)
        pn.Dock = DockStyle.Bottom
        f.Padding = New Padding(10)
        pn.Padding = f.Padding
        f.Controls.Add(g)
        g.BringToFront()
        Helpers2.SkinModule.SkinFormAndFitScreen(f, True)

        g.Dock = DockStyle.Fill
        g.AllowMerging = AllowMergingEnum.Spill
        g.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        Dim wrapStyle As CellStyle = g.Styles.Add("")
        wrapStyle.WordWrap = True
        wrapStyle.TextAlign = TextAlignEnum.LeftTop
        g.Styles.Add("").TextAlign = TextAlignEnum.LeftTop
        Dim highlightStyle As CellStyle = g.Styles.Add("")
        highlightStyle.TextAlign = TextAlignEnum.LeftTop
        highlightStyle.BackColor = GetHighlightColor()

        ' The dialog is 10% wider than the request grid; for example, a width of 1000 gives 1100.
        newWidth = CInt(Me.grdRequests.Width * 1.1)
        g.Rows.Count = 1
        g.Cols.Count = Me.grdRequests.Cols.IndexOf("") + 1
        lastCol = Me.grdRequests.Cols.IndexOf("")
        For i As Integer = 1 To lastCol
            g.SetData(0, i, Me.grdRequests.GetData(0, i))
            g.Cols(i).Name = CStr(Me.grdRequests.GetData(0, i))
        Next

        g.Cols("").Visible = False
        g.Cols("").Visible = False
        g.Cols("").Visible = False
        g.Cols("").Visible = False

        idx = 0
        lastRow = Me.grdRequests.Rows.Count - 1
        ' Each source row produces two rows, a copy and a text row beneath it. Source row r
        ' therefore lands at rows 2r-1 and 2r, after the single header row.
        For rowIdx As Integer = 1 To lastRow
            idx = g.AddItem("").Index
            key = CStr(Me.grdRequests(rowIdx, ""))
            For colIdx As Integer = 1 To Me.grdRequests.Cols.IndexOf("") - 1
                g(idx, colIdx) = Me.grdRequests.GetData(rowIdx, colIdx)
            Next
            txt = ""
            If sl.ContainsKey(key) Then
                Users = sl(key)
                For Each u As String In Users.Keys
                    Username = String.Concat("     ", App.RosterHelpers.CurrentStaff.FullNameFromCode(u, True, True, True, False))
                    Username = String.Concat(Username, "", RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(modSession.Username, u), "")
                    ' The first date in the list opens the range. With three dates, the text reads
                    ' "From" the first date "until" the third; with one date, only "From" appears.
                    ' An empty list would fail on this index.
                    Username = String.Concat(Username, "From ", Users(u)(0).ToString("dd MMM yyyy"))
                    If Users(u).Count > 1 Then
                        Username = String.Concat(Username, " until ", Users(u)(Users(u).Count - 1).ToString("dd MMM yyyy"))
                    End If
                    txt = String.Concat(txt, Username, "")
                Next
                txt = String.Concat("", txt)
            Else
                txt = ""
            End If
            idx = g.AddItem("").Index
            g(idx, "") = txt
            ' The highlight style is applied only when there is overlap text to show.
            If txt <> "" Then
                g.SetCellStyle(idx, g.Cols("").Index, g.Styles(""))
            End If
            ' Combined with Spill merging, this lets long text run across empty neighbouring
            ' cells.
            g.Rows(idx).AllowMerging = True
        Next

        ' Columns are sized first and two widths fixed afterwards, so that the row autosize
        ' measures wrapped text at the final widths.
        g.AutoSizeCols()
        g.Cols("").Width = 0
        g.Cols("").Width = 200
        g.AutoSizeRows()
        ' The height is 80% of this form's height.
        f.Size = New Size(newWidth, CInt(Me.Size.Height * 0.8))
        f.ShowDialog(Me)
        f.Dispose()

    End Sub

End Class

End Namespace
