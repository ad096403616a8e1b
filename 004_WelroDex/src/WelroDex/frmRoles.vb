' Shows the site's allowances (roles) in a grid where the user can edit job codes, colours and the
' inactive flag, and can add or delete roles. When the form is shown, CallShown reads the user and
' global settings, SetColumns decides which job-code columns appear and whether they become Xero
' tracking-category combos, and then one grid row is filled from each entry in
' SiteSettings.Allowances. Edits, creates, deletes and colour picks set RoleChanged. OK runs
' SaveData, which copies the grid back into _oldUserSettings and Colours, then writes and re-reads
' the user settings through UserSettingsToAllowance. Two FormClosing handlers ask about unsaved
' role changes and unsaved optional-allowance changes.
Imports WelroDex.Xero.modXero

Namespace WelroDex
Public Class frmRoles

    ''' <summary>
    ''' True once the grid differs from what was loaded or last saved; frmRoles_FormClosing uses it
    ''' to decide whether to ask about saving.
    ''' </summary>
    Private RoleChanged As Boolean = False
    Friend _userSettings As ObsaTo.Core.UserSettings 'Stores the Current user Settings
    ''' <summary>
    ''' Filled by the same read as _userSettings; this is the copy SaveData edits and passes to the
    ''' write.
    ''' </summary>
    Friend _oldUserSettings As ObsaTo.Core.UserSettings
    ''' <summary>
    ''' Tracking categories fetched in SetColumns; their names become the choices in column 1 and in
    ''' the create-role dialog.
    ''' </summary>
    Public mTrackCats As New List(Of clsPayCat)
    Public mTrackCatsParallel As New List(Of clsPayCat)
    Private mOptAllowNeedsSaving As Boolean = False
    Private PayCanChangeJCRolesForThisFile As Boolean = False
    Private ParallelCanChangeJCRolesForThisFile As Boolean = False
    ''' <summary>
    ''' Grid layout: column 0 is the role name, 1 the main job code, 2 the parallel job code, 3 and
    ''' 4 the text and fill colour buttons, 5 a preview cell showing both colours, and 6 the
    ''' inactive flag.
    ''' </summary>
    Private GridCol_TextColour As Integer = 3
    Private GridCol_FillColour As Integer = 4
    Private GridCol_Inactive As Integer = 6

    Private Sub frmRoles_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            ' The optional-allowance button is shown only when the custom setting uses optional
            ' allowances.
            btnoptAllow.Visible = GarviDex.Custom.UsesOptAllow
            CallShown()
        End If

    End Sub


    Protected Overridable Sub CallShown()

        Dim readuserer As Boolean
        Dim cols As List(Of uctGrid.colInfo)
        Dim oAllowance As clSiteSettings.clAllowance
        Dim db As PayrollExporter.IAppInfo
        Dim UserdB As PayrollExporter.IAppInfo

        Me.MaximizedBounds = Screen.GetWorkingArea(Me) 'Maximise when open,with the taskbar
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' Set only when payroll is centralised and this location is the bureau itself.
        readuserer = GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau
        'Read in Current User Settings.
        Call ReadUserSettingsAPI2_0(Nothing, Cloud.Session.modSession.Username, _userSettings, _oldUserSettings, True, readuserer)
        Call ReadGlobalSettings(Nothing, False, True, False, False)

        grdRoles.usrRows.Clear()
        SetColumns()

        ' Extended role names need a wider name column, 300 during capture and 200 otherwise.
        If GarviDex.Custom.UsingExtendedRoleLength Then
            cols = uctGrid.ConvertToColInfo(grdRoles.usrAdvanced)
            cols(0).Width = If(AppSettings.ControlHelpers.CaptureInProgress, 300, 200)
            grdRoles.usrAdvanced = uctGrid.ConvertFromColInfo(cols)
        End If

        ' The loop index is used both as the row just added and as the grid cell row. This holds
        ' because rows are appended in order and the sort only happens after the loop.
        For intRow As Integer = 0 To SiteSettings.Allowances.Count - 1 Step 1
            oAllowance = SiteSettings.Allowances(intRow)

            ' The position is built as x, a comma and a space, then y; SaveData only splits a row
            ' Tag that contains ", ".
            grdRoles.usrRows.Add(oAllowance.GPSx + ", " + oAllowance.GPSy, oAllowance.Name, oAllowance.JobCode, oAllowance.ParallelJobCode, "", "", "Colours", oAllowance.Inactive)

            ' Inactive rows are still loaded but hidden, so row indexes stay aligned with the
            ' allowance list.
            If oAllowance.Inactive AndAlso Not chkShowInactive.Checked Then
                grdRoles.usrRows(grdRoles.usrRows.Count - 1).Visible = False
            End If

            ' The role's two colours are stored as the back colours of the colour cells. The fore
            ' colour is then set to match, so each cell shows as a solid swatch. Column 5 previews
            ' the text colour drawn on the fill colour.
            Colours.GetRoleColours(oAllowance.Name, grdRoles(GridCol_TextColour, intRow).BackColour, grdRoles(GridCol_FillColour, intRow).BackColour)
            grdRoles(GridCol_TextColour, intRow).ForeColour = grdRoles(GridCol_TextColour, intRow).BackColour
            grdRoles(GridCol_FillColour, intRow).ForeColour = grdRoles(GridCol_FillColour, intRow).BackColour
            grdRoles(5, intRow).ForeColour = grdRoles(GridCol_TextColour, intRow).BackColour
            grdRoles(5, intRow).BackColour = grdRoles(GridCol_FillColour, intRow).BackColour

            oAllowance = Nothing
        Next intRow

        ' Column headers take the department-code label from the payroll in use, for the main
        ' payroll and, if one runs, the parallel payroll.
        If GlobalSettings.JobCostByRole OrElse GlobalSettings.MYOB.ByRole Then
            db = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, GarviDex.PayrollFormat)
            If db IsNot Nothing Then
                grdRoles.usrColumns(1).HeaderText = db.DepartmentCodeTitle(True) 'Get the label for the main payroll processing department codes
            End If

            If GarviDex.RunningParallelPayrolls Then
                UserdB = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, GarviDex.ParallelPayrollFormat)
                If UserdB IsNot Nothing Then
                    grdRoles.usrColumns(2).HeaderText = UserdB.DepartmentCodeTitle(True) 'Get the label for the parallel payroll processing department codes
                End If
            End If
        End If

        ' Under central role control, roles can't be created, deleted or edited here; only the two
        ' colour columns stay editable.
        If SiteSettings.CentralRoleControl Then
            btnRoleCreate.Visible = False
            btnRoleDelete.Visible = False
            For intCol As Integer = 0 To grdRoles.usrColumns.Count - 1
                grdRoles.usrColumns(intCol).ReadOnly = True
            Next intCol
            grdRoles.usrColumns(GridCol_TextColour).ReadOnly = False
            grdRoles.usrColumns(GridCol_FillColour).ReadOnly = False
        End If

        ' The inactive column sorts ascending, so active roles (False) list before inactive ones.
        grdRoles.usrSort(GridCol_Inactive, SortOrder.Ascending, 0)

        ' Cleared after loading, so the close prompt only reflects edits made after this point.
        RoleChanged = False

    End Sub

    Private Sub SetColumns()

        If GlobalSettings.JobCostByRole OrElse GlobalSettings.MYOB.ByRole Then

            ' Each payroll can edit role job codes only for the listed formats. The QuickBooks and
            ' Reckon formats are allowed only when payroll is not centralised or when this
            ' location is the bureau.
            PayCanChangeJCRolesForThisFile = False
            Select Case GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.ADP, modEnums.enmPayrollFormat.WAGELINK, modEnums.enmPayrollFormat.MYOB,
                     modEnums.enmPayrollFormat.TABS, modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, modEnums.enmPayrollFormat.MICROPAY_MERIDIAN,
                     modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.WAGEEASY, modEnums.enmPayrollFormat.MYOB_CLOUD,
                     modEnums.enmPayrollFormat.SYBIZ, modEnums.enmPayrollFormat.ADP_PAYFORCE, modEnums.enmPayrollFormat.MYOB_TEXT_FILE,
                     modEnums.enmPayrollFormat.MYOB_EXO, modEnums.enmPayrollFormat.E_PAYDAY_CSV, modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS,
                     modEnums.enmPayrollFormat.XML, modEnums.enmPayrollFormat.XML_DEPARTMENTS, modEnums.enmPayrollFormat.PRECEDA,
                     modEnums.enmPayrollFormat.MICROSOFT_NAV, modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
                     modEnums.enmPayrollFormat.MICROPAY_DRALATOR, modEnums.enmPayrollFormat.E_PAYROLL_CSV, modEnums.enmPayrollFormat.PAY_FOCUS,
                     modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV, modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                    PayCanChangeJCRolesForThisFile = True
                Case modEnums.enmPayrollFormat.QUICKBOOKS, modEnums.enmPayrollFormat.RECKON_IIF_FILE, modEnums.enmPayrollFormat.RECKON_HOSTED,
                     modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    If Not GarviDex.CentralisedPayrollBureau OrElse GarviDex.ThisLocationIsPayrollBureau Then PayCanChangeJCRolesForThisFile = True
            End Select

            ParallelCanChangeJCRolesForThisFile = False
            If GarviDex.RunningParallelPayrolls Then
                Select Case GarviDex.ParallelPayrollFormat
                    Case modEnums.enmPayrollFormat.ADP, modEnums.enmPayrollFormat.WAGELINK, modEnums.enmPayrollFormat.MYOB,
                         modEnums.enmPayrollFormat.TABS, modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, modEnums.enmPayrollFormat.MICROPAY_MERIDIAN,
                         modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.WAGEEASY, modEnums.enmPayrollFormat.MYOB_CLOUD,
                         modEnums.enmPayrollFormat.SYBIZ, modEnums.enmPayrollFormat.ADP_PAYFORCE, modEnums.enmPayrollFormat.MYOB_TEXT_FILE,
                         modEnums.enmPayrollFormat.MYOB_EXO, modEnums.enmPayrollFormat.E_PAYDAY_CSV, modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS,
                         modEnums.enmPayrollFormat.XML, modEnums.enmPayrollFormat.XML_DEPARTMENTS, modEnums.enmPayrollFormat.PRECEDA,
                         modEnums.enmPayrollFormat.MICROSOFT_NAV, modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
                         modEnums.enmPayrollFormat.MICROPAY_DRALATOR, modEnums.enmPayrollFormat.E_PAYROLL_CSV, modEnums.enmPayrollFormat.PAY_FOCUS,
                         modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV, modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                        ParallelCanChangeJCRolesForThisFile = True
                    Case modEnums.enmPayrollFormat.QUICKBOOKS, modEnums.enmPayrollFormat.RECKON_IIF_FILE, modEnums.enmPayrollFormat.RECKON_HOSTED,
                         modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                        If Not GarviDex.CentralisedPayrollBureau OrElse GarviDex.ThisLocationIsPayrollBureau Then ParallelCanChangeJCRolesForThisFile = True
                End Select
            End If

            ' With Xero, column 1 becomes a combo of tracking-category names. If the categories
            ' can't be fetched, the sub returns at once, leaving column 2's type and visibility as
            ' they were.
            If PayCanChangeJCRolesForThisFile Then
                If UsingXero(False) Then
                    If GetTrackingCategoriesIfRequired(Me, False, GarviDex.PayrollFormat, GlobalSettings.MYOB, "", mTrackCats) Then
                        grdRoles.usrColumns(1).Type = uctGrid.enumType.COMBO
                        grdRoles.usrColumns(1).ComboList.Populate(CreateMainTrackCatList())
                    Else
                        Exit Sub
                    End If
                End If
            Else
                grdRoles.usrColumns(1).Visible = False
            End If

            ' A failed fetch for the parallel payroll leaves column 2 as a plain text column and
            ' still visible.
            If ParallelCanChangeJCRolesForThisFile Then
                If UsingXero(True) Then
                    If GetTrackingCategoriesIfRequired(Me, True, GarviDex.ParallelPayrollFormat, GlobalSettings.Parallel, "", mTrackCatsParallel) Then
                        grdRoles.usrColumns(2).Type = uctGrid.enumType.COMBO
                        grdRoles.usrColumns(2).ComboList.Populate(CreateParallelTrackCatList())
                    End If
                End If
            Else
                grdRoles.usrColumns(2).Visible = False
            End If

        Else
            grdRoles.usrColumns(1).Visible = False
            grdRoles.usrColumns(2).Visible = False
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SaveData()
        Me.Close()
    End Sub

    Public Sub SaveData()
        'loops thru the rows and gets any new Colours or Jobcodes and updates the Allowances
        Dim varAllowance As String
        Dim sGPS() As String
        Dim oAllowance As ObsaTo.Core.Allowance

        ' The allowance list is recreated empty, so only rows still in the grid are carried into
        ' it; roles removed with btnRoleDelete drop out here.
        If Not SiteSettings.CentralRoleControl Then
            _oldUserSettings.Allowances = New ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance)
        End If

        For intRow As Integer = 0 To grdRoles.usrRows.Count - 1 Step 1
            ' Column 0 holds the role name, which keys both the allowance and its colours.
            varAllowance = CStr(grdRoles(0, intRow).Value)

            ' Under central role control the allowance fields are left alone and only the colours
            ' are stored.
            If Not SiteSettings.CentralRoleControl Then
                oAllowance = _oldUserSettings.Allowances(varAllowance)
                oAllowance.Inactive = CBool(grdRoles(GridCol_Inactive, intRow).Value)
                oAllowance.JobCode = CStr(grdRoles(1, intRow).Value)
                oAllowance.ParallelJobCode = CStr(grdRoles(2, intRow).Value)
                oAllowance.NoFlowToEndOfDay = False

                If grdRoles.usrRows(intRow).Tag <> "" AndAlso grdRoles.usrRows(intRow).Tag.ToString.Contains(", ") Then
                    ' Splitting on the comma keeps the space that follows it: a Tag of "1.5, 2.5"
                    ' gives "1.5" and " 2.5".
                    sGPS = grdRoles.usrRows(intRow).Tag.ToString.Split(","c)
                    oAllowance.GPSx = sGPS(0)
                    oAllowance.GPSy = sGPS(1)
                End If

                oAllowance = Nothing
            End If

            ' Colours are saved by role name in every case, including under central role control.
            Colours.SetRoleColours(varAllowance, grdRoles(GridCol_TextColour, intRow).BackColour, grdRoles(GridCol_FillColour, intRow).BackColour)
        Next

        ' Cleared before closing, so frmRoles_FormClosingOptAllow doesn't ask again after OK.
        mOptAllowNeedsSaving = False

        ' During capture, a waiting overlay covers the form while the overridable site-settings
        ' hook and the user-settings write run. The Using block disposes the overlay even if one
        ' of them throws. Outside capture, the site settings are sent once the user settings are
        ' written.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                WriteSiteSettingsForNewLook()
                UserSettingsToAllowance()
            End Using
        Else
            UserSettingsToAllowance()
            modSportal.SendSiteSettings(Cloud.Session.modSession.Username, SiteSettings)
        End If

    End Sub

    ''' <summary>
    ''' Empty here; it only runs during capture, from SaveData.
    ''' </summary>
    Protected Overridable Sub WriteSiteSettingsForNewLook()
    End Sub

    Private Sub UserSettingsToAllowance()

        ' Without optional allowances, both lists are emptied before the write, so no optional
        ' allowances are saved.
        If Not GarviDex.Custom.UsesOptAllow Then
            SiteSettings.OptAllow = New List(Of clOptAllowance)
            UserSettings.OptAllow = New ObsaTo.Core.APIIDList(Of ObsaTo.Core.OptAllowance)
        End If

        'Convert the roster's colours into the API user settings.
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclColours(_oldUserSettings, Colours)
        ' The write is followed at once by a read, so both settings objects and the shared
        ' UserSettings reflect what was stored.
        Call WriteUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, _userSettings, _oldUserSettings, True, False)
        Call ReadUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, _userSettings, _oldUserSettings, True, False)
        UserSettings = _userSettings

        ' The site's optional allowances are rebuilt from the settings just read back.
        If GarviDex.Custom.UsesOptAllow Then
            SiteSettings.OptAllow = AllowanceHelpers.AllowanceUtils.ToRecordList(_userSettings.OptAllow)
        Else
            SiteSettings.OptAllow = New List(Of clOptAllowance)
        End If

        RoleChanged = False

    End Sub

    Private Sub btnRoleCreate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRoleCreate.Click
        Dim abc As Integer
        Dim NewRole As frmCreateRole
        ' During capture the new-look dialog is used. Both dialogs get the grid, the
        ' tracking-category names and the two job-code permissions worked out in SetColumns.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            NewRole = New frmNewLookCreateRole(grdRoles, True, CreateMainTrackCatList(), CreateParallelTrackCatList(), PayCanChangeJCRolesForThisFile, ParallelCanChangeJCRolesForThisFile)
        Else
            NewRole = New frmCreateRole(grdRoles, True, CreateMainTrackCatList(), CreateParallelTrackCatList(), PayCanChangeJCRolesForThisFile, ParallelCanChangeJCRolesForThisFile)
        End If

        NewRole.ShowDialog(Me)

        If Not NewRole.Cancelled Then
            'Load the new Role
            grdRoles.usrRows.Add(Nothing, NewRole.RoleName, NewRole.MYOBJob, NewRole.ParallelMYOBJob, "", "", "Colours", False)
            abc = grdRoles.usrRows.Count - 1
            'Assign the new Role its Colours 
            grdRoles(GridCol_TextColour, abc).ForeColour = NewRole.ForeColour
            grdRoles(GridCol_TextColour, abc).BackColour = NewRole.ForeColour
            grdRoles(GridCol_FillColour, abc).ForeColour = NewRole.BackColour
            grdRoles(GridCol_FillColour, abc).BackColour = NewRole.BackColour
            grdRoles(5, abc).ForeColour = NewRole.ForeColour
            grdRoles(5, abc).BackColour = NewRole.BackColour
            RoleChanged = True
        End If

    End Sub

    Private Function CreateMainTrackCatList() As List(Of String)
        CreateMainTrackCatList = New List(Of String)
        For intCat As Integer = 0 To Me.mTrackCats.Count - 1
            CreateMainTrackCatList.Add(Me.mTrackCats(intCat).Name)
        Next
    End Function

    Private Function CreateParallelTrackCatList() As List(Of String)
        CreateParallelTrackCatList = New List(Of String)
        For intCat As Integer = 0 To Me.mTrackCatsParallel.Count - 1
            CreateParallelTrackCatList.Add(Me.mTrackCatsParallel(intCat).Name)
        Next
    End Function

    Private Sub btnRoleDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRoleDelete.Click
        Dim varAllowance As String

        ' An index of -1 means no row is selected, so only an information message is shown.
        If grdRoles.usrCurrentRowIndex = -1 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "This Deletes the Role and removes all employees from the role" & vbCrLf & ", click ""Cancel"" if you do not wish to proceed", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        varAllowance = CStr(grdRoles(0, grdRoles.usrCurrentRowIndex).Value)
        ' The Cancel button is the default, so pressing Enter keeps the role.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "If you click ""OK"" any employees assigned this role will be reasigined to the ""No Allowance"" Role and the Role will be deleted" & varAllowance & "Click ""Cancel"" to go back and edit Employees using this Role" & vbCrLf, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        'Remove the Role from the grid
        grdRoles.usrRows(grdRoles.usrCurrentRowIndex).Remove()
        RoleChanged = True
    End Sub

    Private Sub frmRoles_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' OK calls SaveData, which clears RoleChanged, so this prompt only appears after Cancel or
        ' closing the window. Answering No saves.
        If RoleChanged Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You have added/Deleted the New Roles or have Exited without Saving" + vbCrLf + "Are you sure you do not want to Save" + vbCrLf + "No Changes will will Be saved", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) = System.Windows.Forms.DialogResult.No Then
                SaveData()
            End If
        End If

    End Sub

    Private Sub grdRoles_usrCellValueChanged(ByVal intRow As Integer, ByVal intCOl As Integer, ByVal OldValue As String, ByVal newValue As String, ByRef cancel As Boolean) Handles grdRoles.usrCellValueChanged
        'if a cell value is changed them set RoleChanged to True.
        RoleChanged = True
    End Sub

    Private Sub grdRoles_usrButtonClicked(ByVal intCol As Integer, ByVal intRow As Integer) Handles grdRoles.usrButtonClicked
        Select Case intCol
            ' Only the two colour columns open the picker. Whatever the result, the clicked cell
            ' is deselected afterwards.
            Case GridCol_TextColour, GridCol_FillColour
                'if the Grid Column is part of the colours then fire the colours picker.
                clrPick.Color = grdRoles(intCol, intRow).BackColour
                clrPick.FullOpen = True
                ' Cancelling the picker leaves the colours and RoleChanged unchanged.
                If clrPick.ShowDialog = Windows.Forms.DialogResult.OK Then
                    grdRoles(intCol, intRow).ForeColour = clrPick.Color
                    grdRoles(intCol, intRow).BackColour = clrPick.Color

                    'set the Colours column to the Colours selected.
                    grdRoles(5, intRow).ForeColour = grdRoles(GridCol_TextColour, intRow).BackColour
                    grdRoles(5, intRow).BackColour = grdRoles(GridCol_FillColour, intRow).BackColour
                    RoleChanged = True
                End If
                grdRoles(intCol, intRow).Selected = False
        End Select
    End Sub

    Private Sub btnoptAllow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnoptAllow.Click
        Dim frmOptAllowSettings As New frmOptAllowSettings(_oldUserSettings.OptAllow)

        ' Removing the handler first ensures OptAllowNeedsSaving is subscribed only once.
        RemoveHandler frmOptAllowSettings.NeedsSaving, AddressOf OptAllowNeedsSaving
        AddHandler frmOptAllowSettings.NeedsSaving, AddressOf OptAllowNeedsSaving

        ' Only OK replaces the optional allowances. The NeedsSaving event can set the flag even
        ' when the dialog is cancelled.
        If frmOptAllowSettings.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            _oldUserSettings.OptAllow = frmOptAllowSettings.retOptAllowances
        End If
    End Sub

    Public Sub OptAllowNeedsSaving()
        'This sets if the Optional Allowances on the Form needs saving
        mOptAllowNeedsSaving = True
    End Sub

    Private Sub frmRoles_FormClosingOptAllow(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Yes clears the flag before closing again, so the repeated closing event doesn't ask a
        ' second time. No cancels the close.
        If mOptAllowNeedsSaving Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You have added/edited Roles in your " + "Optional Allowance Settings" + " but have closed without Saving, Are you sure you dont want to click OK if you do so your Roles will be saved", MsgBoxStyle.YesNo, Nothing) = System.Windows.Forms.DialogResult.Yes Then
                mOptAllowNeedsSaving = False
                Me.Close()
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub chkShowInactive_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowInactive.CheckedChanged
        Dim bInactive As Boolean

        ' A row is shown when it is active or when the box is ticked. An inactive row with the box
        ' unticked is hidden.
        For intRow As Integer = 0 To grdRoles.usrRows.Count - 1
            bInactive = CBool(grdRoles(GridCol_Inactive, intRow).Value)
            grdRoles.usrRows(intRow).Visible = Not bInactive OrElse chkShowInactive.Checked
        Next
    End Sub

    Private Sub grdRoles_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdRoles.KeyPress

        ' Allows letters, digits, space, [ ] ( ) - # and backspace (ControlChars.Back). Every other key is
        ' blanked to ControlChars.NullChar and beeps. This applies to typing in any grid cell.
        Select Case e.KeyChar
            Case "a"c To "z"c

            Case "A"c To "Z"c

            Case "0"c To "9"c

            Case " "c, "["c, "]"c, "("c, ")"c, "-"c, "#"c, ControlChars.Back

            Case Else
                'Suppress any other key and beep
                e.KeyChar = ControlChars.NullChar
                e.Handled = True
                Beep()
        End Select

    End Sub


End Class
End Namespace
