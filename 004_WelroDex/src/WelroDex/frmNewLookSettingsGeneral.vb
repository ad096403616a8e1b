' Loads a user's general roster, wage and clocking settings into this form's controls, and reads
' or writes the mobile-app clock-time preferences held in the portal's UserSettings table. On
' load, user settings are read first, then location options and site settings, and each control's
' checked state, value and visibility is set from them behind a waiting overlay.
' MobileAppClocktimesSettings serves both directions: False queries the current user's row, True
' writes the two checkboxes back. The shared helpers wrap string-table lookup, email validation,
' engineer checks, portal queries and Y/N conversion.
Option Explicit On
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class frmNewLookSettingsGeneral
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised to True for the whole of OnFormLoad and lowered at its end, so control changes made
    ''' while loading sit inside that window.
    ''' </summary>
    Private _hasChanges As Boolean = False

    Public Sub New(ByVal frmMain As Form)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        nckLegacyLook.Visible = LoggedInAsSystemEngineer() OrElse Access.LoggedInAsSystemEngineer()
        ' CType throws InvalidCastException unless the passed form is a frmNewLookMain.
        Me._mainForm = CType(frmMain, frmNewLookMain)

    End Sub

    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _hasChanges = True
        Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            ' True only when both flags are True; for example, a centralised bureau viewed from a
            ' non-bureau location gives False.
            Dim UseCentralisedDB As Boolean = If(GarviDex.CentralisedPayrollBureau, GarviDex.ThisLocationIsPayrollBureau, False)
            ' If user settings cannot be read, the form closes and none of the controls below are
            ' filled.
            If Not ReadUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, _previousUserSettings, _currentUserSettings, True, UseCentralisedDB) Then
                Me.Close()
                Exit Sub
            End If
            'Load UI from settings
            ReadLocOpts(Me, , )
            _aaaModeEnabled = LocOpts.Roster.AAAMode
            ntbReplyTo.Text = LocOpts.MyEmailAddress
            nckShowSurnamesFirst.Checked = Not LocOpts.ShowSurnameLast
            ' NumericUpDown.Value throws when the number lies outside the control's Minimum and
            ' Maximum, and CDec can fail on the stored value; either way the control falls back to
            ' 30 minutes.
            Try
                nudMinSplitLength.Value = CDec(LocOpts.MinShiftMinutes)
            Catch ex As Exception
                nudMinSplitLength.Value = 30
            End Try
            ' Hidden only when cost centres are used and sales are forced by cost centre; its
            ' checked state is still loaded below.
            If GarviDex.UseCostCentres AndAlso GarviDex.ForceSalesByCostCentre Then nckTrackWagePcnt.Visible = False
            nckTrackWagePcnt.Checked = SiteSettings.ShowSales
            nraSales.Checked = SiteSettings.UseSales
            nraGP.Checked = Not SiteSettings.UseSales
            nckHighlightWagePcnt.Checked = SiteSettings.HighlightAboveWageTolerance
            nudWagePcnt.Value = CDec(SiteSettings.WagePercentTolerance)
            ' Without departments, the by-department option is cleared and hidden so it cannot be
            ' set.
            If Depts.Use Then
                nckWagePcntByDept.Checked = SiteSettings.SiteLevelSalesByDepartment
            Else
                nckWagePcntByDept.Checked = False
                nckWagePcntByDept.Visible = False
            End If
            With SiteSettings
                nckDisplayClockNotes.Checked = .EnableClockNotes
                nudClockNotesSecs.Value = CDec(.SecondsForClockNotes)
                nckLateMessage.Visible = GarviDex.LateClockMessage
                nckLateMessage.Checked = .TCP.ShowWhenLate
                nudLateMessage.Value = CDec(.TCP.LateMinutes)
                nlchkEnableMobileProximityCheck.Visible = GarviDex.EnableMobileApp
                nlchkEnableMobileProximityCheck.Checked = .EnableMobileClockProximityCheck
                nlchkMobileClockingByDefault.Visible = GarviDex.EnableMobileApp
                nlchkMobileClockingByDefault.Checked = .EnableMobileClockingByDefault
            End With
            nckEnableSearching.Checked = GlobalSettings.Roster.EnableSearchingContextMenu
            nckEnterTimesManually.Checked = GlobalSettings.Roster.EnableManualTime
            nckDepartments.Visible = (GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE)
            nckDepartments.Checked = Depts.Use
            nckQualifications.Checked = GlobalSettings.Roster.UseQualifications
            With LocOpts.Roster
                nlRBResize.Checked = .NLRosterTabsOverride
                ' Takes the font family from nlRBFontPlus and the size from the saved roster
                ' options, always in bold.
                nlRB.Font = New Font(nlRBFontPlus.Font.FontFamily, .NlRosterTabFontSize, FontStyle.Bold)
                nlRB.Width = .NLRosterTabWidth
            End With
            nlbtnUpdateSportal.Visible = String.IsNullOrEmpty(Cloud.Session.modSession.Username) OrElse GarviDex.EnableMobileApp
            nckEnableOnboarding.Visible = Not GarviDex.ThisLocationIsPayrollBureau
            nckEnableOnboarding.Checked = SiteSettings.StaffOnboardingEnabled
            nbtPortalSetup.Visible = False
            ' False makes this a read that fills the clock-time checkboxes.
            MobileAppClocktimesSettings(False)
        End Using
        _hasChanges = False
    End Sub

    Public Sub MobileAppClocktimesSettings(Update As Boolean)
        Dim util As New Utils
        If Update Then
            ' With the mobile app enabled, ShowClockTimes is written as Y whatever the checkbox
            ' says; Exit Sub then skips the read below.
            modSportal.Run_SportalSqlCmd(StringTable.StringTable.GetMessageText(927006) & CStr(ResolveFromIndex(927124)) &
                                         util.Squote(modSportal_SharedClasses.BoolToYN(If(GarviDex.EnableMobileApp, True, Me.nchkShowClocktimes.Checked))) &
                                         StringTable.StringTable.GetMessageText(927186) & util.Squote(YNBool(Me.nchkShowPaidTimes.Checked)) &
                                         CStr(ResolveFromIndex(927240)) &
                                         CStr(ResolveFromIndex(89064)) & util.Squote(Cloud.Session.modSession.Username))
            Exit Sub
        End If
        Dim qcols As DataTable = Run_SportalSql("SELECT ShowClockTimes,ShowPaidTimes,DisableClocktimes" &
                                                     " From UserSettings Where UserName=" & util.Squote(Cloud.Session.Username))

        ' Exactly one row is required; a Nothing result, no row or several rows all hide the
        ' mobile-app panel.
        If qcols IsNot Nothing AndAlso qcols.Rows.Count = 1 Then
            ' The mobile app forces this box on and locks it, matching what the update branch
            ' writes.
            Me.nchkShowClocktimes.Checked = If(CBool(qcols.Rows(0)("ShowClockTimes")), True, GarviDex.EnableMobileApp)
            Me.nchkShowClocktimes.Enabled = Not GarviDex.EnableMobileApp
            Me.nchkShowPaidTimes.Checked = CBool(qcols.Rows(0)("ShowPaidTimes"))
        Else
            'Not using mobile app.
            Me.pnlPureAPIOnly.Visible = False
        End If
    End Sub

    Private Sub OnRefreshRequested(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the string-table text for the given id, typed as Object for callers that apply CStr.
    ''' </summary>
    Friend Shared Function ResolveFromIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' CStr converts the Object argument before validation; blankIsValid decides whether an empty
    ''' address passes.
    ''' </summary>
    Friend Shared Function IsValidEmail(ByVal email As Object, ByVal blankIsValid As Boolean) As Boolean
        Return Utils.ValidEmail(CStr(email), blankIsValid)
    End Function

    Friend Shared Function LoggedInAsSystemEngineer() As Boolean
        Return _comodFiles.Access.LoggedInAsSystemEngineer()
    End Function

    ''' <summary>
    ''' Runs the query text against the portal and returns its table.
    ''' </summary>
    Friend Shared Function Run_SportalSql(ByVal sql As Object) As DataTable
        Return modSportal.Get_SportalTable(CStr(sql))
    End Function

    ''' <summary>
    ''' Converts a Boolean to the Y/N text that the portal stores.
    ''' </summary>
    Friend Shared Function YNBool(ByVal value As Boolean) As String
        Return modSportal_SharedClasses.BoolToYN(value)
    End Function
End Class
End Namespace
