' Stand-in for ComponentOne's print preview (C1.Win.C1Preview: the preview dialog and its control)
' and print document (C1.C1Preview.C1PrintDocument: images laid out one below another, page after
' page). Built on WinForms' PrintPreviewControl and PrintDocument. Only the members the program calls.
Imports System.Drawing.Printing

Namespace C1.C1Preview

    Public Class PageLayout
        Public Property PageSettings As New PageSettings
    End Class

    ''' <summary>A document built between StartDoc and EndDoc; each inline image goes below the last, on a new page when it does not fit.</summary>
    Public Class C1PrintDocument
        Public ReadOnly Property PageLayout As New PageLayout
        Private ReadOnly _images As New List(Of Image)
        Private _next As Integer
        Friend ReadOnly Document As New PrintDocument

        Public Sub New()
            AddHandler Document.BeginPrint, Sub(s As Object, e As PrintEventArgs) _next = 0
            AddHandler Document.PrintPage, AddressOf PrintPage
        End Sub

        Public Sub StartDoc()
            _images.Clear()
        End Sub

        Public Sub RenderInlineImage(ByVal img As Image)
            _images.Add(img)
        End Sub

        Public Sub EndDoc()
            Document.DefaultPageSettings = PageLayout.PageSettings
        End Sub

        Public Sub Print()
            Document.Print()
        End Sub

        Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim area As Rectangle = e.MarginBounds
            Dim y As Integer = area.Top
            While _next < _images.Count
                Dim img As Image = _images(_next)
                ' An image wider than the page, or taller than a whole page, is shrunk to fit.
                Dim f As Double = Math.Min(1, Math.Min(area.Width / img.Width, area.Height / img.Height))
                Dim w As Integer = CInt(img.Width * f), h As Integer = CInt(img.Height * f)
                If y > area.Top AndAlso y + h > area.Bottom Then Exit While
                e.Graphics.DrawImage(img, area.Left, y, w, h)
                y += h
                _next += 1
            End While
            e.HasMorePages = _next < _images.Count
        End Sub
    End Class
End Namespace

Namespace C1.Win.C1Preview

    ''' <summary>The pane that shows the pages.</summary>
    Public Class C1PreviewPane
        Inherits PrintPreviewControl
        Implements System.ComponentModel.ISupportInitialize

        Public Property IntegrateExternalTools As Boolean

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A panel searching the previewed text; shown by the preview when it has one.</summary>
    Public Class C1PreviewTextSearchPanel
        Inherits Panel
    End Class

    ''' <summary>The preview: a tool bar (print, previous and next page) above the pane.</summary>
    Public Class C1PrintPreviewControl
        Inherits Panel
        Implements System.ComponentModel.ISupportInitialize

        Public ReadOnly Property PreviewPane As New C1PreviewPane With {.Dock = DockStyle.Fill, .Name = "PreviewPane"}
        Private ReadOnly _tools As New ToolStrip With {.Dock = DockStyle.Top, .Name = "ToolBar"}

        Public Sub New()
            _tools.Items.Add(New ToolStripButton("Print", Nothing, Sub(s As Object, e As EventArgs) PrintNow()) With {.Name = "btnPrint"})
            _tools.Items.Add(New ToolStripButton("<", Nothing, Sub(s As Object, e As EventArgs) PreviewPane.StartPage = Math.Max(0, PreviewPane.StartPage - 1)) With {.Name = "btnPreviousPage"})
            _tools.Items.Add(New ToolStripButton(">", Nothing, Sub(s As Object, e As EventArgs) PreviewPane.StartPage += 1) With {.Name = "btnNextPage"})
            Controls.Add(PreviewPane)
            Controls.Add(_tools)
        End Sub

        Private Sub PrintNow()
            If PreviewPane.Document Is Nothing Then Return
            Using dlg As New PrintDialog With {.Document = PreviewPane.Document}
                If dlg.ShowDialog(Me) = DialogResult.OK Then PreviewPane.Document.Print()
            End Using
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1PrintPreviewDialog
        Inherits Form

        Public ReadOnly Property PrintPreviewControl As New C1PrintPreviewControl With {.Dock = DockStyle.Fill, .Name = "PrintPreviewControl"}
        Private _document As Object

        Public Sub New()
            Text = "Print Preview"
            ClientSize = New Size(800, 600)
            Controls.Add(PrintPreviewControl)
        End Sub

        ''' <summary>What is previewed: a WinForms PrintDocument or a C1PrintDocument.</summary>
        Public Property Document As Object
            Get
                Return _document
            End Get
            Set(ByVal value As Object)
                _document = value
                If TypeOf value Is C1.C1Preview.C1PrintDocument Then
                    PrintPreviewControl.PreviewPane.Document = CType(value, C1.C1Preview.C1PrintDocument).Document
                Else
                    PrintPreviewControl.PreviewPane.Document = CType(value, PrintDocument)
                End If
            End Set
        End Property
    End Class
End Namespace
