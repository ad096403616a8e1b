' Builds the staff-locations form by pairing the original buttons, grids and checkboxes with their
' new-look counterparts after designer setup, then fixing the clock checkbox's size and, once
' shown, the location grid's width mode.
Namespace WelroDex
Public Class frmNewLookStaffLocations_API

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Runs after InitializeComponent so both controls in each pair already exist.
        ReplaceBaseControls()

        Me.nlchkAllowClock.AutoSize = False
    End Sub

    Private Sub ReplaceBaseControls()
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        ' Grids have their settings copied rather than being replaced.
        AppSettings.ControlHelpers.CopyUctGridSettings(grdLocations, nlgrdLocations, True)
        AppSettings.ControlHelpers.CopyUctGridSettings(grdAbbrev, nlgrdAbbeiviatedNames, True)
        AppSettings.ControlHelpers.ReplaceControl(chkRestrict, nlchkRestrict)
        AppSettings.ControlHelpers.ReplaceControl(chkAbbrev, nlchkAbbreviatedNames)
        AppSettings.ControlHelpers.ReplaceControl(chkAllowInterSiteClocks, nlchkAllowClock)
    End Sub

    ''' <summary>
    ''' Handles Shown, so column widths become absolute only after construction finishes.
    ''' </summary>
    Private Sub setGrid(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        nlgrdLocations.usrColWidthIsPercentage = False
    End Sub

End Class
End Namespace
