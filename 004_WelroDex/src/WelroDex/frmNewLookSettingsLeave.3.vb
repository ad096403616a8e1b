' Drives the leave settings form: when it is shown it loads the global settings, mirrors the
' whole-day leave roster action into two radio buttons and fills the section list nssMain, and
' selecting a section shows its panel. On save it applies the radio choice to the global settings
' and to the current user's settings, writes the user settings and reads the global settings
' again. The shared helpers assign this form's control fields from untyped arguments, or pass
' calls on to helper modules.
Namespace WelroDex
Partial Public Class frmNewLookSettingsLeave
    Inherits WelroDex.frmSportalLeaveRequestRestrictions

#Region " My declarations "

    ''' <summary>
    ''' Set through AssignLabel62, which casts the value to Label.
    ''' </summary>
    Public WithEvents Label6 As System.Windows.Forms.Label

    ''' <summary>
    ''' Returned by GetInstance.
    ''' </summary>
    Friend Shared Instance As frmNewLookSettingsLeave

#End Region

#Region " All sub and functions "

    ''' <summary>
    ''' Runs under a waiting overlay that is disposed at End Using on every exit. If the global
    ''' settings cannot be read, the form is closed and the Sub exits before the base CallShown runs
    ''' or the list is built.
    ''' </summary>
    Protected Overrides Sub CallShown()
        Using oWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            If Not _comodSerialise.ReadGlobalSettings(Me, True, False, True, False) Then
                CloseForm5(Me)
                Exit Sub
            End If

            Dim R As clGlobalSettings.clRoster = _comodFiles.GlobalSettings.Roster

            ' Any stored action other than InsertLeaveShift_Into_Roster is written back as
            ' RemoveRosterShift_And_UseLeaveShift before its radio is checked, so one of the two
            ' radios always ends up checked.
            If R.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.InsertLeaveShift_Into_Roster Then
                nraCombineRoster.Checked = True
            Else
                R.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.RemoveRosterShift_And_UseLeaveShift
                SetRadioChecked(GetRemoveRosterRadio(Me), True)
            End If
            R = Nothing

            ' The base CallShown runs only after the settings read has succeeded and the radio has
            ' been set.
            MyBase.CallShown()

            ' The order of adds sets the order of the sections in nssMain. With SiteUsingLeave on
            ' there are six entries. With it off only the two from 931128 and 619104 remain, so
            ' the date, staff, email and approval panels have no entry to select.
            Dim saTemp As New List(Of String)

            If SiteUsingLeave Then
                saTemp.Add(StringTable.StringTable.GetMessageText(931034))
                saTemp.Add(DirectCast(GetItemByIndex(931072), String))
                saTemp.Add(DirectCast(GetItemByIndex(931112), String))
            End If
            saTemp.Add(DirectCast(GetItemByIndex(931128), String))
            saTemp.Add(DirectCast(GetItemByIndex(619104), String))
            If SiteUsingLeave Then
                saTemp.Add(StringTable.StringTable.GetMessageText(788600))
            End If

            ' Visibility is refreshed after the items are set, so the panels match whatever item
            ' nssMain now reports.
            nssMain.SetItems(saTemp)
            UpdateControlVisibility()
        End Using
    End Sub

    ''' <summary>
    ''' Saving clones the current global settings first, then loads the user's settings into an
    ''' original and an editable copy, keyed by the session username.
    ''' </summary>
    Protected Overrides Sub WriteGlobalSettingsForNewLook()
        _comodMain.Clone(Of clGlobalSettings)(_comodFiles.GlobalSettings)

        Dim sUsername As String = Cloud.Session.modSession.Username
        Dim oUserOriginal As ObsaTo.Core.UserSettings = Nothing
        Dim oUserSettings As ObsaTo.Core.UserSettings = Nothing

        _comodSerialise.ReadUserSettingsAPI2_0(Me, sUsername, oUserOriginal, oUserSettings, True, False)

        ' The combine radio wins. Any other state, including neither radio being checked, saves
        ' the remove-and-use-leave-shift action.
        If CType(GetCombineRosterRadio(Me), System.Windows.Forms.RadioButton).Checked Then
            _comodFiles.GlobalSettings.Roster.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.InsertLeaveShift_Into_Roster
        Else
            _comodFiles.GlobalSettings.Roster.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.RemoveRosterShift_And_UseLeaveShift
        End If

        ' CType between two enums converts by underlying numeric value, so each member of the
        ' global roster enum must keep the same number as the matching ObsaTo.Core member.
        oUserSettings.Roster.WholeDayLeaveAction = CType(_comodFiles.GlobalSettings.Roster.WholeDay_Leave_Request_RosterLeaveAction, ObsaTo.Core.LeaveBehaviourIntoRoster)

        ' Both the original and the edited user settings are passed to the write. Reading the
        ' global settings afterwards reloads _comodFiles.GlobalSettings with the stored state.
        _comodSerialise.WriteUserSettingsAPI2_0(Me, sUsername, oUserOriginal, oUserSettings, True, False)
        _comodSerialise.ReadGlobalSettings(Me, True, False, True, False)
    End Sub

    ''' <summary>
    ''' Each panel is visible only while the current nssMain item equals the message text of its
    ''' section. The list is built from the same texts, so picking the entry made from 931112 shows
    ''' nlpEmails. The date panel uses plain string equality, while the others need CompareStrings19
    ''' to return 0 with textCompare False.
    ''' </summary>
    Private Sub UpdateControlVisibility()
        CType(GetDateRestrictPanel(Me), System.Windows.Forms.Control).Visible = (CType(GetMainSplitContainer(Me), ClientControls.ButtonListPanel)(False) = StringTable.StringTable.GetMessageText(931034))

        SetControlVisible23(nlpStaffRestrict, CompareStrings19(nssMain(False), StringTable.StringTable.GetMessageText(931072), False) = 0)
        nlpEmails.Visible = (CompareStrings19(nssMain(False), StringTable.StringTable.GetMessageText(931112), False) = 0)

        SetControlVisible23(nlpPermissions, CompareStrings19(CType(GetMainSplitContainer(Me), ClientControls.ButtonListPanel)(False), GetItemByIndex(931128), False) = 0)
        SetControlVisible23(GetRosterPanel(Me), CompareStrings19(nssMain(False), GetItemByIndex(619104), False) = 0)

        nlpApprovalActions.Visible = (CompareStrings19(nssMain(False), GetItemByIndex(788600), False) = 0)
    End Sub

    ''' <summary>
    ''' Pushes the staff update for the current session user. The overlay is disposed before any
    ''' dialog opens, so the message box is not shown under it.
    ''' </summary>
    Private Sub OnUpdateSportalClick(ByVal sender As Object, ByVal e As EventArgs) Handles nlbtnUpdateSportal.Click
        Dim sUsername As String = Cloud.Session.modSession.Username
        Dim sMessage As String = ""
        Dim AllOk As Boolean = False

        Using oWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            AllOk = modSportal.Send_UpdateStaffForSportal(sUsername, sMessage)
        End Using

        ' On success a fixed message text is shown. On failure the dialog shows sMessage, which is
        ' still empty unless the send call has filled it.
        If AllOk Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(353742), MsgBoxStyle.OkOnly, Nothing)
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Casts to IDisposable without a check, so an object that does not implement it raises
    ''' InvalidCastException.
    ''' </summary>
    Friend Shared Sub DisposeQuietly(ByVal target As Object)
        CType(target, IDisposable).Dispose()
    End Sub

    Friend Shared Function GetInstance() As frmNewLookSettingsLeave
        Return Instance
    End Function

    Friend Shared Function TypeOfHandle(ByVal handle As RuntimeTypeHandle) As Type
        Return Type.GetTypeFromHandle(handle)
    End Function

    ''' <summary>
    ''' Each Assign helper casts the target to this form and the value to the field's control type,
    ''' then stores it. Arguments of the wrong type raise InvalidCastException instead of being
    ''' ignored.
    ''' </summary>
    Friend Shared Sub AssignTitleBar(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).NewTitleBar1 = CType(value, NewTitleBar)
    End Sub

    Friend Shared Sub AssignNssMain(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).nssMain = CType(value, ClientControls.ButtonListPanel)
    End Sub

    Friend Shared Sub AssignLeaveTypeList(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).nclbLeaveRoles = CType(value, NewCheckedListBox)
    End Sub

    Friend Shared Sub AssignDateRestrictPanel(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).nlpDateRestrict = CType(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub AssignExcludeButton(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).nbtExclude = CType(value, NewButton)
    End Sub

    Friend Shared Sub AssignLabel2(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).NewLabel2 = CType(value, NewLabel)
    End Sub

    Friend Shared Sub AssignToDatePicker(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).ndtTo = CType(value, NewDateTimePicker)
    End Sub

    Friend Shared Sub AssignFromDatePicker(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).ndtFrom = CType(value, NewDateTimePicker)
    End Sub

    Friend Shared Sub AssignLabel1(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).NewLabel1 = CType(value, NewLabel)
    End Sub

    Friend Shared Sub AssignExclusionsGrid(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).ngrExclusions = CType(value, NewFlexGrid)
    End Sub

    Friend Shared Sub AssignShowOnCalCheck(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).nckShowOnCal = CType(value, NewGroupCheck)
    End Sub

    Friend Shared Sub AssignShowOnCalCombo(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).ncoShowOnCal = CType(value, NewCombo)
    End Sub

    Friend Shared Sub AssignNoLimitGrid(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).ngrNoLimit = CType(value, NewFlexGrid)
    End Sub

    Friend Shared Sub AssignMaxOnLeaveUpDown(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).nudMaxOnLeave = CType(value, NewNumericUpDown)
    End Sub

    Friend Shared Sub AssignLimitPerDeptCheck(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).nckLimitPerDept = CType(value, NewGroupCheck)
    End Sub

    Friend Shared Sub AssignLimitPerDeptGrid(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).ngrLimitPerDept = CType(value, NewFlexGrid)
    End Sub

    ''' <summary>
    ''' Despite the name, this assigns the Label6 field.
    ''' </summary>
    Friend Shared Sub AssignLabel62(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).Label6 = CType(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub AssignEmailsPanel(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).nlpEmails = CType(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub AssignSendAdminEmailsCheck(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).nluchkSendAdminEmails = CType(value, NewGroupCheck)
    End Sub

    Friend Shared Sub AssignLabel7(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).NewLabel7 = CType(value, NewLabel)
    End Sub

    Friend Shared Sub AssignEmailPerDeptGrid(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).ngrEmailPerDept = CType(value, NewFlexGrid)
    End Sub

    Friend Shared Sub AssignLabel9(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).NewLabel9 = CType(value, NewLabel)
    End Sub

    Friend Shared Sub AssignLabel8(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).NewLabel8 = CType(value, NewLabel)
    End Sub

    Friend Shared Sub AssignLeavePermissionsGrid(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookSettingsLeave).ngrLeavePermissions = CType(value, NewFlexGrid)
    End Sub

#End Region

    ''' <summary>
    ''' Returns the message text typed as Object, which is why the callers in this form DirectCast
    ''' it to String.
    ''' </summary>
    Friend Shared Function GetItemByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Closing is handed to AvailabilityForm.CloseForm. CallShown uses this when the settings read
    ''' fails.
    ''' </summary>
    Friend Shared Sub CloseForm5(ByVal form As Object)
        Global.Availability.Dialogs.AvailabilityForm.CloseForm(form)
    End Sub

    ''' <summary>
    ''' Callers here only test the result against 0 to detect a match and pass False for
    ''' textCompare.
    ''' </summary>
    Friend Shared Function CompareStrings19(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    ''' <summary>
    ''' DirectCast requires the target to be this form. Callers use the returned Object as a
    ''' Control.
    ''' </summary>
    Friend Shared Function GetDateRestrictPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsLeave).nlpDateRestrict
    End Function

    ''' <summary>
    ''' The roster panel is returned untyped and passed straight to SetControlVisible23.
    ''' </summary>
    Friend Shared Function GetRosterPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsLeave).nlpRoster
    End Function

    ''' <summary>
    ''' Visibility is set by AvailabilityForm.SetControlVisible, not by assigning Visible directly.
    ''' </summary>
    Friend Shared Sub SetControlVisible23(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' DirectCast means the target must be a RadioButton. CallShown uses this to check the
    ''' remove-roster radio.
    ''' </summary>
    Friend Shared Sub SetRadioChecked(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, RadioButton).Checked = value
    End Sub
End Class
End Namespace
