' Replaces the base report's print and print-preview actions with versions that capture each chart
' on the form as a white-backed bitmap, scale it to the page and place the images in order in a
' C1PrintDocument. ConfigureReport applies the report identity, skins the form, hides the totals
' and customisation areas, then points the two buttons at the graph handlers. Both handlers share
' the same capture-and-scale path through GetResizedChartImage. They differ only in whether the
' finished document is shown in a preview dialog or sent straight to the printer, and both cycle
' the chart tabs afterwards.
Imports System.Drawing.Printing
Imports C1.Win.C1Chart
Imports C1.C1Preview
Namespace WelroDex
Partial Public Class frmRGSalesAndWagesGraphs
    Inherits WelroDex.frmRGBaseReport

    ''' <summary>
    ''' Charts to be printed; entries left as Nothing are skipped by both print handlers.
    ''' </summary>
    Private _charts As C1Chart()

    ''' <summary>
    ''' Returns the area inside the page margins: the origin is the top-left margin corner and the
    ''' size is the page bounds minus both opposing margins, e.g. bounds 850 wide with left and
    ''' right margins of 100 give a width of 650.
    ''' </summary>
    Public Function GetRectForChart(Ps As PageSettings) As Rectangle
        GetRectForChart = Rectangle.Empty
        GetRectForChart.Y = CInt(Ps.Margins.Top)
        GetRectForChart.X = CInt(Ps.Margins.Left)
        GetRectForChart.Height = CInt(Ps.Bounds.Height - (Ps.Margins.Top + Ps.Margins.Bottom))
        GetRectForChart.Width = Integer.Parse((Ps.Bounds.Width - (Ps.Margins.Left + Ps.Margins.Right)))
    End Function

    ''' <summary>
    ''' Draws the chart control onto a bitmap of its current on-screen size, then resizes it to 80%
    ''' of the default printer's printable area, e.g. 800 by 1050 gives a target of 640 by 840.
    ''' </summary>
    Public Function GetResizedChartImage(ThisChart As C1Chart) As Bitmap
        ' Export the chart to a bitmap.
        Dim BackColor As Drawing.Color
        Dim ctrl As Control
        Dim bitmap As Bitmap
        Dim TheImage As Image

        ctrl = CType(ThisChart, Control)
        BackColor = ctrl.BackColor
        ' The white background keeps the form colour out of the printed image; the original colour
        ' is put back once drawing is done.
        ctrl.BackColor = System.Drawing.Color.White
        ' A new PageSettings carries the default printer's settings, so sizing follows that
        ' printer rather than the document's page layout.
        Dim ps As New PageSettings
        Dim newWidth As Double = ps.PrintableArea.Width * 0.8
        Dim newHeight As Double = ps.PrintableArea.Height * 0.8
        ' create bitmap from plotchart control in the report form
        bitmap = New Bitmap(ctrl.Width, ctrl.Height)
        TheImage = ThisChart.GetImage()
        If TheImage IsNot Nothing Then
            TheImage.Dispose()
        End If
        ctrl.DrawToBitmap(bitmap, New Rectangle(0, 0, ctrl.Width, ctrl.Height))
        ctrl.BackColor = BackColor
        bitmap = _imageUtils.GetResizedImage(bitmap, CInt(newWidth), CInt(newHeight), True)
        Return bitmap
    End Function

    ''' <summary>
    ''' Selects each tab from last to first, so every page is shown once and the first tab is left
    ''' selected at the end.
    ''' </summary>
    Public Sub CycleChartTabsToForceResize(ByVal TC As System.Windows.Forms.TabControl)
        For page As Integer = TC.TabCount - 1 To 0 Step -1
            TC.SelectedIndex = page
        Next
    End Sub

    ''' <summary>
    ''' Collects the scaled chart images, renders them into a new document, then shows it in the
    ''' skinned preview dialog, which is disposed when closed.
    ''' </summary>
    Public Sub btnPrintPreviewGraphs_Click(sender As System.Object, e As System.EventArgs)
        Dim ps As New PageSettings
        Dim PrintCharts As List(Of Bitmap)
        Dim chartitem As Bitmap
        Dim printitem As Bitmap
        Dim ImgW As Integer
        Dim ImgH As Integer
        Dim ratio As Double
        Dim newWidth As Integer
        Dim newHeight As Integer
        Dim ItemsToPrint As C1PrintDocument

        'Create a new Print Document.
        ItemsToPrint = New C1PrintDocument
        'Create a new List to print all of the charts.
        PrintCharts = New List(Of Bitmap)
        Dim pnl As New Panel With {.Size = New Size(Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height)}
        ' Orientation comes from chkLandscape, while image sizes below are taken from the separate
        ' default PageSettings in ps.
        ItemsToPrint.PageLayout.PageSettings.Landscape = chkLandscape.Checked
        pnl.Size = New Size(CInt(ps.PrintableArea.Width), CInt(ps.PrintableArea.Height))
        For p As Integer = 0 To _charts.Length - 1
            If _charts(p) IsNot Nothing Then
                Clipboard.Clear()
                chartitem = GetResizedChartImage(_charts(p))
                'Add the item to the list.
                PrintCharts.Add(chartitem)
            End If
        Next
        'Start the document.
        ItemsToPrint.StartDoc()
        'Loop through our Bitmaps and print.
        For i As Integer = 0 To PrintCharts.Count - 1
            'Item to be printed.
            printitem = PrintCharts(i)
            ' With shrink-to-fit, the target is half the printable width by the full height, e.g.
            ' 800 by 1050 becomes 400 by 1050.
            If chkShrinkToFit.Checked Then
                ImgW = CInt(ps.PrintableArea.Width)
                ImgH = CInt(ps.PrintableArea.Height)
                If chkShrinkToFit.Checked Then
                    ImgW = CInt(ImgW / 2)
                End If
                printitem = _imageUtils.GetResizedImage(printitem, ImgW, ImgH, True)
            Else
                'Calculate new image proportions.
                ratio = printitem.Width / printitem.Height
                newWidth = CInt(ps.PrintableArea.Width * 0.8)
                newHeight = CInt(ps.PrintableArea.Height * 0.8)
                ' Otherwise the width is 80% of the printable width and the height follows the
                ' bitmap's aspect ratio: a 640 by 480 image (ratio 1.333) on an 800-wide area
                ' becomes 640 by 480.
                newHeight = CInt(newWidth / ratio)
                printitem = _imageUtils.GetResizedImage(printitem, newWidth, newHeight, True)
            End If
            ' Images are added between StartDoc and EndDoc, so they appear in the document in the
            ' same order as the non-empty entries of _charts.
            ItemsToPrint.RenderInlineImage(printitem)
        Next
        'End the document.
        ItemsToPrint.EndDoc()
        'Show the Print Preview dialog.
        Using pvw As New clSkinC1PrintPreviewDialog
            pvw.Document = ItemsToPrint
            pvw.ShowDialog()
        End Using
        CycleChartTabsToForceResize(_tabControl)
    End Sub

    ''' <summary>
    ''' Uses the same capture and scaling as the preview handler, but sends the finished document to
    ''' the printer with no preview.
    ''' </summary>
    Public Sub btnPrintGraphs_Click(sender As System.Object, e As System.EventArgs)
        'Get the Chart bitmaps and add them to the list.
        Dim ps As New PageSettings
        Dim ItemsToPrint As C1PrintDocument
        Dim PrintCharts As List(Of Bitmap)
        Dim chartitem As Bitmap
        Dim printitem As Bitmap
        Dim ImgW As Integer
        Dim ImgH As Integer
        Dim ratio As Double
        Dim newWidth As Integer
        Dim newHeight As Integer

        'Create a new Print Document.
        ItemsToPrint = New C1PrintDocument
        'Create a new List to print all of the charts.
        PrintCharts = New List(Of Bitmap)
        Dim pnl As New Panel With {.Size = New Size(Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height)}
        ItemsToPrint.PageLayout.PageSettings.Landscape = chkLandscape.Checked
        pnl.Size = New Size(CInt(ps.PrintableArea.Width), CInt(ps.PrintableArea.Height))
        For p As Integer = 0 To _charts.Length - 1
            If _charts(p) IsNot Nothing Then
                Clipboard.Clear()
                chartitem = GetResizedChartImage(_charts(p))
                'Add the item to the list.
                PrintCharts.Add(chartitem)
            End If
        Next
        'Start the document.
        ItemsToPrint.StartDoc()
        'Loop through our Bitmaps and print.
        For i As Integer = 0 To PrintCharts.Count - 1
            'Item to be printed.
            printitem = PrintCharts(i)
            If chkShrinkToFit.Checked Then
                ImgW = CInt(ps.PrintableArea.Width)
                ImgH = CInt(ps.PrintableArea.Height)
                If chkShrinkToFit.Checked Then
                    ImgW = CInt(ImgW / 2)
                End If
                printitem = _imageUtils.GetResizedImage(printitem, ImgW, ImgH, True)
            Else
                'Calculate new image proportions.
                ratio = printitem.Width / printitem.Height
                newWidth = CInt(ps.PrintableArea.Width * 0.8)
                newHeight = CInt(ps.PrintableArea.Height * 0.8)
                newHeight = CInt(newWidth / ratio)
                printitem = _imageUtils.GetResizedImage(printitem, newWidth, newHeight, True)
            End If
            ItemsToPrint.RenderInlineImage(printitem)
        Next
        'End the document.
        ItemsToPrint.EndDoc()
        ItemsToPrint.Print()
        CycleChartTabsToForceResize(_tabControl)
    End Sub

    ''' <summary>
    ''' Sets Loading while the report properties are applied and the form is skinned and fitted to
    ''' the screen, then hides the totals panel and customisation strip. Removing the base click
    ''' handlers before adding the graph ones means each button runs only the graph version.
    ''' </summary>
    Private Sub ConfigureReport(sender As Object, e As System.EventArgs)
        Loading = True

        ReportID = _captionText
        ReportTitle = _reportTitle

        Call Global.Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        _pnltotals.Visible = False
        tsCustomisation.Visible = False
        Loading = False
        RemoveHandler btnPrintPreview.Click, AddressOf btnPrintPreview_Click
        RemoveHandler Me.btnPrint.Click, AddressOf btnPrint_Click
        AddHandler btnPrintPreview.Click, AddressOf btnPrintPreviewGraphs_Click
        AddHandler Me.btnPrint.Click, AddressOf btnPrintGraphs_Click
    End Sub

End Class
End Namespace
