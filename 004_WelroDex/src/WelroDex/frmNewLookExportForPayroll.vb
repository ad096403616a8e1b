Imports System.ComponentModel
Imports System.Windows.Forms
Imports AppSettings

Namespace WelroDex
''' <summary>
''' Reuses the staff-select export form; the designer hides its stock controls and
''' InitializeComponent2 pairs each one with a restyled counterpart.
''' </summary>
Public Class frmNewLookExportForPayroll
    Inherits frmStaffSelectExport

    ''' <summary>
    ''' InitializeComponent2 must follow InitializeComponent, which creates the restyled controls it
    ''' uses.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        InitializeComponent2()
    End Sub
    Public Sub New(PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, Staff As clStaff, StaffExt As clStaffExt, SiteCode As String)

        ' This call is required by the designer.
        InitializeComponent()
        InitializeComponent2()
        ' Add any initialization after the InitializeComponent() call.

        PopulateForNonAPI(PayrollFormat, Mappings, Staff, StaffExt, SiteCode)
    End Sub
    Public Sub New(PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffOrig As ObsaTo.Core.StaffList, StaffToChange As ObsaTo.Core.StaffList, SiteCode As String)

        ' This call is required by the designer.
        InitializeComponent()
        InitializeComponent2()
        ' Add any initialization after the InitializeComponent() call.

        PopulateForAPI(PayrollFormat, Mappings, StaffOrig, StaffToChange, SiteCode)
    End Sub
    Private Sub InitializeComponent2()

        ControlHelpers.ReplaceControl(btnClose, nbtClose)
        ControlHelpers.ReplaceControl(btnExport, nbtExport)
        ControlHelpers.CopyListViewSettings(lvwStaff, nlvStaff, True)
        ControlHelpers.ReplaceControl(chkExportToFile, nckExportToFile)
        ControlHelpers.ReplaceControl(chkSelectUnselectAll, nckCheckUncheckAll)
    End Sub
End Class
End Namespace
