' Captures a control's on-screen rendering as an image. SaveScrn draws the given control into a
' same-sized bitmap and writes it to a JPEG file. p_PrintPage instead renders PrintThisControl
' into a bitmap and draws it across the printed page, so that field must be set before a print job
' reaches it.
Imports System.Drawing.Imaging
Imports C1.Win.C1Report

Namespace WelroDex
Public Class clsScrnPrintRoster
    Public PrintThisControl As Control
    Public PrintPreviewRequired As Boolean

    Public Sub SaveScrn(CtlRoster As Control)
        Dim bm As Bitmap = Nothing
        Dim rect As Rectangle
        Dim p As Printing.PrintDocument
        Dim sFile As String

        rect = New Rectangle

        p = New Printing.PrintDocument

        ' A relative name, so the JPEG is written to the process's current working directory.
        sFile = "WageRoster.jpg"

        rect.X = 0
        rect.Y = 0
        rect.Width = p.DefaultPageSettings.PaperSize.Width - p.DefaultPageSettings.Margins.Left * 3
        rect.Height = p.DefaultPageSettings.PaperSize.Height - p.DefaultPageSettings.Margins.Top * 3

        rect.Width = CtlRoster.Width
        rect.Height = CtlRoster.Height

        ' The bitmap matches the control's size, so a 640x480 control yields a 640x480 JPEG.
        bm = New Bitmap(CtlRoster.Width, CtlRoster.Height)

        CtlRoster.DrawToBitmap(bm, rect)
        bm.Save(sFile, ImageFormat.Jpeg)
        bm.Dispose()
        p.Dispose()

        Return
    End Sub

    Private Sub p_PrintPage(sender As Object, e As Printing.PrintPageEventArgs)
        Dim bm As Bitmap
        Dim rect As Rectangle
        Dim height As Integer
        Dim width As Integer
        Dim left As Integer
        Dim top As Integer

        rect = e.MarginBounds

        width = rect.Width

        rect = e.PageBounds

        height = rect.Height

        rect = e.PageBounds
        left = rect.Left

        rect = e.PageBounds
        top = rect.Top

        ' The bitmap is as wide as the margin area but as tall as the full page; DrawImage then
        ' stretches it over the whole page bounds.
        bm = New Bitmap(width, height)
        PrintThisControl.DrawToBitmap(bm, e.PageBounds)
        e.Graphics.DrawImage(bm, e.PageBounds)

        Return
    End Sub

    Public Sub New()
        PrintThisControl = Nothing
        PrintPreviewRequired = False
    End Sub
End Class
End Namespace
