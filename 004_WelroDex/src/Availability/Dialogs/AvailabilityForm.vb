' Designer-side half of a Windows Forms dialog class. It disposes the designer's component
' container along with the form, and declares the Cancel button field plus private state fields
' that the other parts of the class use. Form and component cleanup both run through the Dispose
' override.
Namespace Availability.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class AvailabilityForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is still disposed even if disposing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose call, when disposing is True;
            ' during finalization the managed container is left alone. The Nothing check covers a
            ' form whose designer created no container.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents btnCancel As System.Windows.Forms.Button
#If False Then ' repeats the designer fields btnCancel (above) and those in AvailabilityForm.2.vb (TopPanel2, rdFortnight, rdWeekly, pnlButtons, ... Label5)
    ''' <summary>
    ''' Shadows is needed because Form already has a CancelButton property; the False condition
    ''' excludes this whole block, so none of these declarations exist in the compiled class.
    ''' </summary>
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents FortnightRadio As System.Windows.Forms.RadioButton
    Friend WithEvents WeeklyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents TabPanel As System.Windows.Forms.Panel
    Friend WithEvents CopyToDaysGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents SharedEditSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents CopyToTopPanel As System.Windows.Forms.Panel
    Friend WithEvents CopyCancelButton As System.Windows.Forms.Button
    Friend WithEvents CopyDoneButton As System.Windows.Forms.Button
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DaysLabel As System.Windows.Forms.Label
    Friend WithEvents ToLabel As System.Windows.Forms.Label
    Friend WithEvents FromLabel As System.Windows.Forms.Label
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents ShowRosterOrderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ShowDateOrderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OrderGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents OrderLabel As System.Windows.Forms.Label
#End If

    Private _availabilityUpdater As AvailabilityUpdater
    Private _rosterData As DaySelection.DaySelectionForm
    Private _currentEntry As WelroDex.clAvailability.Entry

    ''' <summary>
    ''' Typed as Object, so any value can be stored here and readers must cast it.
    ''' </summary>
    Private _pendingSelection As Object
    Private IsReadOnly As Boolean

    ''' <summary>
    ''' Shared, so every instance of this form sees the same single reference; it is Nothing until
    ''' assigned.
    ''' </summary>
    Private Shared _activeInstance As AvailabilityForm

End Class
End Namespace
