' Fills the layout preview grid from a file and places rendered column-mapping labels into its
' cells. Browsing picks a file, puts its path in the file name box and hands off to
' ConvertFileToGrid. LoadLayoutFile copies a grid built from an XML file into fGreFileView,
' shifted by one row and one column so the top row and left column carry zero-based indexes.
' StyleLayoutCell snapshots a mapping's label into a bitmap, shows that bitmap in one cell, keeps
' the label as the cell's user data and resizes the row and column to fit it.
Imports System.Xml
Imports C1.Win.C1FlexGrid


Namespace WelroDex
Partial Public Class frmAccrualImportLayout
    Inherits Form

    '*************************************************************************************
    ' This function turn a xml document into a C1FlexGrid
    '*************************************************************************************
    Private Sub LoadLayoutFile(ByVal strfile As String)

        Dim c As Integer
        Dim r As Integer
        Dim c1 As C1FlexGrid

        Dim xVariableDocument As New XmlDocument
        ' Clearing the resolver stops loading from fetching external resources the XML refers to;
        ' Load throws on a missing or malformed file before the grid is touched.
        xVariableDocument.XmlResolver = Nothing
        xVariableDocument.Load(strfile)

        c1 = clsGenericAccrImport.GetC1GridFromXmlFile(strfile)

        If c1 IsNot Nothing Then
            ' With 3 source rows and 2 columns the preview gets 4 rows and 3 columns; row 0 shows
            ' 0 and 1, column 0 shows 0 to 2, and cell (1,1) takes source cell (0,0).
            fGreFileView.Cols.Count = c1.Cols.Count + 1
            fGreFileView.Rows.Count = c1.Rows.Count + 1
            For r = 1 To c1.Rows.Count

                For c = 1 To c1.Cols.Count
                    fGreFileView.SetData(0, c, c - 1)
                    fGreFileView.SetData(r, c, c1(r - 1, c - 1))
                Next

                fGreFileView(r, 0) = r - 1
            Next
        End If

    End Sub

    Private Sub OnBrowseClick(ByVal sender As Object, ByVal e As EventArgs)

        Dim dlgOpenFile As New OpenFileDialog()

        dlgOpenFile.Title = StringTable.StringTable.GetMessageText(313086)
        dlgOpenFile.Filter = StringTable.StringTable.GetMessageText(313172)
        If dlgOpenFile.ShowDialog() = DialogResult.OK Then
            txtFileName.Text = dlgOpenFile.FileName
            Call ConvertFileToGrid()
        End If

    End Sub

    Private Sub StyleLayoutCell(ByVal Ctl As ColumnMapping, ByVal r As Integer, ByVal c As Integer)

        Dim q As Label
        Dim g_Bitmap As Bitmap
        Dim G_Rec As Rectangle

        ' BoundControl must be a Label, since DirectCast throws on any other control type.
        q = DirectCast(Ctl.BoundControl, Label)

        G_Rec = New Rectangle(0, 0, q.Width, q.Height)

        ' The bitmap is 10 pixels larger each way than the label, but only the label-sized
        ' rectangle is drawn, leaving a margin.
        g_Bitmap = New Bitmap(q.Width + 10, q.Height + 10)

        q.DrawToBitmap(g_Bitmap, G_Rec)

        q.Tag = g_Bitmap

        ' Cells outside the grid are rejected, after the bitmap has already been stored in the
        ' label's Tag.
        Dim Rb_InRange As Boolean = c >= 0 And c <= fGreFileView.Cols.Count - 1
        Rb_InRange = Rb_InRange AndAlso r >= 0 And r <= fGreFileView.Rows.Count - 1

        If c < 0 Then
            Exit Sub
        End If

        If r < 0 Then
            Exit Sub
        End If

        If Rb_InRange = False Then
            Exit Sub
        End If

        If q IsNot Nothing Then
            fGreFileView.Row = r
            fGreFileView.Col = c

            ' A label already placed in this cell loses its image and has a property, named by a
            ' message-table entry, set to True through late binding.
            If fGreFileView.GetUserData(r, c) IsNot Nothing Then
                fGreFileView.SetCellImage(r, c, Nothing)
                CallByName(fGreFileView.GetUserData(r, c), StringTable.StringTable.GetMessageText(29776), CallType.Let, True)
            End If

            Dim s_Bitmap As Bitmap = DirectCast(q.Tag, Bitmap)

            fGreFileView.SetCellImage(r, c, s_Bitmap)

            fGreFileView.Cols(c).Width = g_Bitmap.Width + 2

            ' With a 20-pixel label the bitmap is 30 high, giving a 36-pixel row for the across
            ' layout or 60 for the down layout; otherwise the height is kept.
            If rdSdownAcrrualAcross.Checked Then
                fGreFileView.Rows(r).Height = CInt(g_Bitmap.Height * 1.2)
            ElseIf rdDataDown.Checked Then
                fGreFileView.Rows(r).Height = g_Bitmap.Height * 2
            End If
        End If

        With fGreFileView
            ' The shared style is created once, so its background colour follows the layout chosen
            ' at that first call.
            If Not .Styles.Contains(StringTable.StringTable.GetMessageText(313568)) Then
                With .Styles.Add(StringTable.StringTable.GetMessageText(313568))
                    .TextAlign = TextAlignEnum.CenterBottom
                    .ImageAlign = ImageAlignEnum.CenterTop
                    If rdDataDown.Checked Then
                        .BackColor = Color.Bisque
                    End If
                End With
            End If

            q.Enabled = False

            Me.fGreFileView.SetUserData(r, c, q)

            Me.fGreFileView.SetCellStyle(r, c, .Styles(StringTable.StringTable.GetMessageText(313568)))

            ' The width is auto-fitted, capped at LoadStep, widened by 30 percent, then raised to
            ' at least the bitmap width plus 2.
            Me.fGreFileView.AutoSizeCol(c)

            If Me.fGreFileView.Cols(c).Width > LoadStep Then
                fGreFileView.Cols(c).Width = LoadStep
            End If

            Me.fGreFileView.Cols(c).Width = CInt(Me.fGreFileView.Cols(c).Width * 1.3)

            If fGreFileView.Cols(c).Width < g_Bitmap.Width + 2 Then
                fGreFileView.Cols(c).Width = g_Bitmap.Width + 2
            End If
        End With

        StatusLabel = Nothing

    End Sub
End Class
End Namespace
