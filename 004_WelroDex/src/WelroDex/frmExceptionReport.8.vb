' Prints the exceptions grid, groups its rows under inserted node rows, fills the site list, and
' reruns the staff filter. Printing temporarily hides the last column of grdExceptions and sets
' the print header and footer from the date pickers. LoadSiteList builds grdsites from the stored
' credentials, which command-line arguments can replace, and the available sites, then calls
' LoadStaffList. Both filter handlers first restore grdExceptions from ResultGrid and then call
' DoFiltering, so each filter starts from the full result set. The filter handlers act only when
' IsInitialized is false and the grid has a "Staff ID" column.
Imports System.Threading
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmExceptionReport
    Inherits Form

#Region " REPORT PRINTING "

    ''' <summary>
    ''' Cancelling the printer dialog leaves the grid unchanged; on OK the chosen printer settings
    ''' are copied to the grid's print document before the fonts, texts and margins are set.
    ''' </summary>
    Private Sub PrintExceptionReport(ByVal sender As Object, ByVal e As System.EventArgs) Handles butPrint.Click
        Dim grid As C1FlexGrid = grdExceptions
        Dim pd As New PrintDialog
        Dim rptHeader, rptFooter As String
        Dim printerName As System.Drawing.Printing.PrinterSettings
        Const LANDSCAPE As Boolean = True

        printerName = pd.PrinterSettings

        'give choice of printers here

        If pd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            grid.PrintParameters.PrintDocument.PrinterSettings = pd.PrinterSettings

            ' The last column is hidden only while printing; the matching line after PrintGrid
            ' makes it visible again.
            grid.Cols(grid.Cols.Count - 1).Visible = False

            With grid.PrintParameters
                .HeaderFont = New Font("", 14.0F, FontStyle.Bold)
                .FooterFont = New Font("", 8.0F, FontStyle.Italic)
            End With

            ' The date is written as day, abbreviated month and four-digit year, and tabs push the
            ' page text away from it; "{0}" and "{1}" are left in the text for the grid's printing
            ' to fill with page number and page count.
            rptFooter = "PRINTED " & Format$(Date.Now, "dd/MMM/yyyy") & vbTab & _
                vbTab & vbTab & "Page {0} of {1}"
            grid.PrintParameters.Footer = rptFooter

            ' The header runs to two lines: the title, then the start and end picker dates
            ' separated by tabs.
            rptHeader = "EXCEPTIONS " & vbCrLf _
                & "Dates " & dtpStartDate.Value.ToShortDateString _
                & vbTab & vbTab & dtpEndDate.Value.ToShortDateString
            grid.PrintParameters.Header = rptHeader

            grid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None

            With grid.PrintParameters
                ' PrintDocument margins are in hundredths of an inch, so the left margin is 0.4
                ' inch and the top margin is 0.5 inch.
                .PrintDocument.DefaultPageSettings.Margins.Left = 40
                .PrintDocument.DefaultPageSettings.Margins.Top = 50
                .PrintDocument.DefaultPageSettings.Landscape = LANDSCAPE
            End With

            ' FitToPage scales the grid to the page width, and the page setup dialog still lets
            ' the user change the settings made above; the header text is also passed as the
            ' document name.
            grid.PrintGrid(rptHeader, _
                PrintGridFlags.FitToPage _
                Or PrintGridFlags.ShowPageSetupDialog, _
                rptHeader, rptFooter)

            grid.Cols(grid.Cols.Count - 1).Visible = True

        End If

        grid = Nothing

    End Sub

#End Region


#Region " FILTER HANDLING CONTROLS "

    ''' <summary>
    ''' Inserts a node row at level intFilterVal before each run of equal values in strCol and
    ''' copies the value into the first scrollable column. Example with Fixed = 1 and values A, A,
    ''' B: a node is inserted at row 1 and the first A moves to row 2, which now matches lastCell;
    ''' rows then read node A, A, A, node B, B. Only neighbouring rows are compared, so equal values
    ''' that are not next to each other get separate nodes.
    ''' </summary>
    Private Sub MarkRowsByValue(ByVal strCol As String, _
                                ByVal intFilterVal As Integer)

        Dim RowCount As Integer
        Dim cell As Object
        Dim lastCell As Object = Nothing

        RowCount = grdExceptions.Rows.Fixed
        Do While RowCount < grdExceptions.Rows.Count
            ' Skipping node rows keeps the loop from re-reading a node that was just inserted.
            If Not grdExceptions.Rows(RowCount).IsNode Then
                cell = grdExceptions(RowCount, strCol)
                If Not Equals(cell, lastCell) Then
                    grdExceptions.Rows.InsertNode(RowCount, intFilterVal)
                    grdExceptions(RowCount, grdExceptions.Cols.Fixed) = cell
                    lastCell = cell
                End If
            End If
            RowCount += 1
        Loop
    End Sub

#End Region

#Region " COMBO BOX HANDLING "

    Private Sub OnFirstHandlerNoOp(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles chkrvc.CheckedChanged
    End Sub


    Private Sub OnSecondHandlerNoOp(ByVal sender As Object, _
                                    ByVal e As System.EventArgs)

    End Sub


    Private Sub OnThirdHandlerNoOp(ByVal sender As Object, _
                                   ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Sends the event straight on to RunRefreshWithProgress.
    ''' </summary>
    Private Sub ForwardGridEvent(ByVal sender As Object, _
                                 ByVal e As System.EventArgs)
        RunRefreshWithProgress(sender, e)
    End Sub


    Public Sub LoadSiteList()
        Dim sname, username As String

        With grdsites
            .Cols.Count = 3
            .Cols.Fixed = 0

            .Cols(0).Caption = FLD_SITECODE
            .Cols(0).DataType = GetType(Boolean)

            .Cols(1).Caption = FLD_SITENAME

            'This is the server
            .Cols(2).Caption = FLD_SYD_HO_SITE

            .Cols(0).Name = FLD_SITECODE
            .Cols(1).Name = FLD_SITENAME
            .Cols(2).Name = FLD_SYD_HO_SITE
            .Cols(2).Visible = False

            ' Setting the count to 1 keeps only the header row and clears any earlier sites;
            ' AddItem then adds the row for the main site.
            .Rows.Count = 1
            .AddItem("")

            sname = _comodFiles.AppCredentials.Server
            username = _comodFiles.AppCredentials.Username
            Dim installCode = _comodFiles.AppCredentials.InstallCode
            Dim vendorInfo = _comodFiles.GarviDex

            ' Arguments are read only when at least five are given, since indexes 3 and 4 are
            ' read.
            If (My.Application.CommandLineArgs.Count > 4) Then

                sname = My.Application.CommandLineArgs(0)
                username = My.Application.CommandLineArgs(3)

                Dim passstr As String
                passstr = My.Application.CommandLineArgs(4)

            End If

            Dim row As Row = .Rows(.Rows.Count - 1)
            row(FLD_SITECODE) = "000000"
            row(FLD_SITENAME) = _comodFiles.Access.MainSiteName
            ' The hidden key column joins server and username with no separator between them.
            row(FLD_SYD_HO_SITE) = sname & "" & username

            ' A site gets a row only if SiteIsAvailable returns true for its username.
            For Each site As clAccess.Site In _comodFiles.Access.Sites
                If _comodFiles.Access.SiteIsAvailable(site.Username) Then
                    .AddItem("")
                    Try
                        Dim siteRow As Row = .Rows(.Rows.Count - 1)
                        siteRow(FLD_SITECODE) = "000000"
                        siteRow(FLD_SITENAME) = site.Name
                        siteRow(FLD_SYD_HO_SITE) = site.Server & "" & site.Username
                    Catch ex As Exception
                    End Try
                End If
            Next

            .AutoSizeCols()
            .Cols(1).Sort = SortFlags.Ascending
            ' Sorts by the name column using that column's ascending flag, so the main-site row is
            ' placed among the other sites by name.
            .Sort(SortFlags.UseColSort, 1, 1)
            ' The splitter is set to the width of the two visible columns plus 10 pixels.
            SplitContainer1.SplitterDistance = .Cols(0).WidthDisplay + .Cols(1).WidthDisplay + 10
        End With

        LoadStaffList()

    End Sub


#End Region

#Region " FILTERING "

    ''' <summary>
    ''' Only the Enter key does anything. The restored grid is filtered by DoFiltering, which
    ''' ProgressDlg runs from a ThreadStart while the modal dialog is shown with the staff name as
    ''' its text.
    ''' </summary>
    Private Sub OnFilterKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim s As String
        Dim staffName As String
        Dim filterStart As ThreadStart
        Dim pleasewaitdlg As Form

        If IsInitialized Then Exit Sub
        If grdExceptions.Cols.IndexOf(FLD_EMP_NO) < 0 Then Exit Sub

        staffName = cmbStaffList.Text

        Select Case e.KeyCode

            Case Keys.Enter

                CopyGrid(ResultGrid, grdExceptions)

                ' The column is checked again because CopyGrid has just replaced the grid's
                ' contents.
                If grdExceptions.Cols.IndexOf(FLD_EMP_NO) >= 0 Then
                    s = "" & staffName

                    filterStart = AddressOf DoFiltering
                    pleasewaitdlg = New ProgressDlg(s, filterStart, True)
                    Helpers2.SkinModule.SkinFormAndFitScreen(pleasewaitdlg, True)
                    pleasewaitdlg.ShowDialog()
                    pleasewaitdlg.Dispose()
                End If

        End Select

    End Sub

    Private Sub OnFourthHandlerNoOp(ByVal sender As Object, ByVal e As EventArgs) Handles cmbStaffList.Leave
    End Sub

    ''' <summary>
    ''' Does the same as the Enter path but calls DoFiltering directly, with no progress dialog.
    ''' </summary>
    Private Sub OnFilterChanged(ByVal sender As Object, ByVal e As EventArgs)

        If IsInitialized Then Exit Sub
        If grdExceptions.Cols.IndexOf(FLD_EMP_NO) < 0 Then Exit Sub

        Dim staffName As String = cmbStaffList.Text

        CopyGrid(ResultGrid, grdExceptions)

        If grdExceptions.Cols.IndexOf(FLD_EMP_NO) >= 0 Then
            DoFiltering()
        End If

    End Sub

    Private Sub ResetLayout(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Clicks outside the check column are ignored; inside it, the current row's Boolean value is
    ''' flipped.
    ''' </summary>
    Private Sub SyncSiteSelection(ByVal sender As Object, _
                                  ByVal e As System.EventArgs)

        If grdsites.Col <> 0 Then
            Exit Sub
        End If
        With grdsites
            .Item(.Row, 0) = Not .Item(.Row, 0)
        End With

    End Sub


    Private Sub OnExpandToggleClick(sender As Object, e As EventArgs)
        ToggleExpansion()
    End Sub

    Private Sub OnExpandToggleChanged(sender As Object, e As EventArgs)
        ToggleExpansion()
    End Sub

    ''' <summary>
    ''' After SetupGrid, every site row's check value is inverted; the loop starts at 1 to skip the
    ''' header row.
    ''' </summary>
    Private Sub FormatGridRows(sender As Object, e As EventArgs)

        SetupGrid()
        For rCnt As Integer = 1 To grdsites.Rows.Count - 1
            grdsites.Rows(rCnt)(0) = Not grdsites.Rows(rCnt)(0)
        Next
    End Sub


    ''' <summary>
    ''' A change to the start date rebuilds the grid through SetupGrid.
    ''' </summary>
    Private Sub OnSetupGridClick(sender As Object, e As EventArgs) Handles dtpStartDate.ValueChanged
        SetupGrid()
    End Sub

    Private Sub OnSetupGridChanged(sender As Object, e As EventArgs)
        Me.SetupGrid()
    End Sub

    Private Sub OnFifthHandlerNoOp(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' The columns of the site list and the staff column of the exceptions grid.
    ''' </summary>
    Private Const FLD_SITECODE As String = "SiteCode"
    Private Const FLD_SITENAME As String = "Site Name"
    Private Const FLD_SYD_HO_SITE As String = "Server Site"
    ''' <summary>
    ''' OnFilterKeyDown and OnFilterChanged return early unless grdExceptions has a column with this
    ''' name.
    ''' </summary>
    Private Const FLD_EMP_NO As String = "Staff ID"

    ''' <summary>
    ''' Binds the staff combo to an empty table with the Code and FullName columns that
    ''' LoadStaffCombo fills, selecting no one.
    ''' </summary>
    Public Sub LoadStaffList()
        Dim staffTable As New DataTable
        staffTable.Columns.Add("Code")
        staffTable.Columns.Add("FullName")
        cmbStaffList.DataSource = staffTable
        cmbStaffList.DisplayMember = "FullName"
        cmbStaffList.ValueMember = "Code"
        ' With index -1 nothing is selected, so the combo shows empty text until an item is
        ' chosen.
        cmbStaffList.SelectedIndex = -1
    End Sub
End Class
End Namespace
