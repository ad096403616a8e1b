' Turns query results into on-screen tables and runs SQL commands. LoadListViewSubTotal reads a
' query through GetDataSet. It copies the rows into a new DataTable, adding a subtotal row
' whenever a grouping column changes and a grand total at the end, then passes that table to
' LoadListView. RunSql executes a statement on a connection the caller supplies.
' LoadC1FromDataSource clears a C1FlexGrid down to its fixed rows and columns, rebuilds the
' columns by name from a DataTable, fills the cells row by row, then sizes the columns.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class Utils

    ''' <summary>
    ''' Group lists the break columns from outermost to innermost, and TotalColumns lists the
    ''' numeric columns to sum. Both lists are upper-cased in place, so the caller's lists change.
    ''' Rows are expected in group order, since a subtotal is written whenever a row's break key
    ''' differs from the previous row's.
    ''' </summary>
    Sub LoadListViewSubTotal(ParentForm As System.Windows.Forms.Form, LVControl As ListView, Sql As String, dbCon As SqlConnection, Optional ViewType As View = View.Details, Optional TotalColumns As List(Of String) = Nothing, Optional Group As List(Of String) = Nothing)

        ' SubTtl holds one running total per group level and total column; GrandTotal holds one
        ' per total column.
        Dim SubTtl(0, 0) As Double
        Dim GrandTotal(0) As Double
        Dim Data As DataTable = Nothing
        Dim Result As DataTable = Nothing
        Try
            ' If the query fails, GetDataSet shows its error and returns Nothing, and nothing is
            ' loaded.
            Data = GetDataSet(ParentForm, Sql, dbCon, False).Tables(0)
            Dim f As Integer = Data.Columns.Count
        Catch ex As Exception
            Exit Sub
        End Try
        ' Although optional, TotalColumns and Group are used here outside any Try, so callers must
        ' pass both.
        Dim cnt3 As Integer = TotalColumns.Count - 1

        Dim c As Integer
        Result = New DataTable
        For c = 0 To Group.Count - 1
            Group(c) = Group(c).ToUpper
        Next
        For Each Col As DataColumn In Data.Columns
            Dim ResultCol As DataColumn
            ResultCol = Result.Columns.Add(Col.ColumnName)
            ' Group columns become String so that the same column can hold both data values and
            ' the "[SUBTOTAL] ..." labels.
            If Group.Contains(Col.ColumnName.ToUpper) Then
                ResultCol.DataType = GetType(String)
            Else
                ResultCol.DataType = Col.DataType
            End If
        Next

        Try

            For c = 0 To TotalColumns.Count - 1
                TotalColumns(c) = TotalColumns(c).ToUpper
            Next

            For c = 0 To Group.Count - 1
                Group(c) = Group(c).ToUpper
            Next

            ReDim SubTtl(Group.Count, TotalColumns.Count)
            ReDim GrandTotal(TotalColumns.Count)
            Dim SubLV As New ListView
            Dim BreakVar As String = ""
            Dim i As Integer
            For Each LvRow As DataRow In Data.Rows
                ' The key is split on "~" below, and part l2 is paired with Group(l2), so the
                ' parts follow the order of Group.
                Dim NewBreak As String = LvSubBreak(Group, LvRow)
                ' No subtotal is written before the first row, while BreakVar is still empty.
                If NewBreak <> BreakVar And BreakVar <> "" Then
                    Dim l2 As Integer
                    Dim NewBreakArray() As String = Split(NewBreak, "~")
                    Dim OldBreakArray() As String = Split(BreakVar, "~")
                    Dim SubBreakKey As String = ""
                    ' Levels are checked innermost first, so inner subtotal rows come before outer
                    ' ones, and values are compared without regard to case.
                    For l2 = NewBreakArray.Length - 1 To 0 Step -1
                        If NewBreakArray(l2).ToUpper <> OldBreakArray(l2).ToUpper Then
                            ' If this level changed but the next inner one kept its value, that
                            ' inner group also ends here and has not been closed yet. Example: old
                            ' A~X, new B~X. Level 1 matches and is skipped, then at level 0 a
                            ' subtotal for X is written, followed by one for A.
                            If l2 < NewBreakArray.Length - 1 AndAlso NewBreakArray(l2 + 1).ToUpper = OldBreakArray(l2 + 1).ToUpper Then
                                Dim dr As DataRow = Result.NewRow
                                Dim col As String = Group(l2 + 1)
                                SubBreakKey = "[SUBTOTAL] " & OldBreakArray(l2 + 1)
                                dr(col) = SubBreakKey
                                Dim i1 As Integer
                                For i1 = 0 To TotalColumns.Count - 1
                                    dr(TotalColumns(i1)) = SubTtl(l2 + 1, i1)
                                Next
                                Result.Rows.Add(dr)
                            End If
                            Dim dr2 As DataRow = Result.NewRow
                            Dim col2 As String = Group(l2)
                            SubBreakKey = "[SUBTOTAL] " & OldBreakArray(l2)
                            dr2(col2) = SubBreakKey
                            Dim i2 As Integer
                            For i2 = 0 To TotalColumns.Count - 1
                                dr2(TotalColumns(i2)) = SubTtl(l2, i2)
                            Next
                            Result.Rows.Add(dr2)
                            ' Totals reset for this group column and every inner one, so each
                            ' subtotal row carries only the amounts of its own group.
                            Dim lvlReset As Integer
                            For lvlReset = l2 To Group.Count - 1
                                Dim subInit As Integer
                                For subInit = 0 To TotalColumns.Count - 1
                                    SubTtl(lvlReset, subInit) = 0
                                Next
                            Next
                        End If
                    Next
                End If
                ' BreakVar now holds this row's key, which the next row and the closing loop after
                ' the last row compare against.
                BreakVar = LvSubBreak(Group, LvRow)

                Dim subt As Integer
                For subt = 0 To TotalColumns.Count - 1
                    Dim cellValue As Double = 0
                    ' Nulls count as zero. Other values go through CDbl, which throws on
                    ' non-numeric text and ends the load in the Catch below.
                    If IsDBNull(LvRow(TotalColumns(subt))) Then
                        cellValue = 0
                    Else
                        cellValue = CDbl(LvRow(TotalColumns(subt)))
                    End If
                    Dim lvlAdd As Integer
                    ' Each row is added to every level, since it belongs to one group at each
                    ' level.
                    For lvlAdd = 0 To Group.Count - 1
                        SubTtl(lvlAdd, subt) += cellValue
                    Next
                    GrandTotal(subt) += cellValue
                Next
                Dim DataRow As DataRow = Result.NewRow
                With DataRow
                    Dim c1 As Integer
                    ' Values are copied by position, because Result has the same columns in the
                    ' same order; group column values are stored as text.
                    For c1 = 0 To Data.Columns.Count - 1
                        .Item(c1) = LvRow(c1)
                    Next
                End With
                Result.Rows.Add(DataRow)
            Next
            Dim SubBreakKey2 As String = ""
            Dim BreakArray() As String = Split(BreakVar, "~")
            Dim NewBreakArrayPrompt() As String = Split(BreakVar, "~")
            ' After the last row, every level is closed from innermost outwards, each with its own
            ' running totals.
            For i = BreakArray.Length - 1 To 0 Step -1
                Dim dr As DataRow = Result.NewRow
                Dim col As String = Group(i)
                SubBreakKey2 = "[SUBTOTAL] " & NewBreakArrayPrompt(i)
                dr(col) = SubBreakKey2

                Dim i1 As Integer
                For i1 = 0 To TotalColumns.Count - 1
                    dr(TotalColumns(i1)) = SubTtl(i, i1)
                Next
                Result.Rows.Add(dr)
            Next

            Dim GrandDrRow As DataRow = Result.NewRow
            ' The label goes in the first text column.
            For Each LabelCol As DataColumn In Result.Columns
                ' Since group columns are String, this is the first group column unless a String
                ' column from the query comes before it.
                If LabelCol.DataType Is GetType(String) Then
                    GrandDrRow(LabelCol) = "GRAND TOTAL"
                    Exit For
                End If
            Next
            For i = 0 To TotalColumns.Count - 1
                GrandDrRow(TotalColumns(i)) = GrandTotal(i)
            Next
            Result.Rows.Add(GrandDrRow)
            LoadListView(ParentForm, LVControl, Result, ViewType)
        Catch ex As Exception
            ' Any error after the result columns are built, including a failed number conversion,
            ' is shown to the user, and LoadListView is not reached.
            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a statement that returns no rows on Conn, which must already be open. It returns the
    ''' affected row count widened to Int64; ExecuteNonQuery gives -1 for statements such as DDL.
    ''' </summary>
    Function RunSql(Sql As String, Conn As SqlClient.SqlConnection) As Int64
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmd.Connection = Conn
        cmd.CommandText = Sql
        Return cmd.ExecuteNonQuery()
    End Function
    ''' <summary>
    ''' All existing non-fixed rows and columns are discarded first, and each DataTable column is
    ''' matched to a grid column by name.
    ''' </summary>
    Sub LoadC1FromDataSource(ParentForm As System.Windows.Forms.Form, grd As C1.Win.C1FlexGrid.C1FlexGrid, dt As DataTable, WrapHeadings As Boolean)
        Dim CurrentRow As Integer = 0
        Dim GridCol As Integer = 0
        Dim cl As Integer = 0
        Dim ColName As String
        Dim caption As String
        ' Concurrent calls that lock the same grid run one at a time. Redraw stays off while the
        ' grid is rebuilt, so it does not repaint for each cell.
        SyncLock grd
            grd.Redraw = False
            Try
                ' Detaching any bound source lets rows and columns be set by hand.
                grd.DataSource = Nothing
                With grd
                    .Rows.Count = .Rows.Fixed
                    .Cols.Count = .Cols.Fixed
                    For cl = 0 To dt.Columns.Count - 1
                        ColName = dt.Columns(cl).ColumnName
                        caption = dt.Columns(cl).Caption
                        ' After the truncation above only fixed columns remain, so a match here is
                        ' a fixed column with that name; otherwise a new column is appended.
                        GridCol = .Cols.IndexOf(ColName)
                        If GridCol < 0 Then
                            .Cols.Count = .Cols.Count + 1
                            GridCol = .Cols.Count - 1
                        End If
                        grd.Cols(GridCol).Caption = caption
                        grd.Cols(GridCol).Name = ColName
                        If dt.Columns(cl).DataType Is GetType(Boolean) Then
                            grd.Cols(GridCol).Format = "True;True;False"
                        End If
                    Next

                    CurrentRow = grd.Rows.Fixed
                    For Each dr As DataRow In dt.Rows
                        ' Rows were cut back to the fixed ones, so each data row appends one grid
                        ' row through AddItem.
                        If CurrentRow > grd.Rows.Count - 1 Then
                            CurrentRow = grd.AddItem("").Index
                        End If
                        GridCol = 0
                        For Each dc As DataColumn In dt.Columns
                            ' Cells are placed by column name rather than by position, which keeps
                            ' values aligned when a matched column sits among the fixed ones.
                            If grd.Cols.IndexOf(dc.ColumnName) >= 0 Then
                                GridCol = grd.Cols(dc.ColumnName).Index
                                Try
                                    If IsDBNull(dr(dc)) Then
                                        grd(CurrentRow, GridCol) = Nothing
                                    Else
                                        grd(CurrentRow, GridCol) = dr(dc)
                                    End If
                                Catch ex As Exception
                                    ' A cell that cannot be stored is reported, and the loop
                                    ' continues with the next cell.
                                    MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
                                End Try
                            End If
                        Next
                        CurrentRow += 1
                    Next

                    If WrapHeadings Then
                        For cl = 0 To .Cols.Count - 1
                            ' Spaces around slashes give the heading word breaks, so AutoSizeRow
                            ' can wrap a caption such as A/B over two lines.
                            grd.Cols(cl).Caption = Replace(grd.Cols(cl).Caption, "/", " / ")
                        Next
                        .Rows(0).TextAlign = TextAlignEnum.CenterTop
                        .AutoSizeRow(0)
                    End If
                End With
            Catch ex As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            End Try
        End SyncLock

        Try
            ' Sizing runs after the lock, and errors here are ignored; Redraw is turned back on
            ' even when loading failed above.
            grd.AutoSizeCols()
            If WrapHeadings Then
                grd.AutoSizeRow(0)
            End If
        Catch ex As Exception
        End Try

        grd.Redraw = True
    End Sub

End Class
End Namespace
