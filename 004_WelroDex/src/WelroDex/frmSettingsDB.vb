' Backs a settings dialog form. The form holds the designer's controls, two same-typed pairs of
' user settings and mappings fields, two Parallel fields, and two public fields for payroll format
' and global settings. Most of the class is Shared helpers that take an untyped Object, cast it to
' this form, a settings type or a group control, and then either return a member or set a
' property. Callers can therefore reach controls and values through late-bound Object references
' instead of typed ones. A message box wrapper picks between a short and a full overload depending
' on whether a caption is given.
Imports ObsaTo.Core

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components is only released on an explicit Dispose (disposing True), not on the
        ' finalizer path. The Nothing check covers a form whose designer never created the
        ' container; without it, Components.Dispose would throw NullReferenceException.
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        ' The base call runs on every path, including disposing False or no container, so the
        ' form's own window handle and resources are always released after the child components.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private Components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is Friend so the Shared accessors and other code in the assembly can
    ''' reach it. WithEvents lets Handles clauses attach to whatever control is currently assigned,
    ''' so assigning a new control to a field moves the handlers to that control.
    ''' </summary>
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents MappingsButton As System.Windows.Forms.Button
    Friend WithEvents StoresGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FilesListView As System.Windows.Forms.ListView
    Friend WithEvents FirstColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents AllocateMyobStartPeriodCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ThirdColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents EditButton As System.Windows.Forms.Button
    ''' <summary>
    ''' These fields are typed as the group controls that SetOptionChecked, SetOptionText,
    ''' SetCheckGroupText and the HideContainer setters cast their targets to.
    ''' </summary>
    Friend WithEvents OnlyCheckHourlyOption As uctGroupOption
    Friend WithEvents NoNegOneCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NoUpdateOrCheckHourlyOption As uctGroupOption
    Friend WithEvents UpdateHourlyOption As uctGroupOption
    Friend WithEvents FourthColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents CredentialsPanel As System.Windows.Forms.Panel
    Friend WithEvents TranslateButton As System.Windows.Forms.Button
    Friend WithEvents DefaultTrackLabel As System.Windows.Forms.Label
    Friend WithEvents DefaultTrackTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RegFixButton As System.Windows.Forms.Button
    Friend WithEvents EnterpriseRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PremierRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MyobIpCheck As uctGroupCheck
    Friend WithEvents MyobIpTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MyobPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MyobPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents MyobEmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PromptCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MyobEmailLabel As System.Windows.Forms.Label
    Friend WithEvents XeroIndividuallyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UserIdLabel As System.Windows.Forms.Label
    Friend WithEvents DriverComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ConnectComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DriverLabel As System.Windows.Forms.Label
    Friend WithEvents ConnectLabel As System.Windows.Forms.Label
    Friend WithEvents UserIdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MyobRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MaxTimeoutMyobCheck As uctGroupCheck
    Friend WithEvents SecondsBeforeTimeoutLabel As System.Windows.Forms.Label
    Friend WithEvents JobCostingCheck As uctGroupCheck
    Friend WithEvents ByRoleRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ByDepartmentRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TimesheetStatusComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TimesheetStatusLabel As System.Windows.Forms.Label
    Friend WithEvents TimesheetColumnOrderButton As System.Windows.Forms.Button
    Friend WithEvents XeroFullManualCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents XeroManualCheck As uctGroupCheck
    Friend WithEvents StoreCredentialsGloballyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UnlinkApiButton As System.Windows.Forms.Button
    Friend WithEvents JobTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ByRoleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ByDepartmentCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EnableServiceItemsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableSuppliers As System.Windows.Forms.CheckBox
    Friend WithEvents SplitTimesheetBatchesCheck As uctGroupCheck
    Friend WithEvents FirstLabel As System.Windows.Forms.Label
    Friend WithEvents SplitTimesheetBatchesUpDown As System.Windows.Forms.NumericUpDown

    ''' <summary>
    ''' The stored and pending fields come in same-typed pairs and hold Nothing until something
    ''' assigns them.
    ''' </summary>
    Private StoredUserSettings As UserSettings
    Private PendingUserSettings As UserSettings

    Private StoredMappings As Mappings
    Private PendingMappings As Mappings

    Private PrimaryParallel As Parallel
    Private SecondaryParallel As Parallel

    ''' <summary>
    ''' These are public fields, not properties, so any holder of the form can read or replace them
    ''' directly with no validation step.
    ''' </summary>
    Public mPayrollFormat As enmPayrollFormat
    Public mMappings As clGlobalSettings

    ''' <summary>
    ''' The lookup returns Object, so a caller needing text must convert the result itself.
    ''' SetCheckGroupText and SetOptionText accept such a result only if it is really a String.
    ''' </summary>
    Friend Shared Function LookUpById(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Closing is delegated entirely to the shared dialog helper; this form adds no cleanup of its
    ''' own here.
    ''' </summary>
    Friend Shared Sub CloseForm(ByVal form As Object)
        Global.Availability.Dialogs.AvailabilityForm.CloseForm(form)
    End Sub

    ''' <summary>
    ''' Every getter of this shape uses DirectCast. A target that is not this form or a subclass
    ''' throws InvalidCastException, and a Nothing target throws NullReferenceException on the
    ''' member access. The control comes back as Object, so the caller loses its static type.
    ''' </summary>
    Friend Shared Function GetByRoleRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).ByRoleRadioButton
    End Function

    Friend Shared Function GetEnableServiceItemsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).EnableServiceItemsCheckBox
    End Function

    Friend Shared Function GetEnableSuppliersCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).chkEnableSuppliers
    End Function

    Friend Shared Function GetEnterpriseRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).EnterpriseRadioButton
    End Function

    Friend Shared Function GetJobCostingCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).JobCostingCheck
    End Function

    Friend Shared Function GetMaxTimeoutUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).updMaxTimeoutMYOB
    End Function

    ''' <summary>
    ''' Unlike the control getters, this one and the next two cast the target to the nested settings
    ''' type of clGlobalSettings, not to the form. Passing the form itself throws
    ''' InvalidCastException.
    ''' </summary>
    Friend Shared Function GetMyobEmail(ByVal target As Object) As Object
        Return DirectCast(target, clGlobalSettings.MyobSettings).MyMYOBEmail
    End Function

    Friend Shared Function GetMyobIpBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).txtMYOBIP
    End Function

    Friend Shared Function GetMyobIpGroup(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).chkMYOBIP
    End Function

    Friend Shared Function GetMyobPassword(ByVal target As Object) As Object
        Return DirectCast(target, clGlobalSettings.MyobSettings).MyMYOBPassword
    End Function

    Friend Shared Function GetPremierConnectType(ByVal target As Object) As Object
        Return DirectCast(target, clGlobalSettings.MyobSettings).PremierConnectType
    End Function

    Friend Shared Function GetPremierRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).PremierRadioButton
    End Function

    Friend Shared Function GetPromptCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).PromptCheckBox
    End Function

    Friend Shared Function GetRegFixButton(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).RegFixButton
    End Function

    Friend Shared Function GetStoresGroup(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).StoresGroup
    End Function

    Friend Shared Function GetTimesheetColOrderButton(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).btnTimesheetColOrder
    End Function

    Friend Shared Function GetTranslateButton(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).TranslateButton
    End Function

    Friend Shared Function GetUserIdBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).txtUserID
    End Function

    Friend Shared Function GetXeroFullManualCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).XeroFullManualCheckBox
    End Function

    Friend Shared Function GetNoUpdateRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).radNoUpdate
    End Function

    Friend Shared Function GetUpdateHourlyRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDB).radUpdateHourly
    End Function

    ''' <summary>
    ''' DirectCast to String accepts only a real String or Nothing. An Integer or other boxed value
    ''' throws instead of being converted, unlike the CStr used in ShowMessageBox.
    ''' </summary>
    Friend Shared Sub SetCheckGroupText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, uctGroupCheck).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' The value is already typed Boolean, so only the target cast can fail here.
    ''' </summary>
    Friend Shared Sub SetOptionChecked(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, uctGroupOption).Checked = value
    End Sub

    Friend Shared Sub SetOptionText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, uctGroupOption).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' The Boolean comes straight from the IsSystemEngineer member of the cast access object, with
    ''' no caching; each call reads it again.
    ''' </summary>
    Friend Shared Function IsSystemEngineerLoggedIn(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    ''' <summary>
    ''' The optional parameters only matter when a caption is passed. With caption Nothing, the
    ''' short overload is used and buttons, icon and defaultButton are ignored. For example,
    ''' ShowMessageBox(f, "Save?", Nothing, MessageBoxButtons.YesNo) shows the default single-button
    ''' box. The owner is cast with DirectCast, so it must implement IWin32Window, while text and
    ''' caption go through CStr conversion.
    ''' </summary>
    Friend Shared Function ShowMessageBox(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        ' Passing only owner and text leaves the button and icon choice to the message box
        ' module's short overload.
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' Setting HideContainer on a group check control; the value is applied as given, with no check
    ''' of the control's current state.
    ''' </summary>
    Friend Shared Sub SetCheckContainerHidden(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Global.WelroDex.uctGroupCheck).HideContainer = value
    End Sub

    ''' <summary>
    ''' Same as the check-group setter, but the target must be a group option control, or the cast
    ''' throws.
    ''' </summary>
    Friend Shared Sub SetOptionContainerHidden(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Global.WelroDex.uctGroupOption).HideContainer = value
    End Sub

    ''' <summary>
    ''' Unlike the Object-returning getters above, this one and the ones below return the concrete
    ''' control type. Callers can then use its members without casting again.
    ''' </summary>
    Friend Shared Function GetMaxTimeoutCheck(ByVal target As Object) As uctGroupCheck
        Return DirectCast(target, frmSettingsDB).chkMaxTimeoutMYOB
    End Function

    ''' <summary>
    ''' Returns a TextBox typed reference, so callers can read or set Text directly.
    ''' </summary>
    Friend Shared Function GetMyobEmailBox(ByVal target As Object) As TextBox
        Return DirectCast(target, frmSettingsDB).txtMyMYOBEmail
    End Function

    ''' <summary>
    ''' Typed as the group option control, so SetOptionChecked is not needed to work with the
    ''' result.
    ''' </summary>
    Friend Shared Function GetOnlyCheckRadio(ByVal target As Object) As uctGroupOption
        Return DirectCast(target, frmSettingsDB).radOnlyCheckHourly
    End Function

    ''' <summary>
    ''' Returns the group check control typed, matching SetCheckContainerHidden's expected target
    ''' type.
    ''' </summary>
    Friend Shared Function GetSplitTimesheetGroup(ByVal target As Object) As uctGroupCheck
        Return DirectCast(target, frmSettingsDB).chkSplitTimesheetBatches
    End Function
End Class
End Namespace
