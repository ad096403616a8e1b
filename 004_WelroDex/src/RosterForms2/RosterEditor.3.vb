' Adds one Label field, with events, to the partial RosterEditor class.
Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits WelroDex.uctRosterAPIv2_0

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses bind to this label's events.
    ''' </summary>
    Public WithEvents lblPublished As System.Windows.Forms.Label

#End Region

End Class
End Namespace
