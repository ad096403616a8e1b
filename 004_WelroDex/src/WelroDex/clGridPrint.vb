' Prints a C1FlexGrid as a report, optionally split into one group per distinct combination of
' values in chosen columns. The constructor takes a working grid from TheUtils.CopyFlexGrid of the
' caller's grid and formats it with PrepGrid. SetUpGridList then fills AllGrids with either the
' working grid alone or one filtered grid per key in GroupsToBreakOn, kept in matching order.
' Print goes through PrintusingPDR, which creates a PrintDocument whose BeginPrint handler builds
' one PrintDocumentGridRenderer per grid; its PrintPage handler prints pages from those renderers
' in turn, drawing a wrapped title and a page-numbered footer around each. Print1 is a separate
' path that previews or prints each grid's own PrintParameters document, one after another.
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing

Namespace WelroDex
Public Class clGridPrint
    ''' <summary>
    ''' Working grid that PrepGrid styles and SetUpGridList groups; the caller's grid is kept
    ''' separately in ActualGrid.
    ''' </summary>
    Private ffGrid As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Starts as the caller's grid PrintDocument; PrintusingPDR replaces it with a new document
    ''' that carries the BeginPrint and PrintPage handlers.
    ''' </summary>
    Private pd As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Title drawn by PrintHeader; gpPrintDocument_PrintPage rewrites it per group from PrintTitle,
    ''' which keeps the unchanged report title.
    ''' </summary>
    Private RptTitle As String
    Private PrintTitle As String
    Private ReportId As String
    Private Preview As Boolean = True
    Private PageBreakColumns As List(Of String)
    Private TitlePrintFont As New System.Drawing.Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)
    Private AllGrids As New List(Of C1.Win.C1FlexGrid.C1FlexGrid)
    Private TheUtils As New Utils
    ''' <summary>
    ''' Group keys built by SetUpGridList, matched by index to the grids in AllGrids; each key is
    ''' the trimmed break-column values, each followed by "~".
    ''' </summary>
    Private GroupsToBreakOn As New List(Of Object)
    ''' <summary>
    ''' Read with CInt in PrepGrid, so a supplied value must convert to an ARGB Integer; Nothing
    ''' falls back to AliceBlue.
    ''' </summary>
    Private AltRowColor As Object = Nothing
    ''' <summary>
    ''' PrintParameters of the working grid; PrepGrid sets its page and footer settings, and
    ''' PrintusingPDR sets its header and fit flag.
    ''' </summary>
    Private The_Print_Params As C1.Win.C1FlexGrid.GridPrinter
    Private TheLandScape As Boolean = True
    Private iFromPage As Integer
    Private iToPage As Integer
    Private ColumnsToRepeat As Integer = 0
    Private ShrinkToFit As Boolean = True
    Public Event PrintProgress(ByVal pFrom As Long, ByVal pto As Long)
    Private ActualGrid As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Fixed row count of the caller's grid, reapplied to the working grid because PrepGrid may
    ''' lower it.
    ''' </summary>
    Private NumberOfFixedRows As Integer = 0
    Private ProgressWindow As ProgressDlg
    ''' <summary>
    ''' Rebuilt by BeginPrint; entry i renders AllGrids(i).
    ''' </summary>
    Private PageRenderers As New List(Of C1.Win.C1FlexGrid.PrintDocumentGridRenderer)
    ''' <summary>
    ''' Overall page number shown in the footer; reset at BeginPrint and advanced by PrintFooter, so
    ''' it counts across all groups.
    ''' </summary>
    Private iCurrentPage As Integer = 0
    Private iTotalPages As Integer = 0

    ''' <summary>
    ''' Must run after the constructor has set TheLandScape, iFromPage, iToPage, ReportId and
    ''' AltRowColor, because it copies them into the grid's styles and print settings.
    ''' </summary>
    Public Sub PrepGrid(frmgrd As C1.Win.C1FlexGrid.C1FlexGrid)
        If Me.AltRowColor Is Nothing Then
            Me.AltRowColor = Color.AliceBlue.ToArgb
        End If

        Dim cs As C1.Win.C1FlexGrid.CellStyle ' CellStyle
        With DirectCast(frmgrd, C1.Win.C1FlexGrid.C1FlexGrid)
            With .Styles("Fixed")
                .Font = New Drawing.Font(.Font, FontStyle.Bold)
            End With
            With .Styles("Normal")
                .Font = New Drawing.Font(.Font, FontStyle.Bold)
            End With
            With .Styles("Highlight")
                .Font = New Drawing.Font(.Font, FontStyle.Bold)
            End With
            With .Styles("Search")
                .Font = New Drawing.Font(.Font, FontStyle.Bold)
            End With
            With .Styles("FrozenCols")
                .Font = New Drawing.Font(.Font, FontStyle.Bold)
            End With
            With .Styles("FrozeRows")
                .Font = New Drawing.Font(.Font, FontStyle.Bold)
            End With

            ' AltStyle derives from Normal and is applied to each fixed row below, giving them
            ' centred text on a light blue background without borders.
            cs = .Styles.Add("AltStyle", "Normal")
            With cs
                .Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                .BackColor = Color.FromName("LightBlue")
            End With

            ' Fixed rows are sized to their bold text before the merge and style changes that
            ' follow.
            For r As Integer = 0 To .Rows.Fixed - 1
                .AutoSizeRow(r)
            Next

            ' Spill lets long text run into empty neighbouring cells; the constructor afterwards
            ' puts back the caller's own merge modes.
            .AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
            .Styles.Fixed.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
            .Styles.Fixed.BackColor = Color.FromName("LightBlue")

            With .Styles.Add("Fixed_Right", .Styles.Fixed)
                .Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Double
                .Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal
                .Border.Width = 3
            End With

            For q As Integer = 0 To .Rows.Fixed - 1
                .Rows(q).Style = cs
            Next

            .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
            .Styles.SelectedColumnHeader.BackColor = .Styles.Fixed.BackColor
            .Styles.SelectedRowHeader.BackColor = .Styles.Fixed.BackColor
            .Styles.EmptyArea.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
            .Styles.EmptyArea.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Flat
            .Styles.EmptyArea.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal
            ' Example: with no colour given, AltRowColor holds Color.AliceBlue.ToArgb, so
            ' alternate rows print in AliceBlue.
            .Styles.Alternate.BackColor = Color.FromArgb(CInt(Me.AltRowColor))
            .BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
            .ExtendLastCol = True
            .VisualStyle = C1.Win.C1FlexGrid.VisualStyle.System
            ' Rows(.Rows.Fixed) is read only when the grid has a row below the fixed rows.
            ' When that first row is hidden, the fixed count drops by one.
            If .Rows.Count > .Rows.Fixed AndAlso Not .Rows(.Rows.Fixed).Visible Then
                .Rows.Fixed -= 1
            End If
            .Redraw = True
        End With

        With frmgrd.PrintParameters
            frmgrd.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
            .PrintDocument.PrinterSettings.DefaultPageSettings.Margins.Top = 1
            If TheLandScape Then
                .PrintDocument.DefaultPageSettings.Landscape = TheLandScape
            Else
                .PrintDocument.DefaultPageSettings.Landscape = False
            End If
            .Header = ""
            .PrintDocument.DefaultPageSettings.Landscape = TheLandScape
            .PrintDocument.PrinterSettings.FromPage = iFromPage
            .PrintDocument.PrinterSettings.ToPage = iToPage
            ' Margins are in hundredths of an inch: left and right 50 are half an inch, top 100 is
            ' one inch.
            .PrintDocument.DefaultPageSettings.Margins.Left = 50
            .PrintDocument.DefaultPageSettings.Margins.Right = 50
            .PrintDocument.DefaultPageSettings.Margins.Top = 100
            ' The footer reads the report id, the print time as day/month/year with a 24-hour
            ' clock, and the user name from Utils.NTDomainUserName.
            .Footer = Me.ReportId & "   Printed: " & Format(Now, "dd/MM/yyyy HH:mm") & " by " & Utils.NTDomainUserName()
            .Footer = .Footer & "   "
        End With
    End Sub

    ''' <summary>
    ''' Order matters: the fields PrepGrid reads are set first, PrepGrid then styles the working
    ''' grid, and SetUpGridList runs last so grouping sees the final fixed row count. ToPage
    ''' defaults to Integer.MaxValue, so by default there is no upper page limit.
    ''' </summary>
    Public Sub New(ByVal WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal ReportTitle As String, ByVal ReportId As String, ByVal LandScape As Boolean, ByVal Preview As Boolean, ByVal PageBreakColumns As List(Of String), Optional ByVal AltRowColor As Object = Nothing, Optional ByVal FromPage As Integer = 1, Optional ByVal ToPage As Integer = 2147483647, Optional ByVal ShrinkToFit As Boolean = True, Optional ByVal ColsToRepeatOnLeft As Integer = 0)
        NumberOfFixedRows = WhichGrid.Rows.Fixed
        ActualGrid = WhichGrid
        ffGrid = TheUtils.CopyFlexGrid(WhichGrid)
        ' Reapplied after the copy so the working grid has the same header rows as the caller's
        ' grid.
        ffGrid.Rows.Fixed = NumberOfFixedRows
        pd = WhichGrid.PrintParameters.PrintDocument
        RptTitle = ReportTitle
        PrintTitle = ReportTitle
        Me.ReportId = ReportId
        Me.Preview = Preview
        The_Print_Params = ffGrid.PrintParameters
        Me.PageBreakColumns = PageBreakColumns
        TheLandScape = LandScape
        iFromPage = FromPage
        iToPage = ToPage
        ColumnsToRepeat = ColsToRepeatOnLeft
        Me.AltRowColor = AltRowColor
        Me.ShrinkToFit = ShrinkToFit
        PrepGrid(ffGrid)
        ' PrepGrid set both merge modes to Spill; these lines restore the caller's settings.
        ffGrid.AllowMerging = WhichGrid.AllowMerging
        ffGrid.AllowMergingFixed = WhichGrid.AllowMergingFixed
        For i As Integer = 0 To ffGrid.Rows.Count
            ffGrid.Rows(0).AllowMerging = WhichGrid.Rows(0).AllowMerging
        Next
        SetUpGridList()
    End Sub

    ''' <summary>
    ''' Returns Nothing for any row.
    ''' </summary>
    Public Function BreakOnThisValue(ByVal Row As Object) As Object

        Return Nothing
    End Function

    ''' <summary>
    ''' Resets the fixed rows to the caller's count, which undoes any decrement made in PrepGrid.
    ''' With no break columns, it makes the working grid the only entry of AllGrids.
    ''' </summary>
    Public Sub SetupGridList2()
        ffGrid.Rows.Fixed = NumberOfFixedRows
        If Me.PageBreakColumns Is Nothing OrElse Me.PageBreakColumns.Count = 0 Then
            AllGrids.Add(ffGrid)
        End If
    End Sub

    ''' <summary>
    ''' Builds the group keys first, then one grid per key, so AllGrids and GroupsToBreakOn stay
    ''' aligned by index for gpPrintDocument_PrintPage and Print1.
    ''' </summary>
    Public Sub SetUpGridList()
        SetupGridList2()
        If Me.PageBreakColumns Is Nothing Then Exit Sub
        If Me.PageBreakColumns.Count = 0 Then Exit Sub

        Me.GroupsToBreakOn.Clear()
        ' Only visible data rows define keys; node rows and hidden rows are skipped. Example:
        ' break columns Region and Dept holding "North" and "Sales" give the key "North~Sales~".
        ' Keys keep the order in which they first appear, and duplicates are skipped.
        For r As Integer = ffGrid.Rows.Fixed To ffGrid.Rows.Count - 1
            If ffGrid.Rows(r).IsNode Then Continue For
            If Not ffGrid.Rows(r).Visible Then Continue For

            Dim NewGrpVal As String
            NewGrpVal = ""
            For Each col As String In Me.PageBreakColumns
                Dim dval As String
                dval = ""
                ' A cell that fails to read or convert contributes an empty value, so that column
                ' adds just "~".
                Try
                    If Not ffGrid(r, col) Is Nothing Then
                        dval = TheUtils.DBValue(ffGrid(r, col).ToString()).Trim()
                    Else
                        dval = ""
                    End If
                Catch ex As Exception
                End Try
                If Not dval Is Nothing Then
                    NewGrpVal = NewGrpVal & dval & "~"
                Else
                    NewGrpVal = NewGrpVal & "~"
                End If
            Next
            If Not Me.GroupsToBreakOn.Contains(NewGrpVal) Then
                If NewGrpVal <> "" Then
                    Me.GroupsToBreakOn.Add(NewGrpVal)
                End If
            End If
        Next

        AllGrids.Clear()
        For s As Integer = 0 To Me.GroupsToBreakOn.Count - 1
            Dim x As C1.Win.C1FlexGrid.C1FlexGrid
            ' Each group starts from a fresh grid returned by CopyFlexGrid of the working grid,
            ' and rows outside the group are then removed from it.
            x = TheUtils.CopyFlexGrid(ffGrid)

            ' Rows are walked from the bottom up so removing row r does not shift the rows still
            ' to be visited.
            For r As Integer = x.Rows.Count - 1 To x.Rows.Fixed Step -1
                If x.Rows(r).IsNode Then
                    Dim rg As CellRange = x.Rows(r).Node.GetCellRange()
                    Dim HasRows As Boolean = False
                    For k As Integer = rg.TopRow To rg.BottomRow
                        HasRows = True
                        Exit For
                    Next
                    If Not HasRows Then
                        x.Rows.Remove(r)
                    End If
                    Continue For
                End If

                Dim InGroup As Boolean = True
                Try
                    ' Compares each break column with the matching part of the key. Splitting
                    ' "North~Sales~" on "~" gives "North", "Sales" and an empty last part, and
                    ' only parts 0 and 1 are read. A row is kept only when every column matches;
                    ' an exception ends the check with the result reached so far.
                    For cb As Integer = Me.PageBreakColumns.Count - 1 To 0 Step -1
                        Dim dval As Object = x(r, Me.PageBreakColumns(cb))
                        If dval Is Nothing Then
                            dval = ""
                        End If
                        If Not TheUtils.DBValue(dval).ToString().Trim() = Me.GroupsToBreakOn(s).Split("~")(cb) Then
                            InGroup = False
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
                If Not InGroup Then
                    x.Rows.Remove(r)
                End If
            Next

            ' This second pass removes node rows whose cell range covers only their own row,
            ' meaning the filter left nothing beneath them. Because the walk goes bottom-up, inner
            ' nodes are removed first, so an outer node is judged after its emptied inner nodes
            ' are gone.
            For r As Integer = x.Rows.Count - 1 To x.Rows.Fixed Step -1
                If x.Rows(r).IsNode Then
                    Dim rg As CellRange = x.Rows(r).Node.GetCellRange()
                    Dim HasRows As Boolean = False
                    If rg.r1 = r And rg.r2 = r Then
                        HasRows = False
                    Else
                        For k As Integer = rg.TopRow To rg.BottomRow
                            HasRows = True
                            Exit For
                        Next
                    End If
                    If Not HasRows Then
                        x.Rows.Remove(r)
                    End If
                End If
            Next

            AllGrids.Add(x)
        Next
    End Sub

    ''' <summary>
    ''' Each call creates a new PrintDocument, so the handlers are attached once per document.
    ''' FitToPageWidth and the header are set on the working grid's PrintParameters, while the pages
    ''' themselves come from the renderers built in gpPrintDocument_BeginPrint.
    ''' </summary>
    Public Sub PrintusingPDR()
        Me.pd = New PrintDocument()
        If Me.ShrinkToFit Then
            Me.The_Print_Params.PrintGridFlags = C1.Win.C1FlexGrid.PrintGridFlags.FitToPageWidth
        End If
        If Me.TheLandScape Then
            Me.pd.DefaultPageSettings.Landscape = Me.TheLandScape
        Else
            Me.pd.DefaultPageSettings.Landscape = False
        End If
        Me.The_Print_Params.Header = " " & Me.RptTitle
        Me.The_Print_Params.HeaderFont = New Drawing.Font("Arial", 14, FontStyle.Bold)

        Dim layout As PageSettings = Me.pd.DefaultPageSettings
        ' In hundredths of an inch: left and right 0.05 inch, top one inch.
        layout.Margins.Left = 5
        layout.Margins.Right = 5
        layout.Margins.Top = 100

        AddHandler pd.BeginPrint, AddressOf Me.gpPrintDocument_BeginPrint
        AddHandler pd.PrintPage, AddressOf Me.gpPrintDocument_PrintPage

        ' Preview shows the document in clSkinC1PrintPreviewDialog; otherwise it goes straight to
        ' the default printer.
        If Preview Then
            Using PpvDialog As New clSkinC1PrintPreviewDialog
                PpvDialog.Text = Me.PrintTitle & " Preview"
                PpvDialog.Document = Me.pd
                PpvDialog.ShowDialog()
            End Using
        Else
            Me.pd.Print()
        End If
    End Sub

    Public Sub saveasclick(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Walks Controls, or Items for a ToolStrip, and recurses into nested children using late
    ''' binding. Each member read sits in its own Try, so controls lacking Name, Text, Tag, Controls
    ''' or Items are passed over. The loop stops once a recursive call returns a control.
    ''' </summary>
    Public Function FindControl(ByVal FromCollection As Object) As Object
        Dim Tstrgx As String
        Dim mycollection As Object
        Dim FoundControl As Object
        FoundControl = Nothing
        If TypeOf FromCollection Is ToolStrip Then
            mycollection = FromCollection.Items
        Else
            mycollection = FromCollection.Controls
        End If
        Try
            For Each ctl As Object In mycollection
                If Not FoundControl Is Nothing Then Exit For
                Tstrgx = ""
                Try
                    Tstrgx = Tstrgx & ctl.Name
                Catch ex As Exception
                End Try
                Try
                    Tstrgx &= " " + ctl.Text
                Catch ex As Exception
                End Try
                Try
                    Tstrgx = Tstrgx & " " & ctl.Tag.ToString()
                Catch ex As Exception
                End Try
                Try
                    Tstrgx = Tstrgx & "(" & ctl.GetType().Name & ")"
                Catch ex As Exception
                End Try
                Try
                    If ctl.Controls.Count > 0 Then
                        FoundControl = FindControl(ctl)
                    End If
                Catch ex As Exception
                End Try
                Try
                    If ctl.Items.Count > 0 Then
                        FoundControl = FindControl(ctl)
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        Return FoundControl
    End Function

    ''' <summary>
    ''' Prints each grid in AllGrids as its own document through its PrintParameters, with one
    ''' preview dialog or print job per grid. The counter i pairs each header with the group key at
    ''' the same index; the key is appended as is, including the trailing "~".
    ''' </summary>
    Public Sub Print1()
        Dim i As Integer
        Dim m As C1.Win.C1FlexGrid.GridPrinter
        i = 0
        For Each x As C1.Win.C1FlexGrid.C1FlexGrid In AllGrids
            m = x.PrintParameters
            m.PrintGridFlags = C1.Win.C1FlexGrid.PrintGridFlags.FitToPageWidth
            m.Header = " " & Me.RptTitle
            If GroupsToBreakOn.Count > 0 Then
                m.Header &= " - " + GroupsToBreakOn(i)
            End If
            i += 1
            m.HeaderFont = New Drawing.Font("Arial", 14, FontStyle.Bold)
            With m.PrintDocument.DefaultPageSettings
                .Margins.Left = 50
                .Margins.Right = 50
                .Margins.Top = 100
            End With

            If Preview Then
                Using p As New C1.Win.C1Preview.C1PrintPreviewDialog
                    p.Document = m.PrintDocument
                    p.ShowDialog()
                End Using
            Else
                m.PrintDocument.Print()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs at the start of each print or preview pass. It restarts the footer page count and
    ''' builds new renderers for every grid. Rows are auto-sized first so row heights fit the
    ''' printed text.
    ''' </summary>
    Private Sub gpPrintDocument_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        Me.iCurrentPage = 0
        Me.PageRenderers = New List(Of C1.Win.C1FlexGrid.PrintDocumentGridRenderer)
        For i As Integer = 0 To AllGrids.Count - 1
            AllGrids(i).AutoSizeRows()
            If ColumnsToRepeat > 0 Then
                ' Fixed columns are set to the requested count plus one; for example,
                ' ColsToRepeatOnLeft 2 gives Cols.Fixed 3.
                AllGrids(i).Cols.Fixed = ColumnsToRepeat + 1
            End If
            Dim g As C1.Win.C1FlexGrid.PrintDocumentGridRenderer
            g = New C1.Win.C1FlexGrid.PrintDocumentGridRenderer(AllGrids(i))
            If ShrinkToFit Then
                g.Options = C1.Win.C1FlexGrid.PrintGridFlags.FitToPageWidth
            Else
                g.Options = C1.Win.C1FlexGrid.PrintGridFlags.ActualSize
            End If
            Me.PageRenderers.Add(g)
            Me.iTotalPages += g.PageCount
        Next
    End Sub

    ''' <summary>
    ''' Draws the title near the top of the page, wrapped onto several lines when needed, then draws
    ''' a rule below it. It sets the renderer's FirstPageY just under the rule so the grid starts
    ''' below the title.
    ''' </summary>
    Public Sub PrintHeader(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByRef PDR As C1.Win.C1FlexGrid.PrintDocumentGridRenderer)
        Dim lstrings As List(Of String)
        lstrings = New List(Of String)
        Dim fromx As Single
        Dim sArray() As String
        Dim s As String
        Dim sf As SizeF
        Dim rc As Rectangle

        sf = ev.Graphics.MeasureString(Me.RptTitle, Me.TitlePrintFont)
        rc = ev.PageBounds
        ' Wrapping compares 1.2 times the measured width with the page width. Example: on a page
        ' 1100 wide, a title measuring 1000 gives 1200 and is wrapped. Words are added to a line
        ' until the next word would push it past the limit, and that line is then closed.
        If (sf.Width * 1.2) > rc.Width Then
            sArray = Me.RptTitle.Split(" "c)
            s = ""
            For cnt As Integer = 0 To sArray.Length - 1
                Dim st As String
                st = sArray(cnt)
                sf = ev.Graphics.MeasureString((s & " " & st).Trim(), Me.TitlePrintFont)
                rc = ev.PageBounds
                If Not (sf.Width * 1.2 <= rc.Width) Then
                    lstrings.Add(s.Trim())
                    s = ""
                End If
                s = s & " " & st
                s = s.Trim()
            Next
            If s.Trim() <> "" Then
                lstrings.Add(s)
            End If
        Else
            lstrings.Add(Me.RptTitle)
        End If

        Dim iGap As Integer
        iGap = 2
        fromx = 35
        Dim LineHeight As Integer
        Dim LineWidth As Integer
        Dim xPos As Single
        For cum As Integer = 0 To lstrings.Count - 1
            Dim st As String
            st = lstrings(cum)
            sf = ev.Graphics.MeasureString(st, Me.TitlePrintFont)
            LineHeight = CInt(sf.Height)
            sf = ev.Graphics.MeasureString(st, Me.TitlePrintFont)
            LineWidth = CInt(sf.Width)
            rc = ev.PageBounds
            ' Example: page width 1100 and line width 500 give xPos (1100 - 500) / 2.2 ≈ 272.7,
            ' slightly left of the exact centre of 300.
            xPos = rc.Width - LineWidth
            xPos = CType(xPos / 2.2, Single)
            ev.Graphics.DrawString(st, Me.TitlePrintFont, Brushes.Black, xPos, fromx)
            ' Lines start 35 down, and each following line sits its measured height plus iGap
            ' below the previous one.
            fromx += LineHeight + iGap
        Next

        Dim p As Pen
        Dim topLeft As Point
        Dim bottomRight As Point
        p = New Pen(Color.Black, 3)
        topLeft = New Point(0, CInt(fromx))
        rc = ev.PageBounds
        bottomRight = New Point(rc.Width, CInt(fromx))
        ev.Graphics.DrawLine(p, topLeft, bottomRight)
        p.Dispose()
        ' The grid begins iGap * 3 = 6 below the rule.
        PDR.FirstPageY = CInt(fromx + iGap * 3)
    End Sub

    ''' <summary>
    ''' Draws a rule and the footer text near the bottom of the page and advances iCurrentPage, so
    ''' it must be called exactly once per printed page.
    ''' </summary>
    Public Sub PrintFooter(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal pdr As C1.Win.C1FlexGrid.PrintDocumentGridRenderer)
        Dim topLeft As Point
        Dim bottomRight As Point
        Dim p As Pen
        Dim ffont As Font
        Dim s As String
        Dim rc As Rectangle

        Dim iBottomMargin As Integer = 20
        Dim iRightMargin As Integer = 30
        Dim iLeftMargin As Integer = 10
        Dim i As Single
        Dim j As Integer
        ffont = New Font(Me.TitlePrintFont.FontFamily, 8, FontStyle.Regular)

        ' Example: with page bottom 850 and font height 13, fh is 39 and the rule sits at 850 - 39
        ' - 20 = 791, with the text 3 below it at 794.
        Dim fh As Single = ffont.GetHeight(ev.Graphics) * 3
        rc = ev.PageBounds
        i = rc.Bottom - fh
        i -= iBottomMargin
        j = iLeftMargin

        p = New Pen(Color.Black, 3)
        Me.iCurrentPage += 1
        topLeft = New Point(0, CInt(i))
        rc = ev.PageBounds
        bottomRight = New Point(rc.Width, CInt(i))
        ev.Graphics.DrawLine(p, topLeft, bottomRight)

        i += 3
        s = Me.ReportId & "   Page"
        ev.Graphics.DrawString(s, ffont, Brushes.Black, j, i)

        ' The page number is right-aligned: its measured width is subtracted from a point 30 in
        ' from the right edge. Example: page width 1100 and text width 60 start it at 1010.
        s = "Page:  " & Me.iCurrentPage.ToString
        rc = ev.PageBounds
        j = rc.Width - iRightMargin
        Dim j0 As Single
        j0 = j
        Dim Len1 As SizeF = ev.Graphics.MeasureString(s, ffont)
        j = CInt(j0 - Len1.Width)
        ev.Graphics.DrawString(s, ffont, Brushes.Black, j, i)
        p.Dispose()
        ffont.Dispose()
    End Sub

    ''' <summary>
    ''' Prints one page per call from the first renderer that still has pages, so all pages of one
    ''' group come before the next and each group starts on a new page. Progress is raised for every
    ''' renderer checked, including finished ones.
    ''' </summary>
    Private Sub gpPrintDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim flag As Boolean
        flag = False
        For i As Integer = 0 To Me.PageRenderers.Count - 1
            Dim PDR As C1.Win.C1FlexGrid.PrintDocumentGridRenderer
            PDR = Me.PageRenderers(i)
            Dim s As String
            s = ""
            If Me.GroupsToBreakOn.Count > 0 Then
                ' The group key becomes a title suffix: "North~Sales~" turns into "North, Sales".
                ' Index i is valid because AllGrids, and so PageRenderers, hold one grid per key.
                s = Me.GroupsToBreakOn(i).TrimEnd("~").ToString().Replace("~", ", ")
                Me.RptTitle = Me.PrintTitle.Trim() & " - " & s
            End If
            RaiseEvent PrintProgress(PDR.CurrentPage, PDR.PageCount)
            If PDR.CurrentPage >= PDR.PageCount Then
                Continue For
            End If
            Me.PrintHeader(e, PDR)
            PDR.PrintPage(e)
            flag = True
            Me.PrintFooter(e, PDR)
            Exit For
        Next

        ' More pages remain while any renderer's CurrentPage is below its PageCount. Printing ends
        ' only because each call to PrintPage advances that renderer's CurrentPage.
        flag = False
        For p As Integer = 0 To Me.PageRenderers.Count - 1
            flag = flag Or (Me.PageRenderers(p).CurrentPage < Me.PageRenderers(p).PageCount)
            If flag Then Exit For
        Next
        e.HasMorePages = flag
    End Sub

    ''' <summary>
    ''' Public entry point; prints through the renderer path in PrintusingPDR.
    ''' </summary>
    Public Sub Print()
        PrintusingPDR()
    End Sub

End Class
End Namespace
