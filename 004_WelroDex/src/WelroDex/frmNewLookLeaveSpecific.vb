' Shows the leave-specific entry form with a different set of controls: the base constructor
' builds and loads the original form, then each original control is replaced by its counterpart
' created in InitializeComponent. Style changes always repaint the form strips; size changes
' repaint them only after form initialisation has run.
Imports C1.C1Schedule

Namespace WelroDex
Public Class frmNewLookLeaveSpecific


#Region "Global Vars"

#End Region


#Region "Form Functions and Sub Routines"


    ''' <summary>
    ''' The base form builds its own controls and loads the leave dates; the new-look controls are then
    ''' laid over them and swapped in by Initialise.
    ''' </summary>
    Public Sub New(ByVal StartDate As Date,
                   ByVal EndDate As Date,
                   Optional ParentForm As Form = Nothing,
                   Optional ByVal RequestId As String = "",
                   Optional ByVal StaffCode As String = "",
                   Optional ByVal PartDayRequest As String = "N",
                   Optional ByVal RestrictTemplateToProvidedLeaveDates As Boolean = False)
        MyBase.New(StartDate, EndDate, ParentForm, RequestId, StaffCode, PartDayRequest, RestrictTemplateToProvidedLeaveDates)
        InitializeComponent()
        ' Must follow InitializeComponent, because the replacement controls it swaps in are
        ' created there.
        Initialise()
    End Sub

    Public Sub Initialise()

        AppSettings.ControlHelpers.ReplaceControl(cboStaff, nlCBOStaff)
        AppSettings.ControlHelpers.ReplaceControl(cboDepts, nlCBODepts)
        AppSettings.ControlHelpers.ReplaceControl(butClearWeekends, nlbutClearWeekends)
        AppSettings.ControlHelpers.ReplaceControl(butClearPHols, nlbutClearPHols)
        AppSettings.ControlHelpers.ReplaceControl(btnClearAll, nlbtnClearAll)
        AppSettings.ControlHelpers.ReplaceControl(btnAddFromTemplate, nlbtnAddFromTemplate)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, OkButton)
        AppSettings.ControlHelpers.ReplaceControl(butCancel, nlbutCancel)
        AppSettings.ControlHelpers.ReplaceControl(pnlleave, nlpnlLeave)
        AppSettings.ControlHelpers.ReplaceControl(vscMain, nlvscMain)

        ' Unlike the controls above, the leave grid is not swapped out; instead its settings are
        ' copied onto the new accruals grid.
        AppSettings.ControlHelpers.CopyFlexGridSettings(grdLeaveInfo, nlgrdaccruals, True)

        AppSettings.ControlHelpers.ReplaceControl(lblDailyHours, nllblDailyHours)

        ' The department panel shows only when departments are enabled and at least one exists, so
        ' an enabled but empty list hides it.
        pnldept.Visible = _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count <> 0
    End Sub

#End Region

#Region "Form Events"

    Private Sub frmNewLookLeaveSpecific_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.StyleChanged

        PaintFormStrips()

    End Sub

    Private Sub frmNewLookLeaveSpecific_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged

        ' Size changes can arrive before initialisation finishes, so painting is skipped until
        ' this flag is set.
        If Initialiseform_HasRun = False Then
            Exit Sub
        End If

        PaintFormStrips()
    End Sub


#End Region


End Class
End Namespace
