' Fills a C1FlexGrid from a DataTable by copying values instead of binding. It unbinds the grid
' and matches or inserts a grid column for each table column by name. It then copies each row's
' values cell by cell into new rows below the fixed header rows. With keepPresets the existing
' non-fixed columns stay, and table columns with the same names reuse them. Errors are shown in a
' message box, and grid redraw is held off until the end.
Imports C1.Win.C1FlexGrid
Imports C1.C1Zip

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

#Region "--PRIVATE/FRIEND METHODS--"

    Private Sub LoadGridFromTable(ByVal fg As C1FlexGrid, ByVal dsCode As DataTable, Optional ByVal keepPresets As Boolean = False)

        Dim ndxR As Integer = 0, ndxC As Integer = 0, cI As Integer = 0
        Dim dr As DataRow, dcSel As DataColumn, colName As String, colCaption As String

        'Load all data
        fg.BeginUpdate()
        Try

            ' The grid is unbound so that its rows and columns can be set directly below.
            fg.DataSource = Nothing

            With fg

                'Clear the rows and, unless presets are kept, the non-fixed columns
                .Rows.Count = .Rows.Fixed
                If Not keepPresets Then .Cols.Count = .Cols.Fixed

                'Set column names and captions
                For cI = 0 To dsCode.Columns.Count - 1

                    colName = dsCode.Columns(cI).ColumnName
                    colCaption = dsCode.Columns(cI).Caption

                    ndxC = .Cols.IndexOf(colName)
                    ' A missing column is inserted at its table position offset by the fixed
                    ' columns; with one fixed column, table column 2 goes to grid index 3.
                    If ndxC < 0 Then ndxC = .Cols.Insert(cI + .Cols.Fixed).Index

                    ' An empty caption falls back to the column name.
                    fg.Cols(ndxC).Caption = If(colCaption = "", colName, colCaption)
                    fg.Cols(ndxC).Name = colName

                    'Format the column by its data type
                    If dsCode.Columns(cI).DataType Is GetType(String) Then
                        'text: no format
                    ElseIf dsCode.Columns(cI).DataType Is GetType(Date) Then
                        ' Date, Integer and Decimal columns get an empty format, while String
                        ' columns keep whatever format the column already had.
                        fg.Cols(ndxC).Format = ""
                    ElseIf dsCode.Columns(cI).DataType Is GetType(Integer) Then
                        fg.Cols(ndxC).Format = ""
                    ElseIf dsCode.Columns(cI).DataType Is GetType(Decimal) Then
                        fg.Cols(ndxC).Format = ""
                    End If

                Next

                'Add data
                ndxR = fg.Rows.Fixed
                For Each dr In dsCode.Rows

                    'Initialize row:
                    If ndxR > fg.Rows.Count - 1 Then ndxR = fg.AddItem("").Index

                    ndxC = 0
                    For Each dcSel In dsCode.Columns

                        'Find the column by name
                        If fg.Cols.IndexOf(dcSel.ColumnName) >= 0 Then

                            ndxC = fg.Cols(dcSel.ColumnName).Index

                            'Null values are set to Nothing (else "" is entered in numeric fields)
                            Try
                                If IsDBNull(dr(dcSel)) Then
                                    fg(ndxR, ndxC) = Nothing
                                Else
                                    fg(ndxR, ndxC) = dr(dcSel)
                                End If
                            Catch ex As Exception
                                ' A failing cell shows its message and copying goes on with the
                                ' next cell, so one bad value per cell can raise one message each.
                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
                            End Try

                        End If

                    Next

                    ndxR = ndxR + 1
                Next

                'Tidy the column headers
                If keepPresets Then
                    For cI = 0 To .Cols.Count - 1
                        ' Captions holding bare line feeds get CR LF, then header row 0 is
                        ' centered and sized to fit multi-line text.
                        fg.Cols(cI).Caption = Replace(fg.Cols(cI).Caption, vbLf, ControlChars.CrLf)
                    Next
                    .Rows(0).TextAlign = TextAlignEnum.CenterTop
                    .AutoSizeRow(0)
                End If

            End With

        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try

        ' Autosize errors are ignored, and EndUpdate runs outside the outer Try, so redraw resumes
        ' even after a failed load.
        Try
            fg.AutoSizeCols()
        Catch ex As Exception
        End Try
        fg.EndUpdate()

    End Sub

#End Region

End Class
End Namespace
