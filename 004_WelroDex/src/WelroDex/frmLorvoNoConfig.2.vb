' Fills a configuration form for one organisation from a clLorvoNoConfig read for it: credentials,
' shift options and break settings go into their controls, then the sites are loaded. SiteCode and
' OrgName give the session user name and the organisation picked in the combo, which LoadSSConfig
' uses as its lookup key. The SiteLevel flag passed to the constructor is kept and later decides
' whether three tab pages are removed.
Imports WelroDex.LorvoNo.BridaToClasses
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the signed-in session's user name, not a value kept on this form.
    ''' </summary>
    Public ReadOnly Property SiteCode As String
        Get
            Return WelroDex.Cloud.Session.modSession.Username
        End Get
    End Property

    ''' <summary>
    ''' The getter yields Nothing when no item is selected, since CType of Nothing to String gives
    ''' Nothing.
    ''' </summary>
    Property OrgName As String
        Get
            Return CType(Me.cmbOrgName.SelectedItem, String)
        End Get
        Set(ByVal value As String)
            Me.cmbOrgName.SelectedItem = value
        End Set
    End Property


    ''' <summary>
    ''' Built per form instance from 35 resource lookups that mix GetResourceString and
    ''' StringTable.GetMessageText; entry order follows the ids as written.
    ''' </summary>
    Public SScodeMap As List(Of String) = New String() {CStr(GetResourceString(650182)), StringResources2.StringTable.GetMessageText(650214), CStr(GetResourceString(650246)),
                                CStr(GetResourceString(650278)), CStr(GetResourceString(650310)), CStr(GetResourceString(650342)),
                                StringResources2.StringTable.GetMessageText(650374), CStr(GetResourceString(650406)), CStr(GetResourceString(650438)),
                                StringResources2.StringTable.GetMessageText(650470), CStr(GetResourceString(650502)), CStr(GetResourceString(650534)),
                                CStr(GetResourceString(650566)), CStr(GetResourceString(650598)), CStr(GetResourceString(650630)),
                                CStr(GetResourceString(650662)), CStr(GetResourceString(650694)), CStr(GetResourceString(650726)),
                                CStr(GetResourceString(650758)), CStr(GetResourceString(650790)), CStr(GetResourceString(650822)),
                                CStr(GetResourceString(650854)), StringResources2.StringTable.GetMessageText(650886), StringResources2.StringTable.GetMessageText(650918),
                                StringResources2.StringTable.GetMessageText(650950), CStr(GetResourceString(650982)), StringResources2.StringTable.GetMessageText(651014),
                                CStr(GetResourceString(651046)), StringResources2.StringTable.GetMessageText(651078), CStr(GetResourceString(651110)),
                                CStr(GetResourceString(651142)), StringResources2.StringTable.GetMessageText(651174), StringResources2.StringTable.GetMessageText(651206),
                                StringResources2.StringTable.GetMessageText(651238), CStr(GetResourceString(651270))}.ToList


    Private _hiddenDomeRows As List(Of Row) = New List(Of Row)
    Private _staffMappingRows As List(Of Row) = New List(Of Row)
    Private _pendingMatchRows As List(Of Row) = New List(Of Row)
    Private _breakRows As List(Of Row) = New List(Of Row)
    Private AUtils As Utils = New Utils()
    ''' <summary>
    ''' Holds the SiteLevel constructor argument; when True, LoadSSConfig removes the credentials,
    ''' site-choice and breaks tabs.
    ''' </summary>
    Private _isLoading As Boolean = False
    Private _hiddenTabs As List(Of TabPage) = New TabPage() {tpDomeCredentials, tpSiteMapping, tpShiftHandling, tpBreaks}.ToList

    Public Sub New(ByVal SiteLevel As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _isLoading = SiteLevel
    End Sub


    Public Sub LoadSSConfig()
        ' Pins the first organisation and locks the combo, so the OrgName passed to ReadConfig is
        ' always item 0; an empty combo makes this assignment throw.
        Me.cmbOrgName.SelectedIndex = 0
        Me.cmbOrgName.Enabled = False

        ' A new config object on each call, so a failed read leaves its defaults, not a previous
        ' load's values, to drive the checkboxes below.
        mSilkConfig = New clLorvoNoConfig

        If mSilkConfig.ReadConfig(OrgName) Then
            Me.txtDomeCompanyID.Text = mSilkConfig.DomeCredentials.CompanyId
            Me.txtDomeUserId.Text = mSilkConfig.DomeCredentials.UserId
            Me.txtDomePassword.Text = mSilkConfig.DomeCredentials.Password
            Me.chkCreateShiftForUnknownStaffasUnassignedShift.Checked = mSilkConfig.CreateShiftForUnknownStaff
            Me.chkIgnoreopsWithBlankNames.Checked = mSilkConfig.IgnoreBlankSSOperators
            chkKeepExistingShiftsforNonSimpleSalonOperators.Checked = mSilkConfig.PreserveBridaToShiftsForUnknownOPS
            Me.nckInsertBreaks.Checked(False) = mSilkConfig.AutoBreak.IsSet
            ' NumericUpDown.Value throws when the stored value is outside Minimum..Maximum; the
            ' catch then shows Minimum, so a value above Maximum also ends up at Minimum.
            Try
                Me.nudBreakMins.Value = mSilkConfig.AutoBreak.Mins
            Catch ex As Exception
                Me.nudBreakMins.Value = nudBreakMins.Minimum
            End Try
            Try
                Me.nudBreakLonger.Value = mSilkConfig.AutoBreak.AfterMins
            Catch ex As Exception
                Me.nudBreakLonger.Value = nudBreakLonger.Minimum
            End Try

            Me.LoadBridaToSites()
        Else
            ' On a failed read only the credential boxes are cleared; the break controls keep
            ' whatever they held.
            Me.txtDomeCompanyID.Text = ""
            Me.txtDomeUserId.Text = ""
            Me.txtDomePassword.Text = ""
            Me.chkCreateShiftForUnknownStaffasUnassignedShift.Checked = mSilkConfig.CreateShiftForUnknownStaff
            Me.chkIgnoreopsWithBlankNames.Checked = mSilkConfig.IgnoreBlankSSOperators
            chkKeepExistingShiftsforNonSimpleSalonOperators.Checked = mSilkConfig.PreserveBridaToShiftsForUnknownOPS

            ' Sites are loaded on both paths, whether or not the config was read.
            Me.LoadBridaToSites()
        End If

        ' Tabs are removed only after loading, so the hidden controls are still filled.
        If _isLoading Then
            tcMain.TabPages.Remove(tpDomeCredentials)
            tcMain.TabPages.Remove(tpSiteChoice)
            tcMain.TabPages.Remove(tpBreaks)
        End If
    End Sub


End Class
End Namespace
