' Builds an adjustments form whose designer grid and buttons are replaced by other controls before
' the timesheet is loaded.
Imports ObsaTo

Namespace WelroDex
Public Class frmNewLookAdjustments_API

    Sub New(ByRef TimesheetToChange As ObsaTo.Core.Timesheet, ByVal StartDate As Date, ByVal [ReadOnly] As Boolean, ByVal DepartmentFilter As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.grdAdjust.Visible = False
        ' Copies the hidden grid's settings onto ngrAdjust, which gets all later grid
        ' configuration.
        AppSettings.ControlHelpers.CopyDataGridViewSettings(grdAdjust, ngrAdjust, True)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        Me.ngrAdjust.DefaultCellStyle.SelectionBackColor = Color.Transparent
        Me.ngrAdjust.ReadOnly = [ReadOnly]
        ' Loading runs only after the grid swap and the ReadOnly flag are applied.
        Me.Initialise(TimesheetToChange, StartDate, DepartmentFilter)
        Me.ngrAdjust.RowHeadersVisible = True
        Me.ngrAdjust.RowHeadersWidth = 240

    End Sub

End Class
End Namespace
