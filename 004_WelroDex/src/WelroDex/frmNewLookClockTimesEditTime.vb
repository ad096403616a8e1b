Namespace WelroDex
Public Class frmNewLookClockTimesEditTime

    Public Sub New(ByVal ParentForm As frmNewLookClockTimesEdit, ByVal ForEdit As Boolean, ByVal EditTime As clTime, ByVal ForDate As Date, ByVal StaffCode As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        AppSettings.ControlHelpers.ReplaceControl(dtpTime, ndtTime)

        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)

        ' Kept after the ReplaceControl calls so the inherited setup runs once the hidden base
        ' controls are swapped.
        Initialise(ParentForm, ForEdit, EditTime, ForDate, StaffCode)

    End Sub

End Class
End Namespace
