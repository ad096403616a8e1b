' Saves and prepares this form's LorvoNo configuration. SaveInfo copies site company IDs from the
' grid, roster role mappings from the panel's mapping controls, and the credential, shift and
' break options into mSilkConfig, then writes it for OrgName. LoadBridaToSites reads the config
' only when none is loaded yet, then initialises it from a de-duplicated list of site names. The
' remaining handlers filter grid rows by blank company ID and run the staff-grid reload or
' auto-match behind a waiting overlay.
Imports C1.Win.C1FlexGrid

Imports WelroDex.Cloud
Imports WelroDex.LorvoNo
Imports WelroDex.LorvoNo.BridaToClasses


Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits Form


    Public Sub SaveInfo()

        ' If nothing has loaded the config yet, an empty one is created here without reading the
        ' stored config, so the write below replaces it.
        If mSilkConfig Is Nothing Then
            mSilkConfig = New clLorvoNoConfig
        End If

        'Copy the site mappings to the silk config
        For r As Integer = 1 To Me.grdSiteMappings.Rows.Count - 1

            ' The loop starts at 1 to skip the header row, and node (group) rows hold no site
            ' mapping.
            If Me.grdSiteMappings.Rows(r).IsNode Then
                Continue For
            End If

            Dim silkSiteCompanyID As String = Me.grdSiteMappings(r, BridaToClasses.SiteDTNames.CompanyId).ToString

            Dim wlSiteCode As String = CStr(Me.grdSiteMappings(r, BridaToClasses.SiteDTNames.SiteCode))

            With mSilkConfig
                ' Only site codes already in SiteMappings are updated; grid rows for other codes
                ' are ignored and no new entry is created.
                If .SiteMappings(wlSiteCode) IsNot Nothing Then
                    .SiteMappings(wlSiteCode).SiteCompanyID = silkSiteCompanyID
                End If
            End With
        Next

        ' The role mappings are rebuilt only when the panel holds controls; otherwise the existing
        ' RosterRoleMappings are kept.
        If Me.fpRosterTypes.Controls.Count > 0 Then

            Dim roles As New clSimpleSalonRosterRoleMappings

            For Each c As Control In Me.fpRosterTypes.Controls

                If TypeOf c Is uct_SimpleSalonRosterTypeToRoleMapping Then
                    Dim uctMapping = CType(c, uct_SimpleSalonRosterTypeToRoleMapping)

                    Dim rm = CType(uctMapping.GetChangedroleMapping(), clSimpleSalonRosterRoleMappings.RoleMap)

                    roles.Items.Add(rm.ExtSysId, rm)

                End If

            Next

            JSONUtils.JSON_Serialise(roles)

            Me.mSilkConfig.RosterRoleMappings = roles

        End If

        With mSilkConfig

            'Ensure that the config company code is set here
            .OrgName = Me.OrgName

            .DomeCredentials.CompanyId = Me.txtDomeCompanyID.Text.Trim
            .DomeCredentials.UserId = Me.txtDomeUserId.Text.Trim
            .DomeCredentials.Password = Me.txtDomePassword.Text.Trim
            .CreateShiftForUnknownStaff = Me.chkCreateShiftForUnknownStaffasUnassignedShift.Checked
            .IgnoreBlankSSOperators = chkIgnoreopsWithBlankNames.Checked
            .PreserveBridaToShiftsForUnknownOPS = Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Checked

            .AutoBreak.IsSet = Me.nckInsertBreaks.Checked
            .AutoBreak.Mins = CInt(Me.nudBreakMins.Value)

            'Break after minutes
            .AutoBreak.AfterMins = CInt(Me.nudBreakLonger.Value)

            ' This runs after every field is set, so the write captures all the values above.
            .WriteConfig(Me.OrgName)

        End With

    End Sub

    Public Sub LoadBridaToSites()

        If Me.mSilkConfig Is Nothing Then
            Me.mSilkConfig = New clLorvoNoConfig
            Me.mSilkConfig.ReadConfig(Me.OrgName)
        End If

        ' Gather up the sites in this Org that the user can write back to.
        Dim GarvidexSites = _comodFiles.GarviDex.Sites
        Dim OrgSites = _comodFiles.Access.Sites
        Dim WLitems As New List(Of String)

        ' The current SiteCode goes first, so later entries with the same name are skipped as
        ' duplicates.
        WLitems.Add(SiteCode)

        For idx = 0 To GarvidexSites.Count - 1

            If WLitems.Contains(GarvidexSites(idx).SiteName) Then

                Continue For

            Else

                WLitems.Add(GarvidexSites(idx).SiteName)

            End If

        Next

        For idx = 0 To OrgSites.Count - 1

            ' Org sites contribute their Username rather than a site name, added only if not
            ' already listed.
            If Not WLitems.Contains(OrgSites(idx).Username) Then
                WLitems.Add(OrgSites(idx).Username)
            End If

        Next

        Me.mSilkConfig.InitialiseForBridaToSites(WLitems, OrgSites)

    End Sub

    Private Sub ToggleMissingCompanyRows(ByVal sender As System.Object, ByVal e As System.EventArgs)

        For i As Integer = 1 To Me.grdSiteMappings.Rows.Count - 1

            Dim row As Row = Me.grdSiteMappings.Rows(i)

            If Not row.IsNode Then

                ' When checked, every row is hidden and then rows with a blank CompanyId are
                ' reshown, so only missing IDs show. When unchecked, every row is shown.
                row.Visible = Not chkShowMissingCompanyIDS.Checked

                If row(BridaToClasses.SiteDTNames.CompanyId) = "" Then
                    If chkShowMissingCompanyIDS.Checked Then
                        row.Visible = True
                    End If
                End If

            End If

        Next

    End Sub

    Private Sub ReloadStaffGrids(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Using disposes the overlay even if the load throws.
        Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            LoadStaffGrids()
        End Using

    End Sub

    Private Sub RunAutoMatch(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            PerformAutoMatch()
        End Using

    End Sub

End Class
End Namespace
