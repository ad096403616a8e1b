Namespace WelroDex
''' <summary>
''' This module is for settings and/or compat code for the new color scheme - in Winter 2016
''' </summary>
Public Module modRebrand
    ''' <summary>
    ''' When TRUE - Enables several UI and UX code tweaks to support the new look that we are rolling out.
    ''' </summary>
    Public ENABLE_REBRAND As Boolean = True
End Module
End Namespace
