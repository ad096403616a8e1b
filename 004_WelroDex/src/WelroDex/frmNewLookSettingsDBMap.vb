' Re-skins an inherited mapping form by swapping its standard controls for new-look equivalents in
' both constructors. The short constructor only stores its options and sets
' OnlyShowAccrualMapping, so Load later trims the form to the accruals grid, reads the batch's pay
' groups and may turn on accrual mapping. The long constructor instead hands every connection
' option to Initialise while a waiting overlay covers the form. A TextChanged handler keeps the
' custom title bar in step with the form's Text.
Namespace WelroDex
Partial Public Class frmNewLookSettingsDBMap

    Public Sub New(ByVal Batch As String, ByVal SiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings)
        MyBase.New()

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'Swap the base form's controls for the new look controls
        AppSettings.ControlHelpers.ReplaceControl(Me.cboPayGroup, Me.ncoPayGroup)
        ' The old grids' settings are copied to the new grids rather than swapped like the other
        ' controls.
        AppSettings.ControlHelpers.CopyUctGridSettings(Me.grdMain, Me.ngrMain, True)
        AppSettings.ControlHelpers.CopyUctGridSettings(Me.grdAccruals, Me.ngrAccruals, True)
        AppSettings.ControlHelpers.ReplaceControl(Me.lblDefaultTrack, Me.nlbDefaultTrack)
        AppSettings.ControlHelpers.ReplaceControl(Me.cboDefaultTrack, Me.ncoDefaultTrack)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnShowPayDetails, Me.nbtShowPayDetails)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnEmployeeMappings, Me.nbtnEmployeeMappings)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnOK, Me.nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnCancel, Me.nbtCancel)

        ' Cleared here; the TextChanged handler copies the form's Text into it whenever Text
        ' changes.
        NewTitleBar1.Text = ""

        ' Of the two constructors, only this one sets the flag, so the Load branch below runs for
        ' forms built this way.
        OnlyShowAccrualMapping = True

        'Populate local variables from passed options
        Me.msBatch = Batch
        ' No Initialise call happens on this path; these fields are what Load and the rest of the
        ' form rely on, msBatch included.
        Me.msSiteName = SiteName
        Me.mRunningParallel = RunningParallel
        Me.mPayrollFormat = PayrollFormat
        Me.mMappings = Mappings

    End Sub

    Public Sub New(ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings, ByVal Batch As String, ByVal SiteName As String, ByVal UsePremier As Boolean, ByVal UseEnterprise As Boolean, ByVal PremierConnectType As String, ByVal Driver As String, ByVal UserID As String, ByVal Password As String, ByVal CompanyFile As String, ByVal XeroManualAuth As Boolean, ByVal MyMYOBUsername As String, ByVal MyMYOBPassword As String, ByVal UseMYOBCloud As Boolean, ByVal RemoteIPAddress As String)
        MyBase.New()

        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'Swap the base form's controls for the new look controls
        AppSettings.ControlHelpers.ReplaceControl(Me.cboPayGroup, Me.ncoPayGroup)
        AppSettings.ControlHelpers.CopyUctGridSettings(Me.grdMain, Me.ngrMain, True)
        AppSettings.ControlHelpers.CopyUctGridSettings(Me.grdAccruals, Me.ngrAccruals, True)
        AppSettings.ControlHelpers.ReplaceControl(Me.lblDefaultTrack, Me.nlbDefaultTrack)
        AppSettings.ControlHelpers.ReplaceControl(Me.cboDefaultTrack, Me.ncoDefaultTrack)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnShowPayDetails, Me.nbtShowPayDetails)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnEmployeeMappings, Me.nbtnEmployeeMappings)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnOK, Me.nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnCancel, Me.nbtCancel)

        NewTitleBar1.Text = ""

        ' The Using block disposes the overlay when Initialise returns or throws, so it never
        ' outlasts the call.
        Using objWaiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            Initialise(RunningParallel, PayrollFormat, Mappings, Batch, SiteName, UsePremier, UseEnterprise, PremierConnectType, Driver, UserID, Password, CompanyFile, XeroManualAuth, MyMYOBUsername, MyMYOBPassword, UseMYOBCloud, RemoteIPAddress)
        End Using

    End Sub

    Private Sub frmNewLookSettingsDBMap_TextChanged(sender As Object, e As EventArgs) Handles MyBase.TextChanged
        ' Text set after construction, including by Initialise, still reaches the title bar
        ' through this handler.
        NewTitleBar1.Text = Me.Text
    End Sub

    Private Sub frmNewLookSettingsDBMap_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Me.OnlyShowAccrualMapping Then
            Me.NewLabel1.Visible = False

            ' The 451 by 525 size is applied only in accrual-only mode, where the main grid and
            ' pay group controls are hidden.
            Me.Width = 451
            Me.Height = 525

            Me.grdMain.Visible = False

            Me.btnEmployeeMappings.Visible = (Cloud.Session.modSession.Username = "" OrElse Cloud.Session.modSession.Username = "")

            Me.grdAccruals.Visible = True

            Me.cboPayGroup.Visible = False
            Me.lblDefaultTrack.Visible = False

            ' Runs before the Groups check below, on the batch stored by the constructor.
            _comodSerialise.CentralisedReadPayGroups(Me.msBatch)

            ' The flag is only ever set to True here, so a value already True stays True when the
            ' group does not use accruals.
            If _comodFiles.Groups.At(mtDate).UsesAccruals() Then
                mbMapAccruals = True
            End If

        End If
    End Sub

End Class
End Namespace
