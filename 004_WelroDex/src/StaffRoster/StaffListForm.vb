' Partial Windows form that keeps the staff grid's column positions, two staff lists and a few
' state flags, and exposes shared helpers that other code calls with untyped arguments. Most
' helpers pass their arguments straight to another module and return its result unchanged. The
' remaining helpers cast their Object argument to a known type and read one member from it.
Imports WelroDex.frmStaffEdit_API
Imports ExternalHosting.DepartmentRosterForm
Namespace StaffRoster
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class StaffListForm
    Inherits System.Windows.Forms.Form
    Implements iParent
    Implements IStaffSelector

    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Column indexes for the staff grid. The name and first-name fields have no initializer, so
    ''' they start at 0, the same index as ExternalPayrollCodeColumn, until assigned.
    ''' </summary>
    Private ExternalPayrollCodeColumn As Integer = 0
    Private _nameColumn As Integer
    Private FirstNameColumn As Integer
    Private SiteColumn As Integer = 3
    Private PayGroupColumn As Integer = 4
    Private PayLevelColumn As Integer = 5
    Private EffectiveDateColumn As Integer = 6
    Private HourlyRateColumn As Integer = 7
    Private TerminationDateColumn As Integer = 8
    Public ActiveStaff As ObsaTo.Core.StaffList
    Public AllStaff As ObsaTo.Core.StaffList
    Private _initStageOne As Integer = 1
    Private _accessControl As WelroDex.clAccess
    Private _filterText As String = ""
    Protected IsInitialized As Boolean = False
    Private _hasPendingChanges As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the components
        ' container throws.
        Try
            ' Components are released only on an explicit dispose, not on the finalizer path, and
            ' only if the container exists.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend Shared Function GetStringResource(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function CloneAccess(ByVal access As Object) As Object
        Return Global.CompilerShims.RosterHelpers.CloneAccess(access)
    End Function

    ''' <summary>
    ''' The IncludeTerminated flag is passed through unchanged to the lookup.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffList As Object, ByVal staffName As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.FindStaffIndex(staffList, staffName, IncludeTerminated)
    End Function

    Friend Shared Function IsStaffTerminated(ByVal item As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsStaffTerminated(item)
    End Function

    Friend Shared Sub SetLabelText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetLabelText(target, value)
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is not a StaffListForm, and a Nothing
    ''' target fails with NullReferenceException.
    ''' </summary>
    Friend Shared Function GetFilterOnboardingLabel(ByVal target As Object) As Object
        Return DirectCast(target, StaffListForm).lblFilterOnboardingStaff
    End Function

    Friend Shared Function GetTotalStaffLabel(ByVal target As Object) As Object
        Return DirectCast(target, StaffListForm).lblTotalStaff
    End Function

    Friend Shared Function GetSelectedKey(ByVal target As Object) As Object
        ' The same casting rule applies here, with target required to be a uctSortedCombo.
        Return DirectCast(target, WelroDex.uctSortedCombo).SelectedKey
    End Function

    ''' <summary>
    ''' The access argument must be a clAccess, or the cast throws.
    ''' </summary>
    Friend Shared Function IsSystemEngineerLoggedIn(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function
End Class
End Namespace
