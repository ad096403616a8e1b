Namespace WelroDex
Public Class frmNewLookClockTimesEdit
    Inherits frmAdminClockEdit


    ''' <summary>
    ''' Opens the restyled clock-times editor for a day. Each inherited control is swapped for its
    ''' restyled counterpart before the inherited setup runs, so that setup fills the visible ones;
    ''' the staff combo stays apart, as the overrides below fill and read ncoStaff.
    ''' </summary>
    Public Sub New(ByVal ParentForm As frmNewLookClockTimes, ByVal ClockDate As DateTime, ByVal DayIndex As Integer, Optional ByVal EditStaffCode As String = "")

        ' This call is required by the designer.
        InitializeComponent()

        AppSettings.ControlHelpers.ReplaceControl(lvwTimes, nlvTimes)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(btnCreate, nbtCreate)
        AppSettings.ControlHelpers.ReplaceControl(btnEdit, nbtEdit)
        AppSettings.ControlHelpers.ReplaceControl(btnDelete, nbtDelete)
        AppSettings.ControlHelpers.ReplaceControl(lblStaff, NewLabel1)

        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            ' Skipped in the designer so no clock files are read there.
            Initialise(ParentForm, ClockDate, DayIndex, EditStaffCode)
        End If

    End Sub
    Private Sub ncoStaff_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ncoStaff.SelectedIndexChanged
        cboStaff_SelectedIndexChanged(sender)
    End Sub

    Protected Overrides Function GetSelectedStaffCode() As String
        ' Needs a selected item; with none, SelectedItem is Nothing and reading StaffCode throws.
        Return CType(ncoStaff.SelectedItem, StaffComboItem).StaffCode
    End Function

    Protected Overrides Sub SelectFirstComboItem()
        ' The combo is sorted, so index 0 is the alphabetically first name; an empty list throws.
        ncoStaff.SelectedIndex = 0
    End Sub

    Protected Overrides Sub DisableCombo()
        ncoStaff.Enabled = False
    End Sub

    Protected Overrides Sub AddComboItem(ByVal Name As String, ByVal StaffCode As String)
        ncoStaff.Items.Add(New StaffComboItem(Name, StaffCode))
    End Sub

    Private Class StaffComboItem
        Public Name As String
        Public StaffCode As String

        Public Sub New(ByVal itemName As String, ByVal itemStaffCode As String)
            Name = itemName
            StaffCode = itemStaffCode
        End Sub

        ''' <summary>
        ''' The combo displays and sorts items by this text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
End Class
End Namespace
