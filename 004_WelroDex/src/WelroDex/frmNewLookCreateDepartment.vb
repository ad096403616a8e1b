' Builds the department create or edit form by swapping each designer control for its counterpart,
' colouring the background button for a new department, then handing every constructor argument to
' Initialise.
Imports AppSettings

Namespace WelroDex
Public Class frmNewLookCreateDepartment

    Public Sub New(ByVal SiteList As ListView, ByVal ForEdit As Boolean, ByVal AllowSetSiteLevelColour As Boolean, XeroTrackCats As List(Of String), XeroTrackCatsParallel As List(Of String), ShowMYOBJob As Boolean, ShowMYOBJobParallel As Boolean)
        InitializeComponent()

        nbtBackground.OverrideButtonColours = True

        ' For a new department the background button starts white with blue text; when editing,
        ' its colours are not set here.
        If Not ForEdit Then
            nbtBackground.BackColor = Color.White
            nbtBackground.ForeColor = Color.FromArgb(81, 124, 190)
        End If

        ' These swaps come before Initialise, so Initialise runs only after every control listed
        ' has been replaced.
        ControlHelpers.ReplaceControl(txtName, ntbName)
        ControlHelpers.ReplaceControl(lblTitle, nlbTitle)
        ControlHelpers.ReplaceControl(cboXeroTrack, ncoMYOBJob)
        ControlHelpers.ReplaceControl(txtMYOBJob, ntbMYOBJob)
        ControlHelpers.ReplaceControl(lblParallelTitle, nlbTitleParallel)
        ControlHelpers.ReplaceControl(cboXeroTrackParallel, ncoParallelMYOBJob)
        ControlHelpers.ReplaceControl(txtMYOBJobParallel, ntbParallelMYOBJob)
        ControlHelpers.ReplaceControl(lblRatio, nlbRatio)
        ' The ratio spinner is not replaced; only its numeric settings are copied across to
        ' nudRatio.
        ControlHelpers.CopyNumericUpDownSettings(updRatio, nudRatio)
        ControlHelpers.ReplaceControl(lblMaxHours, nlblMaxHours)
        ControlHelpers.ReplaceControl(txtMaxHours, ntbMaxHours)
        ControlHelpers.ReplaceControl(btnBGColour, nbtBackground)
        ControlHelpers.ReplaceControl(btnTextColour, nbtText)
        ControlHelpers.ReplaceControl(btnOK, nbtDone)
        ControlHelpers.ReplaceControl(btnCancel, nbtCancel)

        ' All seven constructor arguments pass through unchanged.
        Initialise(SiteList, ForEdit, AllowSetSiteLevelColour, XeroTrackCats, XeroTrackCatsParallel, ShowMYOBJob, ShowMYOBJobParallel)
    End Sub
End Class
End Namespace
