' Copies a DataTable into a ComponentOne FlexGrid, either rebuilding the grid's columns from the
' table or adding rows to what is already there. Table columns are matched to grid columns by
' name, and any table column with no grid column of that name is skipped. Errors raised during the
' load are shown in a message box on the parent form. Painting is held off until the load ends.
Imports System.Security.Cryptography
Imports WelroDex.BridaToAPI_v2_1
Imports System.ServiceModel
Imports C1.Win.C1FlexGrid
Imports C1.C1Pdf
Imports System.Data.SqlClient
Imports Renci.SshNet
Imports C1.C1Report
Imports System.Drawing.Printing
Imports System.Web.Script.Serialization
Imports Microsoft.Win32
Imports MemCompressor
Imports SolriNia

Namespace WelroDex
Partial Public Class Utils

    Public Sub LoadC1FromDataSource(ByVal ParentForm As Form, ByRef grd As C1.Win.C1FlexGrid.C1FlexGrid, ByVal dt As DataTable, Optional ByVal Init As Boolean = True, Optional ByVal WrapHeadings As Boolean = False)
        Dim RowIndex As Integer = 0
        Dim ColumnIndex As Integer = 0
        Dim c As Integer = 0
        Dim Dr As DataRow
        Dim Dc As DataColumn
        Dim bIsNumeric As Boolean

        ' Redraw is turned back on after the lock and outside the Try, so an error caught inside
        ' still leaves the grid drawable.
        grd.Redraw = False
        SyncLock grd
            Try
                ' With Init, all non-fixed rows are dropped and one grid column is made per table
                ' column after the fixed ones; e.g. 1 fixed column and 3 table columns give 4
                ' columns.
                If Init Then
                    grd.Rows.Count = grd.Rows.Fixed
                    grd.Cols.Count = dt.Columns.Count + grd.Cols.Fixed
                Else
                    RowIndex = grd.Rows.Count - 1
                    grd.Rows.Count = grd.Rows.Count + dt.Rows.Count + 1
                End If

                If Init Then
                    For c = 0 To dt.Columns.Count - 1
                        ColumnIndex = c + grd.Cols.Fixed
                        grd.Cols(ColumnIndex).Caption = dt.Columns(c).Caption
                        ' Rows below look columns up by ColumnName, and DataColumn.Caption
                        ' defaults to ColumnName, so the lookup finds this column unless a
                        ' different caption was set.
                        grd.Cols(ColumnIndex).Name = dt.Columns(c).Caption
                        grd.Cols(ColumnIndex).DataType = dt.Columns(c).DataType
                        ' Dates are shown month-first, Decimal and Double columns get an empty
                        ' format, and strings keep the default.
                        If dt.Columns(c).DataType Is GetType(String) Then
                            ' text columns keep the default format
                        ElseIf dt.Columns(c).DataType Is GetType(Decimal) Then
                            grd.Cols(ColumnIndex).Format = ""
                        ElseIf dt.Columns(c).DataType Is GetType(Date) Then
                            grd.Cols(ColumnIndex).Format = "MM/dd/yyyy"
                        ElseIf dt.Columns(c).DataType Is GetType(Double) Then
                            grd.Cols(ColumnIndex).Format = ""
                        End If
                    Next
                End If

                bIsNumeric = False
                For Each Dr In dt.Rows
                    ' AddItem appends a row at the bottom, and its Index is where this table row's
                    ' cells go.
                    RowIndex = grd.AddItem("").Index
                    ColumnIndex = 0

                    For Each Dc In dt.Columns
                        ' Looking up a missing column name throws, so the flag records whether the
                        ' grid has a column for this table column.
                        Try
                            Dim s As String = grd.Cols(Dc.ColumnName).Name
                            bIsNumeric = True
                        Catch ex As Exception
                            bIsNumeric = False
                        End Try

                        If bIsNumeric Then
                            ColumnIndex = grd.Cols(Dc.ColumnName).Index
                            Try
                                ' DBNull is stored as Nothing, so the cell shows empty.
                                If IsDBNull(Dr(Dc)) Then
                                    grd.SetData(RowIndex, ColumnIndex, Nothing)
                                Else
                                    grd.SetData(RowIndex, ColumnIndex, Dr(Dc))
                                End If
                            Catch ex As Exception
                                ' A failing cell is reported, and the loop goes on with the next
                                ' one.
                                MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
                            End Try
                        End If
                    Next
                Next

                With grd
                    ' The header row is aligned top-centre and resized to fit its captions.
                    If WrapHeadings Then
                        For c = 0 To .Cols.Count - 1
                            grd.Cols(c).Caption = Replace(grd.Cols(c).Name, "", "")
                        Next
                        .Rows(0).TextAlign = TextAlignEnum.CenterTop
                        .AutoSizeRow(0)
                    End If
                End With

            Catch ex As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            End Try
        End SyncLock
        ' Column widths are fitted once every row is in.
        grd.AutoSizeCols()
        grd.Redraw = True
    End Sub

End Class
End Namespace
