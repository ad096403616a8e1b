' Declares part of a roster user control: four WithEvents controls (a checkbox, two labels and a
' numeric up-down) plus the interfaces the class implements, and keeps a block of interface event
' declarations that is excluded from compilation.
Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent
    Implements RosterForms.RosterForm.ILeaveView
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget
    Implements ReportLibrary.DayRosterForm.IRosterCopier

    ''' <summary>
    ''' WithEvents lets Handles clauses anywhere in the partial class attach to these controls, and
    ''' Public lets other code read or set them directly.
    ''' </summary>
    Public WithEvents chkCostPerShift As System.Windows.Forms.CheckBox
    Public WithEvents lblDailyCost As System.Windows.Forms.Label
    Public WithEvents lblChildCount As System.Windows.Forms.Label
    Public WithEvents updChildrenPerDay As System.Windows.Forms.NumericUpDown

    ' Repeats the ILeaveView events of uctRosterAPIv2_0.vb (lines 36-44), the copies that are built.
#If False Then
    ''' <summary>
    ''' Because #If False strips the block before compiling, these declarations never exist;
    ''' enabling it would declare each event twice.
    ''' </summary>
    Public Event Changed As RosterForms.RosterForm.ILeaveView.ChangedHandler Implements RosterForms.RosterForm.ILeaveView.Changed
    Public Event SetSortAndDateVisibility As RosterForms.RosterForm.ILeaveView.SetSortAndDateVisibilityHandler Implements RosterForms.RosterForm.ILeaveView.SetSortAndDateVisibility
    Public Event DateSelected As RosterForms.RosterForm.ILeaveView.DateSelectedHandler Implements RosterForms.RosterForm.ILeaveView.DateSelected
    Public Event TabSelected As RosterForms.RosterForm.ILeaveView.RefreshHandler Implements RosterForms.RosterForm.ILeaveView.TabSelected
    Public Event NeedsClose As RosterForms.RosterForm.ILeaveView.NeedsCloseHandler Implements RosterForms.RosterForm.ILeaveView.NeedsClose
    Public Event TextValueChanged As RosterForms.RosterForm.ILeaveView.TextValueChangedHandler Implements RosterForms.RosterForm.ILeaveView.TextValueChanged
#End If

End Class
End Namespace
