Namespace WelroDex
Partial Public Class frmManualRoster

    ''' <summary>
    ''' The form for a roster already in the new format: it is used as it stands, with no
    ''' conversion.
    ''' </summary>
    Public Sub New(ByVal Roster As ObsaTo.Core.Roster)
        InitializeComponent()
        ConvertedRoster = Roster
    End Sub

End Class
End Namespace
