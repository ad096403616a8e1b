' Gives an inherited staff form a restyled look: the main panel is painted with rounded corners
' and a light grey outline, list columns auto-size, and rebrand colours are applied on request.
Imports WelroDex.NewLook.Colours.modNewLookColours
Imports System.ComponentModel
Imports WelroDex.modNewControls

Namespace WelroDex
Public Class frmNewLookStaffNonPayroll_API : Inherits frmStaffNonPayroll_API

    Private Sub frmNewLookStaffNonPayroll_API_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlMain.Paint
        ' Radius 16 matches the outline drawn below.
        SetRoundedRegion(pnlMain, 16)
        ' Shifts drawing by the panel's scroll offset so the outline moves with scrolled content.
        e.Graphics.TranslateTransform(pnlMain.AutoScrollPosition.X, pnlMain.AutoScrollPosition.Y)
        DrawRoundedRectangle(pnlMain, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)
    End Sub

    Protected Overrides Sub SizeStaffListColumns()
        lvwNewLookStaff.AutoSizeCols()
    End Sub

    Public Sub UpdateBrandTheme()
        Me.BackColor = REBRAND_BG
        pnlTop.BackColor = REBRAND_MAGENTA
        pnlBelowTop.BackColor = REBRAND_MAGENTA
    End Sub
    Public ReadOnly Property NewLookFormShown() As Boolean
        Get
            ' Read-only view of the base form's shown flag.
            Return mbFormShown
        End Get
    End Property
End Class
End Namespace
