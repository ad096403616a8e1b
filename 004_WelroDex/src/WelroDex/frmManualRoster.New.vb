Namespace WelroDex
Partial Public Class frmManualRoster

    ''' <summary>
    ''' The form for a roster already in the new format: it is used as it stands, with no
    ''' conversion.
    ''' </summary>
    Public Sub New(ByVal Roster As ObsaTo.Core.Roster)
        InitializeComponent()
        _weekGrids = New C1.Win.C1FlexGrid.C1FlexGrid() {grdWeek1, grdWeek2}
        ConvertedRoster = Roster
    End Sub

End Class
End Namespace
