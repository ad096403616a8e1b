' Lists the files of one folder in a grid, lets the user tick CSV files, previews their joined
' text and a free output name, then writes the merged file and renames each source. FolderPath
' must be set before the form loads, because Load runs DoInit, which calls Loadfiles to rebuild
' the grid. AfterEdit builds the preview and the name, and btnMerge_Click reads them back from
' txtResult and lblNewFile. Processedfiles keeps renamed sources across reloads, so they are
' listed as their own block.
Imports System.Text.RegularExpressions

Namespace WelroDex
Public Class frmCombineTaldeTecCSV
    ''' <summary>
    ''' Read by Loadfiles and by both merge handlers to build paths; it stays empty unless the path
    ''' constructor is used.
    ''' </summary>
    Public FolderPath As String = ""
    ''' <summary>
    ''' Holds renamed source files by their new paths, and Loadfiles lists them after the current
    ''' CSV files.
    ''' </summary>
    Public Processedfiles As List(Of IO.FileInfo) = New List(Of IO.FileInfo)
    ''' <summary>
    ''' Rebuilt on every Loadfiles call, holding each CSV path found, with no duplicates.
    ''' </summary>
    Public TimesheetFiles As List(Of String) = New List(Of String)
    Public Sub New()

        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' Opens on the folder of clock-on files to combine; it is read when the form loads.
    ''' </summary>
    Public Sub New(ByVal FolderPath As String)
        Me.New()
        Me.FolderPath = FolderPath
    End Sub
    ''' <summary>
    ''' Files are loaded before the capture check, so the grid is filled even when skinning is
    ''' skipped; in the designer neither step runs.
    ''' </summary>
    Public Sub DoInit()
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Loadfiles()
        End If
        If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub frmCombineTaldeTecCSV_Load(sender As Object, e As EventArgs) Handles Me.Load
        DoInit()
    End Sub
#Region "Load form"
    Public Sub Loadfiles()
        Dim namestonote As List(Of IO.FileInfo)
        Dim unnamed As List(Of IO.FileInfo)
        Dim all() As List(Of IO.FileInfo)

        Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim filecount As Integer
        Dim i As Integer
        Dim filename As String
        Dim row As C1.Win.C1FlexGrid.Row
        Dim fileinf As IO.FileInfo
        Dim listfile As IO.FileInfo
        Dim items, total As Integer
        Dim icurrent As List(Of IO.FileInfo)
        Dim j, totalitems As Integer
        Dim iscsv As Boolean

        TimesheetFiles = New List(Of String)
        files = My.Computer.FileSystem.GetFiles(FolderPath)

        lblFolder.Text = FolderPath

        ' Leaves only the header row, so every call rebuilds the rows from scratch.
        grdFiles.Rows.Count = 1

        With grdFiles
            ' Columns are cleared and re-added so that repeated reloads do not stack duplicate
            ' columns.
            .Cols.Count = 0
            Dim col As C1.Win.C1FlexGrid.Column = .Cols.Add
            col.Caption = "Select"
            col.Name = "Select"
            col.DataType = GetType(Boolean)

            col = .Cols.Add
            col.Name = "oldfname"
            col.Caption = "oldfname"

            col = .Cols.Add
            col.Name = StringTable.StringTable.GetMessageText(325340)
            col.Caption = StringTable.StringTable.GetMessageText(325360)
            col.DataType = GetType(Date)
            col.Format = StringTable.StringTable.GetMessageText(325380)

            col = .Cols.Add
            col.Name = "newfname"
            col.Visible = False

            col = .Cols.Add
            col.Name = StringTable.StringTable.GetMessageText(325452)
            col.Visible = False

            ' Any earlier "Old" style is removed first, ignoring errors, so each reload starts
            ' from one fresh definition.
            Try
                .Styles.Remove("Old")
            Catch ex As Exception

            End Try
            Dim cellstyle As C1.Win.C1FlexGrid.CellStyle = .Styles.Add("Old", "")
            ' Hiding the image hides the Boolean check box in cells that get this style.
            cellstyle.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.Hide
        End With

        namestonote = New List(Of IO.FileInfo)
        unnamed = New List(Of IO.FileInfo)

        filecount = files.Count - 1
        i = 0

        ' CSV files go to one list, while other files go to the unnamed list only if no entry in
        ' Processedfiles has the same full path, so a renamed file is listed once.
        Do While i <= filecount
            filename = files(i)
            fileinf = My.Computer.FileSystem.GetFileInfo(filename)
            If fileinf.Extension.ToLower = ".csv" Then
                namestonote.Add(fileinf)
                If Not TimesheetFiles.Contains(filename) Then
                    TimesheetFiles.Add(filename)
                End If
            Else
                If Not Processedfiles.Exists(Function(p) p.FullName = fileinf.FullName) Then
                    unnamed.Add(fileinf)
                End If
            End If
            i += 1
        Loop

        ' The sort key is the write time formatted as text plus the name, compared as strings, so
        ' the order follows that text and not the date value.
        namestonote.Sort(Function(x, y) (x.LastWriteTime.ToString(StringTable.StringTable.GetMessageText(16910)) & x.Name).CompareTo(y.LastWriteTime.ToString(StringTable.StringTable.GetMessageText(16910)) & y.Name))
        unnamed.Sort(Function(x, y) x.Name.CompareTo(y.Name))

        ' Rows are added block by block: current CSVs, then processed files, then the other files.
        all = New List(Of IO.FileInfo)() {namestonote, Processedfiles, unnamed}

        total = all.Length - 1
        items = 0
        Do While items <= total
            icurrent = all(items)
            totalitems = icurrent.Count - 1
            j = 0
            Do While j <= totalitems
                iscsv = False
                listfile = icurrent(j)
                If listfile.Extension.ToLower = ".csv" Then
                    iscsv = True
                End If
                ' Reduces to "is CSV or show-all is ticked", so non-CSV files appear only with the
                ' box checked.
                If (iscsv AndAlso Not chkShowallFiles.Checked) OrElse chkShowallFiles.Checked Then
                    row = grdFiles.Rows.Add
                    row("Select") = False
                    row("oldfname") = listfile.Name
                    row("newfname") = listfile.FullName
                    row(StringTable.StringTable.GetMessageText(325452)) = listfile.Extension
                    row(StringTable.StringTable.GetMessageText(325360)) = listfile.LastWriteTime
                    ' Non-CSV rows get the "Old" style, which hides their Select check box.
                    If Not iscsv Then
                        grdFiles.SetCellStyle(row.Index, grdFiles.Cols("Select").Index, "Old")
                    End If
                End If
                j += 1
            Loop
            items += 1
        Loop

        grdFiles.AutoSizeCols()
        ' Merging stays off until AfterEdit sees at least one ticked row.
        btnMerge.Enabled = False
    End Sub

#End Region


#Region "Merge Files"
    ''' <summary>
    ''' Cancels edits on the header row and on every column after the first, so only the Select box
    ''' can change.
    ''' </summary>
    Private Sub grdFiles_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdFiles.BeforeEdit

        If Me.grdFiles.Row < 1 Then
            e.Cancel = True
            Exit Sub
        End If
        If Me.grdFiles.Col > 0 Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Reads every ticked file as ASCII in grid order and joins the texts end to end, with nothing
    ''' inserted between files.
    ''' </summary>
    Private Sub grdFiles_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdFiles.AfterEdit


        Dim changed As List(Of C1.Win.C1FlexGrid.Row) = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdFiles, "Select", True)
        Dim row As C1.Win.C1FlexGrid.Row
        Dim i As Integer
        Dim ext As String
        Dim oldfname As String
        Dim fullname As Object
        Dim contents As String
        Dim fname() As String
        Dim infikaoldna As String
        Dim finame As String
        Dim basename As String
        Dim totrw As Integer
        Dim rownbr As Integer
        Dim newname As String

        finame = ""
        infikaoldna = ""
        ext = StringTable.StringTable.GetMessageText(17374)
        For Each row In changed
            oldfname = CStr(row("oldfname"))
            fullname = row("newfname")
            contents = My.Computer.FileSystem.ReadAllText(CStr(fullname), System.Text.Encoding.ASCII)
            fname = oldfname.Split(" "c)
            totrw = fname.Length - 2
            ' ext becomes the last space-separated word of the name: "Shift A week.csv" gives
            ' "week.csv". When several rows are ticked, the last one wins.
            ext = fname(fname.Length - 1)
            newname = ""
            rownbr = 0
            Do While rownbr <= totrw
                newname = newname & fname(rownbr) & StringTable.StringTable.GetMessageText(4832)
                rownbr += 1
            Loop
            infikaoldna = infikaoldna & contents
        Next

        ' With nothing ticked, the preview is cleared and merging is turned off.
        If changed.Count <= 0 Then
            txtResult.Text = ""
            btnMerge.Enabled = False
            Exit Sub
        End If

        i = 1
        ' Keeps the text before the first dot, so "week.csv" gives "week".
        basename = ext.Split("."c)(0)
        finame = StringTable.StringTable.GetMessageText(170306) & i & StringTable.StringTable.GetMessageText(4832) & basename & ".csv"
        ' The counter starts at 1 and rises until the built name does not exist in the folder, so
        ' earlier merge outputs are not overwritten.
        Do While IO.File.Exists(FolderPath & StringTable.StringTable.GetMessageText(17368) & finame)
            i += 1
            finame = StringTable.StringTable.GetMessageText(170306) & i & StringTable.StringTable.GetMessageText(4832) & basename & ".csv"
        Loop

        txtResult.Text = infikaoldna
        lblNewFile.Text = finame
        btnMerge.Enabled = True
    End Sub

    ''' <summary>
    ''' Replaces the output file, writes the cleaned preview, renames each ticked source, records
    ''' it, then reloads the grid.
    ''' </summary>
    Private Sub btnMerge_Click(sender As Object, e As EventArgs) Handles btnMerge.Click
        Dim changed As List(Of C1.Win.C1FlexGrid.Row)
        Dim row As C1.Win.C1FlexGrid.Row
        Dim filepath As String
        Dim newname As String
        Dim newpath As String
        Dim fileinf As IO.FileInfo
        Dim infikaoldna As String

        changed = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdFiles, "Select", True)

        ' The name was free at preview time, so a file found here appeared since then; a vanished
        ' file is ignored, and any other delete error stops before writing.
        If My.Computer.FileSystem.FileExists(FolderPath & "\" & lblNewFile.Text) Then
            Try
                My.Computer.FileSystem.DeleteFile(FolderPath & "\" & lblNewFile.Text)
            Catch ex As System.IO.FileNotFoundException
            Catch ex As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(325476) & lblNewFile.Text, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End Try
        End If

        ' The text written is the preview box as it is at click time, not a fresh read of the
        ' files.
        infikaoldna = txtResult.Text
        infikaoldna = Regex.Replace(infikaoldna, StringTable.StringTable.GetMessageText(325622), String.Empty)

        My.Computer.FileSystem.WriteAllText(FolderPath & "\" & lblNewFile.Text, infikaoldna, False, System.Text.Encoding.ASCII)

        For Each row In changed
            filepath = CStr(row("newfname"))
            ' The extension is matched in any case, so ".CSV" names are renamed too.
            newname = Regex.Replace(CStr(row(StringTable.StringTable.GetMessageText(92058))), "\.csv", Function(m As Match) StringTable.StringTable.GetMessageText(258022), RegexOptions.IgnoreCase)
            ' RenameFile takes only a new name, while the full path is needed afterwards to delete
            ' a clash and to look up the renamed file.
            newpath = Regex.Replace(CStr(row("newfname")), "\.csv", Function(m As Match) StringTable.StringTable.GetMessageText(258022), RegexOptions.IgnoreCase)
            Try
                ' Removes any file already at the target path so the rename does not collide;
                ' errors here are ignored.
                My.Computer.FileSystem.DeleteFile(newpath)
            Catch ex As Exception
            End Try
            Try
                My.Computer.FileSystem.RenameFile(filepath, newname)
                fileinf = My.Computer.FileSystem.GetFileInfo(newpath)
                ' Matching on full path keeps a file that is renamed again from being recorded
                ' twice.
                If Not Processedfiles.Exists(Function(p) p.FullName = fileinf.FullName) Then
                    Processedfiles.Add(fileinf)
                End If
            Catch ex As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Could not rename: " & filepath & " (" & ex.Message & ")", MsgBoxStyle.OkOnly, Nothing)
            End Try
        Next

        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Merged selected files in: " & FolderPath & "\" & lblNewFile.Text, MsgBoxStyle.OkOnly, "Complete")

        ' Reloading moves the renamed files into the processed block and turns merging off again.
        Loadfiles()
    End Sub


#End Region


    ''' <summary>
    ''' The show-all filter is applied only while rows are built, so every toggle must rebuild the
    ''' grid.
    ''' </summary>
    Private Sub chkShowallFiles_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowallFiles.CheckedChanged
        Loadfiles()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
End Namespace
