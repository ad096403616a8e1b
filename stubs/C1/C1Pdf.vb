' Stand-in for ComponentOne's PDF library (C1.C1Pdf.C1PdfDocument): a PDF document of pages, drawn on
' page by page, sizes in points. The PDF work is done by PDFsharp. Only the members the program calls.
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Namespace C1.C1Pdf

    ''' <summary>A PDF document; it starts with one page, and drawing goes to the last page.</summary>
    Public Class C1PdfDocument
        Friend ReadOnly Pdf As New PdfDocument

        Public Sub New()
            Pdf.AddPage()
        End Sub

        Private ReadOnly Property Page As PdfPage
            Get
                Return Pdf.Pages(Pdf.PageCount - 1)
            End Get
        End Property

        ''' <summary>Size of the current page in points (1/72 inch).</summary>
        Public Property PageSize As SizeF
            Get
                Return New SizeF(CSng(Page.Width.Point), CSng(Page.Height.Point))
            End Get
            Set(ByVal value As SizeF)
                Page.Width = XUnit.FromPoint(value.Width)
                Page.Height = XUnit.FromPoint(value.Height)
            End Set
        End Property

        ''' <summary>The whole current page, in points.</summary>
        Public ReadOnly Property PageRectangle As RectangleF
            Get
                Return New RectangleF(PointF.Empty, PageSize)
            End Get
        End Property

        ''' <summary>Adds a page of the current page's size, which becomes the current page.</summary>
        Public Sub NewPage()
            Dim size As SizeF = PageSize
            Pdf.AddPage()
            PageSize = size
        End Sub

        ''' <summary>Draws img stretched over rc (points) on the current page.</summary>
        Public Sub DrawImage(ByVal img As Image, ByVal rc As RectangleF)
            Using png As New MemoryStream()
                img.Save(png, System.Drawing.Imaging.ImageFormat.Png)
                png.Position = 0
                Using ximg As XImage = XImage.FromStream(png), gfx As XGraphics = XGraphics.FromPdfPage(Page)
                    gfx.DrawImage(ximg, rc.X, rc.Y, rc.Width, rc.Height)
                End Using
            End Using
        End Sub
    End Class
End Namespace
