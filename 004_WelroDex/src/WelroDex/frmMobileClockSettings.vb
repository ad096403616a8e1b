' Edits the mobile clock proximity settings: a radius in meters, a site GPS point, a GPS point for
' each department and each allowance, and whether proximity is checked against site, department or
' role. Load reads the user settings and fills a text box and two grids. For each location, the
' cell or box shows a formatted pair, while its Tag holds the raw "x, y" string. Lookup and clear
' actions only change that display text and Tag. OK splits each Tag back into the shared
' _comodFiles objects, sends the site settings, converts into the WLP settings object and writes
' both settings objects.
Namespace WelroDex
Public Class frmMobileClockSettings

    ''' <summary>
    ''' Both are filled by ReadUserSettingsAPI2_0 on load, and both are passed back to
    ''' WriteUserSettingsAPI2_0 on OK; only the WLP object receives the converted departments and
    ''' site settings.
    ''' </summary>
    Private myUserSettings, myUserSettings_WLP As ObsaTo.Core.UserSettings

    Private Sub frmMobileClockSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ProximityText As String
        Dim SiteGPSx, SiteGPSy As Single
        Dim DeptGPSx, DeptGPSy As Single
        Dim AllowanceGPSx, AllowanceGPSy As Single
        Dim EachDept, EachAllowance As Integer

        ' Stops here when the form is hosted in the designer, so no settings are read.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' If the settings for the session user cannot be read, the form closes before any control
        ' is filled.
        If Not _comodSerialise.ReadUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, myUserSettings, myUserSettings_WLP, True, False) Then
            Me.Close()
            Exit Sub
        End If

        updProximityMeters.Value = _comodFiles.SiteSettings.MobileClockProximityMeters

        ProximityText = ""
        ' A coordinate is shown only if both parts are non-empty and numeric. If either part is
        ' not numeric, both are blanked in the shared site settings object itself. For example,
        ' GPSx "abc" with GPSy "1.5" becomes "" and "", shows nothing, and leaves the Tag as ", ".
        If _comodFiles.SiteSettings.ProximitySiteGPSx <> "" AndAlso _comodFiles.SiteSettings.ProximitySiteGPSy <> "" Then
            If IsNumeric(_comodFiles.SiteSettings.ProximitySiteGPSx) AndAlso IsNumeric(_comodFiles.SiteSettings.ProximitySiteGPSy) Then
                SiteGPSx = 0
                If _comodFiles.SiteSettings.ProximitySiteGPSx <> "" Then
                    SiteGPSx = CSng(_comodFiles.SiteSettings.ProximitySiteGPSx)
                End If
                SiteGPSy = 0
                If _comodFiles.SiteSettings.ProximitySiteGPSy <> "" Then
                    SiteGPSy = CSng(_comodFiles.SiteSettings.ProximitySiteGPSy)
                End If
                ProximityText = CompilerShims.RosterHelpers.FormatValuePair(SiteGPSx, SiteGPSy)
            Else
                _comodFiles.SiteSettings.ProximitySiteGPSx = ""
                _comodFiles.SiteSettings.ProximitySiteGPSy = ""
            End If
        End If
        txtAddress.Text = ProximityText
        ' The Tag keeps the raw strings rather than the Single values, so OK writes back the
        ' stored text unchanged, not a rounded copy.
        txtAddress.Tag = _comodFiles.SiteSettings.ProximitySiteGPSx & ", " & _comodFiles.SiteSettings.ProximitySiteGPSy

        ' With departments off, the role group takes the department group's place and the form
        ' shrinks by that height; department rows are still loaded below.
        If Not _comodFiles.Depts.Use Then
            uctgrpProximityByDepartment.Visible = False
            uctgrpProximityByRole.Top = uctgrpProximityByDepartment.Top
            Me.Height = Me.Height - uctgrpProximityByDepartment.Height
        End If

        ' Departments use the same validation as the site point. Each row is added with the raw
        ' "x, y" string, the same form btnOK_Click splits from the row's Tag. The cells are name,
        ' formatted location, an empty cell and the "Clear Site" button in column 3.
        For EachDept = 0 To _comodFiles.Depts.Items.Count - 1
            ProximityText = ""
            If _comodFiles.Depts.Items(EachDept).GPSx <> "" AndAlso
                _comodFiles.Depts.Items(EachDept).GPSy <> "" Then
                If IsNumeric(_comodFiles.Depts.Items(EachDept).GPSx) AndAlso IsNumeric(_comodFiles.Depts.Items(EachDept).GPSy) Then
                    DeptGPSx = 0
                    If _comodFiles.Depts.Items(EachDept).GPSx <> "" Then
                        DeptGPSx = CSng(_comodFiles.Depts.Items(EachDept).GPSx)
                    End If
                    DeptGPSy = 0
                    If _comodFiles.Depts.Items(EachDept).GPSy <> "" Then
                        DeptGPSy = CSng(_comodFiles.Depts.Items(EachDept).GPSy)
                    End If
                    ProximityText = CompilerShims.RosterHelpers.FormatValuePair(DeptGPSx, DeptGPSy)
                Else
                    _comodFiles.Depts.Items(EachDept).GPSx = ""
                    _comodFiles.Depts.Items(EachDept).GPSy = ""
                End If
            End If
            uctDept.usrRows.Add(_comodFiles.Depts.Items(EachDept).GPSx & ", " & _comodFiles.Depts.Items(EachDept).GPSy,
                 New Object() {_comodFiles.Depts.Items(EachDept).Name, ProximityText, "", "Clear Site"})
        Next

        ' Allowances are handled the same way as departments and go into the role grid.
        For EachAllowance = 0 To _comodFiles.SiteSettings.Allowances.Count - 1
            ProximityText = ""
            If _comodFiles.SiteSettings.Allowances(EachAllowance).GPSx <> "" AndAlso
                _comodFiles.SiteSettings.Allowances(EachAllowance).GPSy <> "" Then
                If IsNumeric(_comodFiles.SiteSettings.Allowances(EachAllowance).GPSx) AndAlso IsNumeric(_comodFiles.SiteSettings.Allowances(EachAllowance).GPSy) Then
                    AllowanceGPSx = 0
                    If _comodFiles.SiteSettings.Allowances(EachAllowance).GPSx <> "" Then
                        AllowanceGPSx = CSng(_comodFiles.SiteSettings.Allowances(EachAllowance).GPSx)
                    End If
                    AllowanceGPSy = 0
                    If _comodFiles.SiteSettings.Allowances(EachAllowance).GPSy <> "" Then
                        AllowanceGPSy = CSng(_comodFiles.SiteSettings.Allowances(EachAllowance).GPSy)
                    End If
                    ProximityText = CompilerShims.RosterHelpers.FormatValuePair(AllowanceGPSx, AllowanceGPSy)
                Else
                    _comodFiles.SiteSettings.Allowances(EachAllowance).GPSx = ""
                    _comodFiles.SiteSettings.Allowances(EachAllowance).GPSy = ""
                End If
            End If
            uctRole.usrRows.Add(_comodFiles.SiteSettings.Allowances(EachAllowance).GPSx & ", " & _comodFiles.SiteSettings.Allowances(EachAllowance).GPSy,
                 New Object() {_comodFiles.SiteSettings.Allowances(EachAllowance).Name, ProximityText, "", "Clear Site"})
        Next

        ' Any value other than DEPARTMENT or ROLE selects the site option.
        Select Case _comodFiles.SiteSettings.ProximityType
            Case modEnums.enmProximityType.DEPARTMENT
                uctgrpProximityByDepartment.Checked = True
            Case modEnums.enmProximityType.ROLE
                uctgrpProximityByRole.Checked = True
            Case Else
                uctgrpProximityToSite.Checked = True
        End Select

    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim siteTextArray() As String
        Dim proxiText, proxiTextArray() As String
        Dim proxiText2, proxiText2_Array() As String
        Dim p, deptIndex As Integer
        Dim a, allowanceIndex As Integer

        ' The site coordinates are reset before parsing. After Clear the Tag is "", so they stay
        ' empty. A Tag of ", " splits into "" and " ", and Trim leaves both empty, with the same
        ' result.
        _comodFiles.SiteSettings.MobileClockProximityMeters = CInt(updProximityMeters.Value)
        _comodFiles.SiteSettings.ProximitySiteGPSx = ""
        _comodFiles.SiteSettings.ProximitySiteGPSy = ""
        If txtAddress.Tag <> "" Then
            siteTextArray = txtAddress.Tag.ToString.Split(","c)
            _comodFiles.SiteSettings.ProximitySiteGPSx = siteTextArray(0).Trim
            _comodFiles.SiteSettings.ProximitySiteGPSy = siteTextArray(1).Trim
        End If

        ' Each row is matched back to its department by the name in column 0, not by row position.
        ' This is the name written there on load.
        For p = 0 To uctDept.usrRows.Count - 1
            deptIndex = CInt(_comodFiles.Depts.Items.IndexOf(CStr(uctDept(0, p).Value)))
            proxiText = uctDept.usrRows(p).Tag.ToString

            ' An empty Tag comes from the "Clear Site" button. An untouched empty row still
            ' carries ", ", which the Else branch turns into two empty strings.
            If proxiText = "" Then
                'Remove the GPS reference
                _comodFiles.Depts.Items(deptIndex).GPSx = ""
                _comodFiles.Depts.Items(deptIndex).GPSy = ""
            Else
                proxiTextArray = proxiText.Split(","c)
                _comodFiles.Depts.Items(deptIndex).GPSx = proxiTextArray(0).Trim
                _comodFiles.Depts.Items(deptIndex).GPSy = proxiTextArray(1).Trim
            End If
        Next
        ' Departments are converted into the WLP object here. Allowances live inside SiteSettings
        ' and reach it later through ConvertFromclSiteSettings.
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclDepartments(myUserSettings_WLP, _comodFiles.Depts)

        For a = 0 To uctRole.usrRows.Count - 1
            ' Allowance rows are matched by name in the same way as departments.
            allowanceIndex = CInt(_comodFiles.SiteSettings.Allowances.IndexOf(CStr(uctRole(0, a).Value)))
            proxiText2 = uctRole.usrRows(a).Tag.ToString
            If proxiText2 = "" Then
                'Remove the GPS reference
                _comodFiles.SiteSettings.Allowances(allowanceIndex).GPSx = ""
                _comodFiles.SiteSettings.Allowances(allowanceIndex).GPSy = ""
            Else
                proxiText2_Array = proxiText2.Split(","c)
                _comodFiles.SiteSettings.Allowances(allowanceIndex).GPSx = proxiText2_Array(0).Trim
                _comodFiles.SiteSettings.Allowances(allowanceIndex).GPSy = proxiText2_Array(1).Trim
            End If
        Next

        ' The first checked option wins, in the order department, role, site.
        If uctgrpProximityByDepartment.Checked Then
            _comodFiles.SiteSettings.ProximityType = modEnums.enmProximityType.DEPARTMENT
        ElseIf uctgrpProximityByRole.Checked Then
            _comodFiles.SiteSettings.ProximityType = modEnums.enmProximityType.ROLE
        Else
            _comodFiles.SiteSettings.ProximityType = modEnums.enmProximityType.SITE
        End If

        ' The updated site settings are sent first, then converted into the WLP object, then both
        ' settings objects are written. The form closes afterwards whatever the write returns.
        modSportal.SendSiteSettings(App.RosterHelpers.CurrentUsername, _comodFiles.SiteSettings)
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclSiteSettings(myUserSettings_WLP, _comodFiles.SiteSettings)
        _comodSerialise.WriteUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, myUserSettings, myUserSettings_WLP, False, False)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Nothing is written. Coordinates that Load blanked as non-numeric stay blanked in the shared
    ''' objects in memory.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Setting the Tag to "" makes OK store empty site coordinates.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        txtAddress.Text = ""
        txtAddress.Tag = ""
    End Sub
    Private Sub btnLookupAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookupAddress.Click
        Dim AddrLookup2 As frmAddrLookup
        Dim addrLookup As frmNewLookAddressLookup
        ' CaptureInProgress chooses between the two lookup dialogs. Both return mLocationAddress,
        ' mGPSx and mGPSy, and both are seeded with the current address text.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            addrLookup = New frmNewLookAddressLookup(txtAddress.Text)
            ' If the dialog is cancelled, the text and Tag keep their previous values.
            If addrLookup.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                txtAddress.Text = addrLookup.mLocationAddress
                txtAddress.Tag = addrLookup.mGPSx & ", " & addrLookup.mGPSy
            End If
            addrLookup.Dispose()
        Else
            AddrLookup2 = New frmAddrLookup(txtAddress.Text)
            If AddrLookup2.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                txtAddress.Text = AddrLookup2.mLocationAddress
                txtAddress.Tag = AddrLookup2.mGPSx & ", " & AddrLookup2.mGPSy
            End If
            AddrLookup2.Dispose()
        End If
    End Sub
    Private Sub uctRole_usrButtonClicked(ByVal ColIndex As Integer, ByVal RowIndex As Integer) Handles uctRole.usrButtonClicked
        Dim AddrLookup2 As frmAddrLookup
        ' Column 3 is the "Clear Site" button. It empties both the displayed location in column 1
        ' and the Tag, so OK removes that GPS reference. Any other button opens a lookup seeded
        ' with the column 1 text.
        If ColIndex = 3 Then
            uctRole(1, RowIndex).Value = ""
            uctRole.usrRows(RowIndex).Tag = ""
            Exit Sub
        End If

        AddrLookup2 = New frmAddrLookup(CStr(uctRole(1, RowIndex).Value))
        ' The Finally disposes the dialog even when the Exit Sub after a cancelled dialog runs.
        Try
            If AddrLookup2.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            uctRole(1, RowIndex).Value = AddrLookup2.mLocationAddress
            uctRole.usrRows(RowIndex).Tag = AddrLookup2.mGPSx & ", " & AddrLookup2.mGPSy
        Finally
            AddrLookup2.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Works the same way as the role grid handler, but for department rows, whose Tags OK writes
    ''' into _comodFiles.Depts.
    ''' </summary>
    Private Sub uctDept_usrButtonClicked(ByVal ColIndex As Integer, ByVal RowIndex As Integer) Handles uctDept.usrButtonClicked

        Dim AddrLookup2 As frmAddrLookup
        If ColIndex = 3 Then
            uctDept(1, RowIndex).Value = ""
            uctDept.usrRows(RowIndex).Tag = ""
            Exit Sub
        End If

        AddrLookup2 = New frmAddrLookup(CStr(uctDept(1, RowIndex).Value))
        Try
            If AddrLookup2.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            uctDept(1, RowIndex).Value = AddrLookup2.mLocationAddress
            uctDept.usrRows(RowIndex).Tag = AddrLookup2.mGPSx & ", " & AddrLookup2.mGPSy
        Finally
            AddrLookup2.Dispose()
        End Try

    End Sub
End Class
End Namespace
