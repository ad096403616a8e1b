Imports System.Drawing
Imports System.Drawing.Printing
Namespace WelroDex
''' <summary>
''' Takes a one-time image of a form's client area and prints it on a single page.
''' </summary>
Public Class clsPrintForm

    Private m_ToPrintBitmap As Bitmap
    Private m_Landscape As Boolean
    Private m_PrintMode As PrintMode_ENUM
    Private m_FormToPrint As Form

    'Options when printing. FitToPage means the code tries
    'To make all the controls visible; Default doesn't bother
    Enum PrintMode_ENUM
        [Default]
        FitToPage
    End Enum

    Public Sub New(ByVal frm As Form)
        m_FormToPrint = frm
        'Set the print mode default
        m_PrintMode = PrintMode_ENUM.Default

        'Assume portrait orientation
        m_Landscape = False
        ' The form is captured once, here, so every later print or preview shows it as it looked
        ' when this object was created.
        CaptureFormImage()
    End Sub

    'When the PrintPage event fires, assign settings for margins
    'and landscape.
    Private Sub PrintPagePageSettings(ByVal sender As Object,
    ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)
        Dim mypgesettings As New System.Drawing.Printing.PageSettings()
        'Set the margins 50 from each side (1/100 inches)
        mypgesettings.Margins.Top = 50
        mypgesettings.Margins.Left = 50
        mypgesettings.Margins.Right = 50
        mypgesettings.Margins.Bottom = 50
        mypgesettings.Landscape = m_Landscape
        ' The whole page settings object is replaced, so every page gets half-inch margins and the
        ' stored orientation, whatever the printer's own defaults are.
        e.PageSettings = mypgesettings
    End Sub

    'Pass 'True' for landscape; 'False' for portrait. This will
    'be assigned to the print document before printing. If 
    'PrinterName is not given, no printer name will be assigned
    'and it will just use the default printer. 
    Public Sub Print(ByVal landscape As Boolean, ByVal printMode As PrintMode_ENUM, Optional ByVal docname As String = "PrintForm", Optional ByVal PrinterName As String = "")

        Dim pd As PrintDocument = New PrintDocument()
        m_PrintMode = printMode
        ' These are kept in fields because the page handlers read them while pd.Print runs.
        m_Landscape = landscape
        AddHandler pd.PrintPage, AddressOf PrintPage
        AddHandler pd.QueryPageSettings, AddressOf PrintPagePageSettings
        Try
            ' An empty or missing name is not greater than "", so the default printer stays
            ' selected.
            If PrinterName > "" Then pd.PrinterSettings.PrinterName = PrinterName
            pd.DocumentName = docname 'Set the document name
            pd.Print()
        Finally
            If pd IsNot Nothing Then pd.Dispose()
        End Try
    End Sub
    'Show the print preview dialog, instead of just printing the form
    'Pass 'True' for landscape; 'False' for portrait.
    Public Sub PrintPreview(ByVal landscape As Boolean, ByVal printMode As PrintMode_ENUM, Optional ByVal docname As String = "PrintForm", Optional Owner As Form = Nothing)
        m_Landscape = landscape
        m_PrintMode = printMode
        Dim pdoc As PrintDocument = New PrintDocument()
        Try
            AddHandler pdoc.PrintPage, AddressOf PrintPage
            AddHandler pdoc.QueryPageSettings, AddressOf PrintPagePageSettings
            Dim ppvw As PrintPreviewDialog
            Try
                ppvw = New PrintPreviewDialog()
                ppvw.Document = pdoc
                ' FindForm on a form returns the form itself, so this maximises the preview
                ' dialog.
                ppvw.FindForm.WindowState = FormWindowState.Maximized
                If IsNothing(Owner) Then
                    ppvw.ShowDialog()
                Else
                    ppvw.ShowDialog(Owner)
                End If
            Finally
                If ppvw Is Nothing = False Then ppvw.Dispose()
            End Try
        Finally
            If pdoc IsNot Nothing Then pdoc.Dispose()
        End Try
    End Sub

    'The PrintPage event is raised for each page to be printed.
    Public Sub PrintPage(ByVal sender As Object,
            ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim pagebounds As Rectangle
        Dim ImageBounds As Rectangle
        Dim mode As PrintMode_ENUM
        'Outline the margin bounds
        e.Graphics.DrawRectangle(Pens.Red, e.MarginBounds)
        Using gr As Graphics = e.Graphics
            mode = m_PrintMode

            Select Case mode
                Case PrintMode_ENUM.FitToPage 'Shrink the image if necessary
                    'To fit the page, whether or not it is bigger
                    pagebounds = e.MarginBounds
                    ' Images wider than the page fill the margin width and scale their height;
                    ' taller ones fill the height instead. For example, an 800x400 bitmap in
                    ' 650x900 margins gives 2.0 >= 0.72, so it prints at 650x325.
                    If m_ToPrintBitmap.Width / m_ToPrintBitmap.Height >=
                            pagebounds.Width / pagebounds.Height Then
                        ImageBounds = New Rectangle(pagebounds.X, pagebounds.Y, pagebounds.Width,
                                CInt(m_ToPrintBitmap.Height * pagebounds.Width / m_ToPrintBitmap.Width))
                    Else
                        ImageBounds = New Rectangle(pagebounds.X, pagebounds.Y,
                                CInt(m_ToPrintBitmap.Width * pagebounds.Height / m_ToPrintBitmap.Height), pagebounds.Height)
                    End If
                    gr.DrawImage(m_ToPrintBitmap, ImageBounds)
                ' The image is drawn from the page corner, not the margin bounds, at the bitmap's
                ' own size.
                Case Else
                    'Print the image at 100% size
                    gr.DrawImage(m_ToPrintBitmap, 0, 0)
            End Select
        End Using

        ' Only one page is ever produced, so anything that does not fit on it is not printed.
        e.HasMorePages = False
    End Sub

    'make an image of the form
    Private Sub CaptureFormImage()
        Dim mg As Graphics
        Dim pagesize As Rectangle
        'Make the Bitmap the same size as the form's client area
        pagesize = m_FormToPrint.ClientRectangle
        Dim myFrmGraphics As Graphics = m_FormToPrint.CreateGraphics()

        m_ToPrintBitmap = New Bitmap(pagesize.Width, pagesize.Height, myFrmGraphics)

        mg = Graphics.FromImage(CType(m_ToPrintBitmap, Image))
        Dim dc1 As IntPtr = myFrmGraphics.GetHdc()
        Dim dc2 As IntPtr = mg.GetHdc()

        BitBlt(dc2, pagesize.X, pagesize.Y, pagesize.Width, pagesize.Height, dc1, 0, 0, 13369376)

        ' Both handles must be released before either Graphics object is used again.
        myFrmGraphics.ReleaseHdc(dc1)
        mg.ReleaseHdc(dc2)
        mg.Dispose()
        myFrmGraphics.Dispose()
    End Sub

    'Copy the bits directly with the GDI function
    Private Declare Auto Function BitBlt Lib "gdi32.dll" (ByVal hdc As IntPtr,
            ByVal nXDest As Integer, ByVal nYDest As Integer,
            ByVal nWidth As Integer, ByVal nHeight As Integer,
            ByVal hdcSource As IntPtr, ByVal nXSrc As Integer,
            ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean

End Class
End Namespace
