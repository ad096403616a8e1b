' Restyles the consolidated reports form: the constructor builds the layout, hides a menu strip,
' swaps in a new search box and, if ENABLE_REBRAND is set, applies brand colours through
' UpdateBrandTheme.
Imports WelroDex.NewLook.Colours
Imports AppSettings
Imports ColorImaging

Namespace WelroDex
Partial Public Class frmNewLookReports
    Inherits WelroDex.frmConsolidatedReports2

    Public Sub New()
        BuildLayout()

        CType(GetMainMenuStrip2(Me), Control).Visible = False

        ' The original box is held before the swap so txtSearch can still refer to it afterwards,
        ' while ntbSearch gets the new control.
        Dim oldSearch As Control = txtSearch
        Dim newSearch As Control = CType(GetSearchBox(Me), Control)
        ControlHelpers.ReplaceControl(oldSearch, newSearch)
        ntbSearch = CType(newSearch, NewTextBox)
        txtSearch = CType(oldSearch, TextBox)

        ApplyPanelLayout(GetTopPanel(Me))
        UiHelpers.EnableDoubleBuffering(CType(GetReportsPanel(Me), Panel))

        If ENABLE_REBRAND Then
            UpdateBrandTheme()
        End If
    End Sub

    ''' <summary>
    ''' Only assigns colours, so calling it again writes the same values over any earlier ones.
    ''' </summary>
    Public Sub UpdateBrandTheme()
        ' Form settings
        Me.BackColor = GetRebrandBackground()

        ' get top row form colour
        SetControlBackColor(GetTopPanel(Me), REBRAND_MAGENTA)
        SetControlBackColor(GetBelowTopPanel(Me), GetRebrandMagenta())
        CType(GetNssMain(Me), Control).ForeColor = GetRebrandForeground()
        SetControlBackColor(GetNssMain(Me), REBRAND_BG)

        Me.nlpReports.ForeColor = GetRebrandForeground()
        CType(GetReportsPanel(Me), Control).BackColor = GetRebrandBackground()

    End Sub
End Class

End Namespace
