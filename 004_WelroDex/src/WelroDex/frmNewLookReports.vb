' Shared helpers that take a form or control as Object, cast it, and return a control of this
' reports form, a message text, a rebrand colour, or set a back colour or panel region. Callers
' must pass an instance of the type each helper casts to.
Namespace WelroDex
Partial Public Class frmNewLookReports
    Inherits frmConsolidatedReports2
    ' - Custom Controls

        Friend Shared Function ResolveFromIndex(ByVal id As Integer) As Object
            ' Returns the StringTable message text for id, typed as Object.
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function

        Friend Shared Sub SetControlBackColor(ByVal target As Object, ByVal value As Color)
            ' Passes both arguments unchanged to the DayGroupForm helper.
            Global.App.RosterSelection.DayGroupForm.SetControlBackColor(target, value)
        End Sub

        ''' <summary>
        ''' DirectCast throws InvalidCastException when target is not a frmNewLookReports; the
        ''' getters after it behave the same way.
        ''' </summary>
        Friend Shared Function GetBelowTopPanel(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookReports).pnlBelowTop
        End Function

        Friend Shared Function GetMainMenuStrip2(ByVal target As Object) As Object
            ' Casts only to Form, so this getter accepts any form, not just this one.
            Return DirectCast(target, Form).MainMenuStrip
        End Function

        Friend Shared Function GetNssMain(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookReports).nssMain
        End Function

        Friend Shared Function GetReportsPanel(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookReports).nlpReports
        End Function

        Friend Shared Function GetSearchBox(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookReports).ntbSearch
        End Function

        Friend Shared Function GetTopPanel(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookReports).pnlTop
        End Function

        Friend Shared Function GetRebrandBackground() As Color
            ' These three getters return modNewLookColours rebrand constants.
            Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
        End Function

        Friend Shared Function GetRebrandForeground() As Color
            Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_FG
        End Function

        Friend Shared Function GetRebrandMagenta() As Color
            Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
        End Function

        ''' <summary>
        ''' Gives the top panel the region its paint handler keeps: the region reaches 500 pixels below
        ''' the panel, so only the top corners are rounded.
        ''' </summary>
        Friend Shared Sub ApplyPanelLayout(ByVal panel As Object)
            ' DirectCast requires panel to be a Control.
            modNewControls.SetRoundedRegionOffset(DirectCast(panel, Control), 0, 0, 0, 500, 16)
        End Sub
End Class
End Namespace
