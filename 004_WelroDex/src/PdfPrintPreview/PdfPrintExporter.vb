Imports System.Drawing.Printing
Imports C1.C1Pdf

Namespace PdfPrintPreview
Friend Class PdfPrintExporter

    Private _printDocument As PrintDocument
    Private _pdf As C1PdfDocument
    Private _printController As PreviewPrintController
    ''' <summary>
    ''' PrintPage stops before the last preview page, and EndPrint adds the page at this index.
    ''' </summary>
    Private _pageNumberToPrint As Integer
    Private _endPrint As Boolean

    ' Prints the PreviewPrintController to PDF document.
    Private Sub _printDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' pages
        Dim pages As PreviewPageInfo() = _printController.GetPreviewPageInfo()

        ' print document
        While _pageNumberToPrint < pages.Length - 1

            ' add page into PDF document
            FormatPage(pages, Math.Max(_pageNumberToPrint, _pageNumberToPrint - 1))

            ' increment counter
            _pageNumberToPrint += 1

        End While

        ' end print document
        If e.Cancel Then
            _endPrint = True
        End If

    End Sub

    Private Sub _printDocument_EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        ' pages
        Dim pages As PreviewPageInfo() = _printController.GetPreviewPageInfo()

        ' add page into PDF document
        FormatPage(pages, _pageNumberToPrint)

        ' end print
        If e.Cancel Then
            _endPrint = True
        End If

    End Sub


    Private Sub FormatPage(ByVal pages As PreviewPageInfo(), ByVal index As Integer)

        ' start new page
        If index > 0 Then
            ' The PDF document already holds one page, so a new page is added only from the second
            ' preview page on.
            _pdf.NewPage()
        End If

        ' pdf page
        Dim pdfPage As PreviewPageInfo = pages(index)
        ' PhysicalSize is in hundredths of an inch and PDF uses 72 points per inch, so 850 x 1100
        ' becomes 612 x 792 points.
        Dim pdfSize As Size = pdfPage.PhysicalSize

        ' set PDF page size
        _pdf.PageSize = New SizeF(pdfSize.Width / 100.0F * 72.0F, pdfSize.Height / 100.0F * 72.0F)

        ' get PDF page image
        Dim pdfImage As Image = pdfPage.Image

        ' draw image
        _pdf.DrawImage(pdfImage, _pdf.PageRectangle)

    End Sub


End Class
End Namespace
