Imports System.ComponentModel
Imports WelroDex

Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits WelroDex.uctRosterAPIv2_0

    ''' <summary>
    ''' Held for a later action on the editor; nothing is pending while Value is Nothing.
    ''' </summary>
    Friend Class InstanceHolder
        Public Value As Object
    End Class

    ''' <summary>The up-down that holds the children-per-day count on this editor.</summary>
    Private ReadOnly Property ChildRatio As NumericUpDown
        Get
            Return nlnudChildCount
        End Get
    End Property

    ''' <summary>
    ''' Orders departments by their position in the department combo, so the filter follows the
    ''' display order; a name not in the combo has index -1 and sorts first.
    ''' </summary>
    Private Function bhw(ByVal x As String, ByVal y As String) As Integer
        Return cboDepartments.Items.IndexOf(x).CompareTo(cboDepartments.Items.IndexOf(y))
    End Function

    Friend Shared Function GetHeaderLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).Label6
    End Function

    Friend Shared Sub SetHeaderLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).Label6 = DirectCast(value, Label)
    End Sub

    Friend Shared Function GetDaysScrollBar(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).scrDays
    End Function

    Friend Shared Sub SetDaysScrollBar(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).scrDays = DirectCast(value, ClientControls.ButtonListPanel)
    End Sub

    Friend Shared Function GetFirstNewLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).NewLabel1
    End Function

    Friend Shared Sub SetTitleLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).NewLabel1 = DirectCast(value, WelroDex.NewLabel)
    End Sub

    Friend Shared Function GetContentPanel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).Panel5
    End Function

    Friend Shared Function GetChildCountNewLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nllblChildCount
    End Function

    Friend Shared Function GetNewClearDayButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nbtnClearDay
    End Function

    Friend Shared Function GetFirstTabPage(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor)._TabPage1
    End Function

    Friend Shared Function GetHoursLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).NewLabel1
    End Function

    Friend Shared Function GetSortLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nlbCostFor
    End Function

    Friend Shared Function GetDayPanel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).pnlRoster
    End Function

    Friend Shared Function GetTemplateButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).btnPublish
    End Function

    Friend Shared Function GetCopyControl(ByVal target As Object) As Control
        Return DirectCast(target, RosterEditor).nbtCopyTo
    End Function

    Friend Shared Function GetEditControl(ByVal target As Object) As Control
        Return DirectCast(target, RosterEditor).nbtnClearDay
    End Function

    Friend Shared Function GetOwnControls(ByVal target As Object) As Object
        Return DirectCast(target, Control).Controls
    End Function

    Friend Shared Function GetOwnerForm(ByVal target As Object) As Object
        Return DirectCast(target, Control).FindForm()
    End Function

    Friend Shared Function GetControlTextColour() As Color
        Return SystemColors.ControlText
    End Function

    Friend Shared Function GetRosterForeColour() As Color
        Return WelroDex.NewLook.Colours.modNewLookColours.REBRAND_FG
    End Function

    Friend Shared Function MakeColourFromRgb(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Color
        Return Color.FromArgb(red, green, blue)
    End Function

    Friend Shared Sub BeginInitialising(ByVal target As Object)
        DirectCast(target, ISupportInitialize).BeginInit()
    End Sub

    Friend Shared Sub EndInitialising(ByVal target As Object)
        DirectCast(target, ISupportInitialize).EndInit()
    End Sub

    Friend Shared Sub SuspendLayoutOfPanel(ByVal target As Object)
        DirectCast(target, Control).SuspendLayout()
    End Sub

    Friend Shared Sub ResumeLayoutOfControl(ByVal target As Object, ByVal performLayout As Boolean)
        DirectCast(target, Control).ResumeLayout(performLayout)
    End Sub

    Friend Shared Sub SetControlFlag(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmMultiSiteTimeSheets.SetControlDoubleBuffered(target, value)
    End Sub

    Friend Shared Sub PreparePanel(ByVal panel As Object)
        Global.ColorImaging.UiHelpers.EnableDoubleBuffering(DirectCast(panel, Panel))
    End Sub

    Friend Shared Function GetBufferedControl(ByVal panel As Object) As modNewControls.BooleanExtender
        Return modNewControls.DoubleBuffered(DirectCast(panel, Panel))
    End Function

    Friend Shared Sub ApplyControlSetting(ByVal setting As modNewControls.BooleanExtender)
        setting.Set()
    End Sub

    Friend Shared Sub SetComboItemCount(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetGapSize(value)
    End Sub

    Friend Shared Sub SetListPanelCaption(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ClientControls.ButtonListPanel).SetSearchText(CStr(value))
    End Sub

    Friend Shared Sub SetComboScale(ByVal target As Object, ByVal value As Single)
        DirectCast(target, ClientControls.ButtonListPanel).SetFontSize(value)
    End Sub

    Friend Shared Sub SetComboIndexStep(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetButtonWidth(value)
    End Sub

    Friend Shared Function GetRecordTitle(ByVal target As Object) As Object
        Return DirectCast(target, ClientControls.ButtonListPanel).SelectedItemData
    End Function

    Friend Shared Function GetRecordIndex(ByVal target As Object) As Integer
        Return DirectCast(target, ClientControls.ButtonListPanel).ItemCount - 1
    End Function

    Friend Shared Sub SetTextBoxDefaultValue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, WelroDex.NewTextBox).EditMaskActual = CStr(value)
    End Sub

    Friend Shared Sub SetTextBoxFormat(ByVal target As Object, ByVal value As Object)
        DirectCast(target, WelroDex.NewTextBox).HintText = CStr(value)
    End Sub

    Friend Shared Sub SetTextBoxOptionFlag(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, WelroDex.NewTextBox).MultilineNewLook = value
    End Sub

    Friend Shared Sub SetTextBoxRoundedFlag(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, WelroDex.NewTextBox).ReadOnly = value
    End Sub

    Friend Shared Sub SetTextBoxShowBorder(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, WelroDex.NewTextBox).ReadOnlyNewLook = value
    End Sub

    Friend Shared Function IsShown(ByVal target As Object) As Boolean
        Return DirectCast(target, Control).Visible
    End Function

    Friend Shared Sub SetShown(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Control).Visible = value
    End Sub

    Friend Shared Function GetComboChoice(ByVal combo As Object) As Object
        Return DirectCast(combo, ComboBox).SelectedValue
    End Function

    Friend Shared Function GetEmployeeList(ByVal form As Object) As Object
        Return DirectCast(form, WelroDex.frmNewLookSelectEmployee).nlcbEmployees
    End Function

    Friend Shared Function FindComboItemIndex(ByVal items As Object, ByVal item As Object) As Integer
        Return DirectCast(items, ComboBox.ObjectCollection).IndexOf(item)
    End Function

    Friend Shared Function ShowFormDialogOwned(ByVal form As Object, ByVal owner As Object) As DialogResult
        Return DirectCast(form, Form).ShowDialog(DirectCast(owner, IWin32Window))
    End Function

    Friend Shared Function GetDayValue(ByVal rosterDay As Object, ByVal staffCode As Object) As Integer
        Return Global.Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(DirectCast(rosterDay, ObsaTo.Core.Roster.Day), CStr(staffCode))
    End Function

    Friend Shared Function CopyDayToDate(ByVal fromDay As ObsaTo.Core.Roster.Day, ByVal fromDate As Date, ByVal toDate As Date) As ObsaTo.Core.Roster.Day
        Return Global.WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.CopyDay(fromDay, fromDate, toDate)
    End Function

    Friend Shared Function IsTemplateFinalised(ByVal finalised As Object, ByVal templateName As String) As Boolean
        Return DirectCast(finalised, WelroDex.clFinalisedRosters).ContainsTemplate(templateName)
    End Function

    Friend Shared Function IsDateFinalised(ByVal finalised As Object, ByVal startDate As Date) As Boolean
        Return DirectCast(finalised, WelroDex.clFinalisedRosters).ContainsDate(startDate)
    End Function

    Friend Shared Function GetFinalisedDateCount(ByVal finalised As Object) As Integer
        Return DirectCast(finalised, WelroDex.clFinalisedRosters).Count
    End Function

    Friend Shared Sub RemoveFinalisedDate(ByVal finalised As Object, ByVal index As Integer)
        DirectCast(finalised, WelroDex.clFinalisedRosters).RemoveAt(index)
    End Sub

    Friend Shared Function AreAllDepartmentsAccessible(ByVal access As Object) As Boolean
        Return DirectCast(access, WelroDex.clAccess).AllDepartmentsAccessible()
    End Function

    Friend Shared Function IsDepartmentRestricted(ByVal access As Object) As Boolean
        Return Global.WelroDex.frmNewLookClockListForRoster.IsDepartmentRestricted(access)
    End Function

    Friend Shared Function HasAdminRights(ByVal access As Object) As Boolean
        Return DirectCast(access, WelroDex.clAccess).IsAdmin()
    End Function

    ''' <summary>Whether the user may delete a finalised roster (clAccess.DeleteRosters).</summary>
    Friend Shared Function CanDelete(ByVal access As Object) As Boolean
        Return DirectCast(access, WelroDex.clAccess).DeleteRosters
    End Function

    ' The test the same filter code makes by name at RosterEditor.11 (lines 155 and 212): the user
    ' can reach at least one of the site's departments.
    Friend Shared Function CheckRemoteStatus() As Boolean
        Return Global.App.RosterHelpers.HasAccessibleDepartment()
    End Function

    Friend Shared Function HasFullDayBusinessHours(ByVal settings As Object) As Boolean
        Return Global.WelroDex._comodMain.BusinessHoursSpanAtLeast24Hours(DirectCast(settings, WelroDex.clGarviDexSettings))
    End Function

    Friend Shared Function IsPublicHoliday(ByVal checkDate As Date, ByVal pubHols As Object, ByVal locHols As Object, ByVal includeLocal As Boolean) As Boolean
        Return Global.WelroDex._comodMain.IsPubHol(checkDate, DirectCast(pubHols, WelroDex.clPubHols), DirectCast(locHols, WelroDex.clPubHols), includeLocal)
    End Function

    ''' <summary>The site's republish-optional setting, as the roster settings form shows it.</summary>
    Friend Shared Function IsRepublishOptional(ByVal siteCode As String) As Boolean
        Return Global.WelroDex.modRosterPublishing.RosterRepublishOptional(siteCode)
    End Function

    Friend Shared Function StaffInDepartment(ByVal staffCode As String, ByVal department As String) As Boolean
        Return Global.RosterRules2.StaffRosterHelpers.IsStaffInDepartment(Global.WelroDex.Cloud.Session.modSession.Username, staffCode, department)
    End Function

    Friend Shared Function InvokeSaveRoster(ByVal target As Object) As Boolean
        Return DirectCast(target, RosterEditor).SaveRoster()
    End Function

    Friend Shared Function ConfirmRosterChange(ByVal owner As Form, ByVal roster As WelroDex.clRoster, ByVal rosterV1 As SolriNia.Core.Roster, ByVal rosterV2 As ObsaTo.Core.Roster) As Boolean
        Return Global.RosterCalculations.RosterHelpers.RunRosterAllocation(owner, roster, rosterV1, rosterV2)
    End Function

    Friend Shared Function ValidateRosterEdit(ByVal owner As Form, ByVal roster As WelroDex.clRoster, ByVal rosterV1 As SolriNia.Core.Roster, ByVal rosterV2 As ObsaTo.Core.Roster) As Boolean
        Return Global.RosterCalculations.RosterHelpers.ValidateRosterStaff(owner, roster, rosterV1, rosterV2)
    End Function

    Friend Shared Sub NotifyRosterChange(ByVal originalRoster As ObsaTo.Core.Roster, ByVal roster As ObsaTo.Core.Roster, ByVal staffList As ObsaTo.Core.StaffList, ByVal beingDeleted As Boolean)
        Global.WelroDex.modSportal.Send_RosterChangeEmail(originalRoster, roster, staffList, beingDeleted)
    End Sub

    Friend Shared Sub SetRosterChanged(ByVal value As Boolean)
        Global.App.RosterHelpers.HasChanges = value
    End Sub

    Private Sub SetChangesMade(ByVal value As Boolean)
        Me.ChangedForNewLook = value
    End Sub

    Private Sub OnRosterWritten()
        UpdateFinalisedRosters()
    End Sub

    Friend Shared Sub UploadLocalOptions(ByVal form As Object)
        Global.WelroDex._comodSerialise.UploadLocOptsToServer(DirectCast(form, Form))
    End Sub

    ''' <summary>Records whether the roster that is open holds the edit lock.</summary>
    Private Sub UpdateEditLock(ByVal locked As Boolean)
        Global.App.RosterHelpers.IsLocked = locked
    End Sub

End Class
End Namespace
