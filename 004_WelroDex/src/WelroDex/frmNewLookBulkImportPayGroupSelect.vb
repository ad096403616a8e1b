' Builds a form from a staff list from one of two sources, plus award details, site batches and
' fixed-hours groups, keeping references to what the caller passed; once the designer layout
' exists, it pairs its button, label, combo and grid controls with new ones through the shared
' control helpers.
Namespace WelroDex
Public Class frmNewLookBulkImportPayGroupSelect

    Public Sub New( _
        CheckForBlankPayGroups As Boolean, _
        ByRef StaffNonAPI As SortedList(Of String, SortedList(Of String, frmBulkImport_API.FullStaffDetails)), _
        AwardDetails As SortedList(Of String, clGroups), _
        SiteBatches As SortedList(Of String, String), _
        GroupsWithFixedHoursByEmployee As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.StaffNonAPI = StaffNonAPI
        ' This overload sets only the non-API staff field and leaves StaffAPI unassigned; the
        ' lists are stored by reference, so changes made through these fields show up in the
        ' caller's collections.
        Me.AwardDetails = AwardDetails
        Me.SiteBatches = SiteBatches
        Me.GroupsWithFixedHoursByEmployee = GroupsWithFixedHoursByEmployee
        Me.CheckForBlankPayGroups = CheckForBlankPayGroups

        ' This must follow InitializeComponent, because the designer controls it works on do not
        ' exist before that call.
        ReplaceOldControls()

    End Sub

    Public Sub New( _
        CheckForBlankPayGroups As Boolean, _
        ByRef StaffAPI As SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem)), _
        AwardDetails As SortedList(Of String, clGroups), _
        SiteBatches As SortedList(Of String, String), _
        GroupsWithFixedHoursByEmployee As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.StaffAPI = StaffAPI
        ' This mirrors the other constructor for API staff items and leaves StaffNonAPI
        ' unassigned.
        Me.AwardDetails = AwardDetails
        Me.SiteBatches = SiteBatches
        Me.GroupsWithFixedHoursByEmployee = GroupsWithFixedHoursByEmployee
        Me.CheckForBlankPayGroups = CheckForBlankPayGroups

        ReplaceOldControls()

    End Sub

    Private Sub ReplaceOldControls()
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(lblPayGroup, nlblPayGroup)
        AppSettings.ControlHelpers.ReplaceControl(cbPayGroups, nlcbPayGroup)
        ' The grid is not passed to ReplaceControl like the four controls above; instead its
        ' settings are copied from grdStaff to ngrdStaff.
        AppSettings.ControlHelpers.CopyFlexGridSettings(grdStaff, ngrdStaff, True)
    End Sub

End Class
End Namespace
