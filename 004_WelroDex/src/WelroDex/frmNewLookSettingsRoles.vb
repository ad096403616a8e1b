' Specialises the roles settings form. The constructor copies the grid settings and swaps each
' classic control for its new-look counterpart. It then shows the import button only for certain
' payroll formats, falling back to the parallel payroll format when the main one does not qualify.
' On show, site settings fill the two role-at-clock-on checkboxes before the base form's show step
' runs. Saving writes those checkboxes to the user and site settings and sends the site settings
' on. Importing works on cloned settings, switched to the parallel format when the constructor
' chose it, and then re-runs the show step.
Imports WelroDex.ParallelUtilsv2_0

Namespace WelroDex
Public Class frmNewLookSettingsRoles
    Inherits frmRoles

    ''' <summary>
    ''' Set only when the parallel payroll format is one of the import formats; the import handler
    ''' then swaps in the parallel format and settings.
    ''' </summary>
    Private mblnImportParallel As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.ngrRoles.OverRideNewLookColors = True

        AppSettings.ControlHelpers.CopyUctGridSettings(Me.grdRoles, Me.ngrRoles, True)
        AppSettings.ControlHelpers.ReplaceControl(Me.chkShowInactive, Me.nchkShowInactive)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnRoleDelete, Me.nbtDelete)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnRoleCreate, Me.nbtCreate)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnCancel, Me.nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnOK, Me.nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnoptAllow, Me.nbtOptAllow)

        Select Case GarviDex.PayrollFormat
            Case modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE,
                 modEnums.enmPayrollFormat.XERO_API,
                 modEnums.enmPayrollFormat.QUICKBOOKS,
                 modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE,
                 modEnums.enmPayrollFormat.RECKON_HOSTED,
                 modEnums.enmPayrollFormat.MYOB_ADVANCED_API,
                 modEnums.enmPayrollFormat.VIEWPOINT
                ' For these formats visibility follows the MYOB ByRole setting; other formats
                ' leave Visible unchanged.
                nlbtImport.Visible = GlobalSettings.MYOB.ByRole
        End Select

        'Are they running parallel payrolls??
        If GarviDex.RunningParallelPayrolls = True AndAlso nlbtImport.Visible = False Then
            ' Reached only when the main format did not already make the button visible, so the
            ' main format takes precedence over the parallel one.
            Select Case GarviDex.ParallelPayrollFormat
                Case modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE,
                     modEnums.enmPayrollFormat.XERO_API,
                     modEnums.enmPayrollFormat.QUICKBOOKS,
                     modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE,
                     modEnums.enmPayrollFormat.RECKON_HOSTED,
                     modEnums.enmPayrollFormat.MYOB_ADVANCED_API,
                     modEnums.enmPayrollFormat.VIEWPOINT
                    nlbtImport.Visible = GlobalSettings.MYOB.ByRole
                    mblnImportParallel = True
            End Select
        End If

    End Sub

    Protected Overrides Sub CallShown()
        ' Disposed in Finally, so the overlay goes away whether settings load, the form closes or
        ' an exception is raised.
        Dim clst As New AppSettings.ControlHelpers.WaitingOverlay(Me)

        Try
            If ReadSiteSettings(Me, True, False, True) = True Then
                Me.nckPromptRoleAtClockOn.Checked = SiteSettings.PromptForRoleAtClockon
                ' The mandatory option only matters while prompting is on, so its enabled state
                ' tracks the prompt checkbox.
                Me.nchkRoleSelectionRequired.Enabled = Me.nckPromptRoleAtClockOn.Checked
                Me.nchkRoleSelectionRequired.Checked = SiteSettings.ClockRoleDeptMandatory

                ' The base show step runs only after site settings were read successfully.
                MyBase.CallShown()

            Else

                ' If site settings cannot be read, the form closes without loading.
                Me.Close()
            End If

        Finally
            If clst IsNot Nothing Then clst.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Write settings to database
    ''' </summary>
    Protected Overrides Sub WriteSiteSettingsForNewLook()
        With _userSettings
            .ClockReqRoleDept = Me.nchkRoleSelectionRequired.Checked
            .PromptRoleAtClockon = Me.nckPromptRoleAtClockOn.Checked
        End With

        SiteSettings.PromptForRoleAtClockon = Me.nckPromptRoleAtClockOn.Checked
        ' The mandatory flag is saved only while it is enabled, that is while prompting is on;
        ' otherwise the previous site value is kept.
        If Me.nchkRoleSelectionRequired.Enabled Then SiteSettings.ClockRoleDeptMandatory = Me.nchkRoleSelectionRequired.Checked

        ' The updated site settings are sent under the current session username.
        modSportal.SendSiteSettings(Cloud.Session.modSession.Username, SiteSettings)

    End Sub


    ''' <summary>
    '''prompt user for role at clock on checkbox change action
    ''' </summary>
    ''' <remarks>carries out the following actions
    ''' whether to prompt the user for role at clock on</remarks>
    Private Sub nckPromptRoleAtClockOn_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles nckPromptRoleAtClockOn.CheckedChanged

        If nckPromptRoleAtClockOn.Checked = True Then

            ' Prompting for both role and department is refused unless the custom setting allows
            ' both.
            If SiteSettings.PromptForDeptAtClockon = True Then
                If GarviDex.Custom.AllowDeptandRoleClockon = False Then
                    ' Yes turns department prompting off so the role prompt can stay ticked.
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You cannot chose to prompt for role and department", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes Then
                        SiteSettings.PromptForDeptAtClockon = False
                    Else
                        ' Unticking re-raises this handler with Checked False, which skips these
                        ' checks and disables the mandatory option.
                        nckPromptRoleAtClockOn.Checked = False
                    End If
                End If
            End If
        End If

        nchkRoleSelectionRequired.Enabled = nckPromptRoleAtClockOn.Checked

    End Sub


    ''' <summary>
    ''' Import group button click event
    ''' </summary>
    ''' <remarks>carries out the following actions
    ''' Reads the Global settings and opens the import of the Role names from the payroll</remarks>
    Private Sub nlbtImport_Click(sender As Object, e As EventArgs) Handles nlbtImport.Click

        ' Cloned so the payroll format can be switched for the import without changing the shared
        ' GarviDex settings.
        Dim objGarviDexSettings As clGarviDexSettings = Clone(Of clGarviDexSettings)(GarviDex)

        ' Global settings are reloaded first so the clone below and the parallel conversion see
        ' current values.
        ReadGlobalSettings(Me, False, True, True, False)

        Dim _MainSettings As clGlobalSettings = Clone(Of clGlobalSettings)(GlobalSettings)

        If mblnImportParallel = True Then
            ' PayrollFormat is overwritten on the clone, not on GarviDex itself.
            objGarviDexSettings.PayrollFormat = objGarviDexSettings.ParallelPayrollFormat
            ' A parallel import uses settings converted from the global settings in place of the
            ' plain clone.
            _MainSettings = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(GlobalSettings)
        End If

        Using frmImport As New frmNewLookImportDepartmentsAndRoles(False, mblnImportParallel, objGarviDexSettings, _MainSettings.MYOB)
            ' A cancelled or failed import leaves the form as it is.
            If frmImport.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        End Using

        ' After a successful import, the show step runs again, rereading site settings and
        ' re-running the base form's show step.
        CallShown()

    End Sub

End Class
End Namespace
