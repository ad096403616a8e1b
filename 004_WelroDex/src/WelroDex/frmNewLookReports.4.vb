' Outlines the reports panel and top panel with modNewControls helpers, using GetRebrandMagenta()
' when modRebrand.ENABLE_REBRAND is set and opaque grey 229,229,229 otherwise. The paint handlers
' draw on the event's Graphics.
Namespace WelroDex
Partial Public Class frmNewLookReports
    Inherits frmConsolidatedReports2

    Private Sub PaintRoundedBorder(sender As Object, e As PaintEventArgs)
        If modRebrand.ENABLE_REBRAND Then
            modNewControls.DrawRoundedRectangle(nlpReports, e.Graphics, GetRebrandMagenta(), 16)
        Else
            modNewControls.DrawRoundedRectangle(nlpReports, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)
        End If
    End Sub

    ''' <summary>
    ''' Draws outside a paint cycle on a Graphics made from the panel's handle, which Using
    ''' disposes. The region is set before the outline is drawn.
    ''' </summary>
    Private Sub ApplyRoundedStyle(sender As Object, e As EventArgs)
        Using g As Graphics = Graphics.FromHwnd(nlpReports.Handle)
            modNewControls.SetRoundedRegion(nlpReports, 16)
            If modRebrand.ENABLE_REBRAND Then
                modNewControls.DrawRoundedRectangle(nlpReports, g, GetRebrandMagenta(), 16)
            Else
                modNewControls.DrawRoundedRectangle(nlpReports, g, Color.FromArgb(255, 229, 229, 229), 16)
            End If
        End Using
    End Sub

    Private Sub PaintTopPanel(sender As Object, e As PaintEventArgs)
        ' Reapplies the region on every paint, before drawing, with the outline's offset values.
        modNewControls.SetRoundedRegionOffset(pnlTop, 0, 0, 0, 500, 16)
        If modRebrand.ENABLE_REBRAND Then
            modNewControls.DrawRoundedRectangleOffset(pnlTop, e.Graphics, GetRebrandMagenta(), 0, 0, 0, 500, 16)
        Else
            modNewControls.DrawRoundedRectangleOffset(pnlTop, e.Graphics, Color.FromArgb(255, 229, 229, 229), 0, 0, 0, 500, 16)
        End If
    End Sub

End Class
End Namespace
