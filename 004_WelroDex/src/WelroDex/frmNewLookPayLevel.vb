' Restyled pay-level dialog whose constructor copies settings onto new-style grid, list view and
' buttons before initialising with the given level and batch.
Namespace WelroDex
Public Class frmNewLookPayLevel

    Public Sub New(PayLevel As clPayLevels.clLevel, Batch As String)

        ' This call is required by the designer.
        InitializeComponent()

        AppSettings.ControlHelpers.ApplyRoundedCorners(Me)
        AppSettings.ControlHelpers.CopyUctGridSettings(Me._grdCurrent, Me.ngrRates, True)
        AppSettings.ControlHelpers.CopyListViewSettings(Me.lvwOverride, Me.nlvOverride, True)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnOK, Me.nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnCancel, Me.nbtCancel)
        ' Initialisation runs last, once every control copy and replacement above has been made.
        Initialise(PayLevel, Batch)
    End Sub

    ''' <summary>
    ''' Shows or hides only the new override label and list view.
    ''' </summary>
    Protected Overrides Sub SetOverrideVisibility(ByVal Visible As Boolean)
        Me.nlbOverride.Visible = Visible
        Me.nlvOverride.Visible = Visible
    End Sub

End Class
End Namespace
