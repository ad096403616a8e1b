' Runs when the main form loads: a screen smaller than 1024x768 shows a message and closes the
' form, and in one branch also sets UseNewLook to False in the machine settings. Otherwise it
' builds the sales grid, hides several navigation buttons and moves every top-level NewLineButton
' 100 pixels left. It then fills the site combo through LoadSiteList, which reads the machine
' settings to choose the starting site.
Imports C1.Win.C1FlexGrid
Imports WelroDex.Cloud.Session
Imports App
Imports MessageDialogs

Namespace WelroDex
Partial Class frmNewLookMain
    Inherits Form

    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles Me.Load
        Dim screenBounds As Rectangle = Screen.FromControl(Me).Bounds
        ' Either dimension alone is enough to fail; 1280x720 fails because 720 is below 768.
        If screenBounds.Width < 1024 OrElse screenBounds.Height < 768 Then
            If RosterHelpers.IsFortnightly OrElse _comodFiles.Machine.LegacyLookDisabledInGarviDexSettings Then
                MessageBoxCompat.ShowMessage(Me, CStr(GetResourceByIndex(879988)), MsgBoxStyle.OkOnly, Nothing)
            Else
                MessageBoxCompat.ShowMessage(Me, CStr(GetResourceByIndex(880110)), MsgBoxStyle.OkOnly, Nothing)
                ' Settings are reloaded just before the flag is changed, so the save writes the
                ' stored values with only UseNewLook altered.
                LoadMachineSettings()
                _comodFiles.Machine.UseNewLook = False
                SaveMachineSettings()
            End If
            ' Returning after Close keeps the rest of the setup from running on a closing form.
            Close()
            Return
        End If

        SalesControl.grdSales = New C1FlexGrid
        With SalesControl.grdSales
            .Dock = DockStyle.Fill
            .Cols.Fixed = 0
        End With

        CType(GetRostersButton(Me), Control).Visible = False
        nlbTimesheets.Visible = False
        CType(GetPayrollButton2(Me), Control).Visible = False
        nlbReports.Visible = False
        CType(GetStaffButton(Me), Control).Visible = False
        nlbClockTimes.Visible = False

        LinkbuttonsToEnum()
        ' Only direct children of the form are moved; buttons inside containers keep their
        ' positions.
        For Each ctl As Object In Controls
            If TypeOf ctl Is NewLineButton Then
                DirectCast(ctl, NewLineButton).Left -= 100
            End If
        Next
        CType(GetDashboardButton(Me), Control).Visible = False

        LoadSiteList()

        If RosterHelpers.SessionSource IsNot Nothing Then
            CloseForm(RosterHelpers.SessionSource)
        End If
        ' Cleared after closing so a later load does not try to close the same form again.
        RosterHelpers.SessionSource = Nothing

        ' The title bar turns red only with exactly five command-line arguments and
        ' DisableChangesToDataOnServer False.
        If My.Application.CommandLineArgs.Count = 5 AndAlso Not DisableChangesToDataOnServer Then
            CustomTitleBar1.BackColor = GetRedColour()
        End If
    End Sub

#Region "single combo support"

    Private Sub LoadSiteList()
        CType(GetLoggedInAsLabel(Me), Control).Text = StringTable.StringTable.GetMessageText(880292) & _comodMain.gsPureAPILoggedInUserDescription
        _sites = _comodMain.GetAccessibleSites(Me, Nothing, True, True)
        cboSite.Visible = False
        cboSite.Items.Clear()
        LoadMachineSettings()

        Dim found As Boolean = False
        Dim lastSiteName As String = ""

        ' Records whether the stored site code is accessible and adds each site once, skipping any
        ' whose code matches an item already in the combo.
        For siteIndex = 0 To _sites.Count - 1
            If _sites(siteIndex).SiteCode = _comodFiles.Machine.LastSelectedSiteForNewLook Then
                found = True
                lastSiteName = _sites(siteIndex).FullSiteName
            End If
            Dim alreadyAdded As Boolean = False
            For itemIndex = 0 To cboSite.Items.Count - 1
                If CallByName(cboSite.Items(itemIndex), CStr(GetResourceByIndex(43298)), CallType.Get) = _sites(siteIndex).SiteCode Then
                    alreadyAdded = True
                    Exit For
                End If
            Next
            If Not alreadyAdded Then
                cboSite.Items.Add(_sites(siteIndex))
            End If
        Next

        cboSite.DisplayMember = CStr(GetResourceByIndex(880322))
        cboSite.ValueMember = StringTable.StringTable.GetMessageText(43298)

        ' With one site it is selected and the combo stays hidden; DefaultSiteName is left
        ' unchanged.
        If cboSite.Items.Count = 1 Then
            cboSite.SelectedIndex = 0
            Return
        End If

        ' An empty stored code, or one that is not accessible, keeps the current DefaultSiteName.
        If _comodFiles.Machine.LastSelectedSiteForNewLook <> "" AndAlso found Then
            RosterHelpers.DefaultSiteName = lastSiteName
        End If

        cboSite.Visible = True
        cboSite.Text = RosterHelpers.DefaultSiteName
        ' If the text did not match an item, the first site whose name the combo accepts becomes
        ' the default.
        If cboSite.Text <> RosterHelpers.DefaultSiteName Then
            For siteIndex = 0 To _sites.Count - 1
                cboSite.Text = _sites(siteIndex).FullSiteName
                If cboSite.Text = _sites(siteIndex).FullSiteName Then
                    RosterHelpers.DefaultSiteName = _sites(siteIndex).FullSiteName
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region

End Class
End Namespace
