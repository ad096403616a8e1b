' Prints a ListView's details view as a grid of cells on landscape pages, either directly or
' through a print preview dialog. Print builds a PrintDocument whose PrintPage handler draws the
' column headers and then as many rows as fit below them. Two static counters in PrintDetails
' carry the next row index and the page number from one page event to the next. Both counters are
' reset to zero only after the final row has been drawn.
Imports System.Drawing.Printing

Namespace ListViewPrinting
    Friend Class ListViewPrinter


        ' Declarations
        Private m_ListView As ListView


        Public Sub New(ByVal targetListView As ListView)
            m_ListView = targetListView
        End Sub


        ''' <summary>
        ''' An empty ReportTitle leaves the document's default name in place. The dialog and
        ''' document are disposed in Finally, only after the modal preview closes or Print returns.
        ''' </summary>
        Public Sub Print(ByVal WithPreview As Boolean, Optional ByVal ReportTitle As String = "")
            Dim preview As New PrintPreviewDialog()
            Dim document As New PrintDocument()
            document.DefaultPageSettings.Landscape = True
            If ReportTitle <> "" Then document.DocumentName = ReportTitle
            AddHandler document.PrintPage, AddressOf Document_PrintPage

            Try
                If WithPreview Then
                    preview.Document = document
                    preview.ShowDialog()
                Else
                    document.Print()
                End If
            Finally
                preview.Dispose()
                document.Dispose()
            End Try
        End Sub


        ''' <summary>
        ''' In any other view nothing is drawn and HasMorePages stays false, so the output is a
        ''' single blank page.
        ''' </summary>
        Private Sub Document_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)

            ' Only the details view is printed.
            If (m_ListView.View = View.Details) Then
                PrintDetails(e)
            End If
        End Sub


        Private Sub PrintDetails(ByRef e As PrintPageEventArgs)


            ' Declarations

            Static startItem As Integer = 0
            ' Static locals keep their values between PrintPage calls of the same print run, which
            ' is how pages continue where the last one stopped.
            Static pageNumber As Integer = 0
            Dim dpiX As Integer
            Dim dpiY As Integer
            Dim g As Graphics
            Dim rc As Rectangle
            Dim cellPadding As Single
            Dim headerHeight As Single
            Dim pageNumberWidth As Single
            Dim textSize As SizeF
            Dim sf As StringFormat
            Dim item As ListViewItem
            Dim x As Integer
            Dim y As Integer
            Dim imageWidth As Integer
            Dim col As Integer
            Dim i As Integer


            ' Code

            g = m_ListView.CreateGraphics()
            ' The DPI comes from the screen, not the printer, and scales the padding. For example,
            ' at 144 DPI the padding is 4 * 1.5 = 6.
            dpiX = CInt(g.DpiX)
            dpiY = CInt(g.DpiY)
            g.Dispose()

            rc = Rectangle.Empty
            cellPadding = CSng(4 * (dpiX / 96))
            headerHeight = CSng(m_ListView.Font.Height + 10 * (dpiX / 96))

            sf = New StringFormat()
            ' This is measured before the increment below, so page 1 is centred using the width of
            ' "0".
            textSize = e.Graphics.MeasureString(CStr(pageNumber), m_ListView.Font)
            pageNumberWidth = textSize.Width
            sf.FormatFlags = StringFormatFlags.NoWrap
            sf.Trimming = StringTrimming.EllipsisCharacter
            sf.LineAlignment = StringAlignment.Center

            pageNumber += 1

            x = e.MarginBounds.X
            y = e.MarginBounds.Y

            ' Column headers
            For col = 0 To m_ListView.Columns.Count - 1
                rc.X = x
                rc.Y = y
                rc.Width = m_ListView.Columns(col).Width
                rc.Height = CInt(headerHeight)
                e.Graphics.FillRectangle(Brushes.LightGray, rc)
                e.Graphics.DrawRectangle(Pens.DarkGray, rc)
                rc.X = CInt(rc.X + cellPadding)
                rc.Width = CInt(rc.Width - cellPadding)
                e.Graphics.DrawString(m_ListView.Columns(col).Text, m_ListView.Font, Brushes.Black, rc, sf)
                ' This restores the full column width. For a 100-wide column with 4 padding,
                ' rc.Width is 96 and x advances by 100.
                x = CInt(x + (rc.Width + cellPadding))
            Next
            y = CInt(y + headerHeight)

            ' Rows
            For i = startItem To m_ListView.Items.Count - 1
                item = m_ListView.Items(i)
                x = e.MarginBounds.X

                ' A row that would cross the bottom margin is not drawn here. Its index is saved
                ' so it becomes the first row of the next page.
                If y + item.Bounds.Height > e.MarginBounds.Bottom Then
                    ' Page is full, continue with this row on the next page.
                    startItem = i
                    e.HasMorePages = True
                    sf.Dispose()
                    ' The page number is centred horizontally, two font heights above the bottom
                    ' edge of the page.
                    e.Graphics.DrawString(CStr(pageNumber), m_ListView.Font, Brushes.Black, (e.PageBounds.Width - pageNumberWidth) / 2, e.PageBounds.Bottom - m_ListView.Font.Height * 2)
                    Return
                End If

                imageWidth = 0
                If m_ListView.SmallImageList IsNot Nothing Then
                    If Not String.IsNullOrEmpty(item.ImageKey) Then
                        ' ImageKey takes precedence over ImageIndex when both are set.
                        e.Graphics.DrawImage(m_ListView.SmallImageList.Images(item.ImageKey), x, y)
                    ElseIf item.ImageIndex >= 0 Then
                        e.Graphics.DrawImage(m_ListView.SmallImageList.Images(item.ImageIndex), x, y)
                    End If
                    ' The image width is reserved whenever a list exists, so first-column text is
                    ' shifted even for items without an image.
                    imageWidth = m_ListView.SmallImageList.ImageSize.Width
                End If

                For col = 0 To m_ListView.Columns.Count - 1
                    rc.X = x
                    rc.Y = y
                    rc.Width = m_ListView.Columns(col).Width
                    rc.Height = item.Bounds.Height
                    If m_ListView.GridLines Then
                        e.Graphics.DrawRectangle(Pens.DarkGray, rc)
                    End If
                    If col = 0 Then
                        rc.X += imageWidth
                    End If
                    rc.X = CInt(rc.X + cellPadding)
                    rc.Width = CInt(rc.Width - cellPadding)
                    ' Columns beyond the item's subitems are left blank instead of being indexed
                    ' out of range.
                    If col < item.SubItems.Count Then
                        e.Graphics.DrawString(item.SubItems(col).Text, m_ListView.Font, Brushes.Black, rc, sf)
                    End If
                    x = CInt(x + (rc.Width + cellPadding))
                Next

                y += item.Bounds.Height
                item = Nothing
            Next

            ' Last page
            e.Graphics.DrawString(CStr(pageNumber), m_ListView.Font, Brushes.Black, (e.PageBounds.Width - pageNumberWidth) / 2, e.PageBounds.Bottom - m_ListView.Font.Height * 2)
            sf.Dispose()
            ' Resetting here lets the next print or preview run start again from the first row and
            ' page 1.
            startItem = 0
            pageNumber = 0
        End Sub

    End Class
End Namespace
