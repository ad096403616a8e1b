' A form derived from frmPayLevelAutoAdjustCreate whose two constructors build the components,
' hand four inherited controls and their counterparts to the ControlHelpers routines, then pass
' their own arguments on to the inherited Initialise.
Namespace WelroDex
Public Class frmNewLookPayLevelAutoAdjustCreate
    Inherits frmPayLevelAutoAdjustCreate

    Private Sub ReplaceWithNewLookControls()
        AppSettings.ControlHelpers.ReplaceControl(cbSetTo, ncoPayLevel)
        ' The month field gets only its settings copied, unlike the other three controls, which
        ' are passed to ReplaceControl.
        AppSettings.ControlHelpers.CopyNumericUpDownSettings(updMonthsTillChange, nudMonths)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
    End Sub

    Public Sub New(ByVal QualificationIndex As Integer, ByRef Qualification As clQualifications)
        InitializeComponent()

        ' Runs after InitializeComponent has created both sets of controls, and before Initialise.
        ReplaceWithNewLookControls()

        Me.Initialise(QualificationIndex, Qualification)

    End Sub

    Public Sub New(ByVal QualificationIndex As Integer, ByRef Qualification As clQualifications, ByVal SetTo As String, ByVal MonthToChange As Integer, ByVal EditIndex As Integer)
        InitializeComponent()

        ReplaceWithNewLookControls()

        Me.Initialise(QualificationIndex, Qualification, SetTo, MonthToChange, EditIndex)

    End Sub

End Class
End Namespace
