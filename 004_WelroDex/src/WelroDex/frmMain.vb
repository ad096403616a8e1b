Namespace WelroDex
''' <summary>
''' The main form of the legacy look, which the start opens when the new look is off: the legacy
''' roster form (RosterForms.RosterForm) under the name the start and the roster view give it. The
''' start lays out that form's close, save and delete buttons and menu panel, and the roster view
''' keeps its alert list and alerts button up to date.
''' </summary>
Friend Class frmMain
    Inherits RosterForms.RosterForm
End Class
End Namespace
