' Draws a progress bar by hand: the themed empty bar when visual styles allow it, then a ForeColor
' fill sized by Value over Maximum, composed on an off-screen bitmap and copied to the control in
' one step.
Namespace WelroDex
Public Class NewProgressBar
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        SetStyle(ControlStyles.UserPaint, True)
    End Sub
    ''' <summary>
    ''' Left empty because OnPaint covers the whole control area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        ' None.
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim pad As Integer = 2
        Using bmp As New Bitmap(Me.Width, Me.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                Dim rec As New Rectangle(0, 0, Me.Width, Me.Height)
                If ProgressBarRenderer.IsSupported Then
                    ProgressBarRenderer.DrawHorizontalBar(g, rec)
                End If
                rec.Inflate(New Size(-pad, -pad))
                ' With Width 104, the inset rectangle is 100 wide, so Value 30 of Maximum 100
                ' gives a 30-pixel fill.
                rec.Width = CInt(rec.Width * (CDbl(Me.Value) / CDbl(Me.Maximum)))
                If rec.Width = 0 Then
                    rec.Width = 1
                End If
                Using b As New SolidBrush(Me.ForeColor)
                    g.FillRectangle(b, pad, pad, rec.Width, rec.Height)
                End Using
                e.Graphics.DrawImage(bmp, 0, 0)
                bmp.Dispose()
            End Using
        End Using
    End Sub
End Class
End Namespace
