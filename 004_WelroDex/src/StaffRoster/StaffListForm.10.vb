' Part of the staff list form that controls the payroll export button and deletes staff records.
' ShowExportForPayroll shows the button only when a Flare API key is present and staff onboarding
' is enabled; a payroll bureau checks settings read through the API, and other locations check
' their local settings. The delete handler works out the site and user, reads the staff lists,
' asks for confirmation, removes the entry, writes the lists back and repopulates the view.
' ActiveStaff and AllStaff are filled by the read call and saved by the write call.
Imports WelroDex
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.Cloud.Session

Namespace StaffRoster
Partial Class StaffListForm
    Inherits System.Windows.Forms.Form
    Implements ExternalHosting.DepartmentRosterForm.IStaffSelector, frmStaffEdit_API.iParent

#Region "Variables"

#End Region

#Region "Events"

    Protected Overridable Sub ShowExportForPayroll() Implements ExternalHosting.DepartmentRosterForm.IStaffSelector.ShowExportForPayroll

        'Added 29/11/12
        If _comodFiles.GarviDex.CentralisedPayrollBureau = True AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
            Dim bureauSettings As New clGarviDexSettings
            ' At a bureau, the settings come fresh from the API rather than from the local
            ' GarviDex settings.
            _comodSerialise.ReadGarviDexSettingsFromAPI(Me, GetUsernameForStore(), bureauSettings, True, False, False)
            btnExportForPayroll.Visible = ((bureauSettings IsNot Nothing) AndAlso (bureauSettings.Flare.APIKey <> "") AndAlso (_comodFiles.SiteSettings.StaffOnboardingEnabled = True))

        Else
            ' A centralised setup that is not the bureau keeps the button hidden even when a key
            ' exists.
            btnExportForPayroll.Visible = ((_comodFiles.GarviDex.Flare.APIKey <> "") AndAlso (_comodFiles.SiteSettings.StaffOnboardingEnabled = True) AndAlso (_comodFiles.GarviDex.CentralisedPayrollBureau = False))
        End If

    End Sub

    Private Sub OnDeleteClick(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click

        Dim garviDexStaffCode As String

        If lvwStaff.SelectedItems.Count > 0 Then

            garviDexStaffCode = CStr(lvwStaff.SelectedItems(0).Tag)

            Dim store As StoreItem
            ' Only a payroll bureau picks a store from the combo; other locations leave store as
            ' Nothing and use the session user.
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                store = CType(cboStore.SelectedKey, StoreItem)
            Else
                store = Nothing
            End If

            Dim userName As String
            If store Is Nothing Then
                userName = modSession.Username
            Else
                userName = store.Username
            End If

            Dim siteName As String
            If store IsNot Nothing Then
                siteName = CStr(store.Value)
            Else
                ' Without a store the username doubles as the site name, so user "abc" reads and
                ' writes site "abc".
                siteName = userName
            End If

            ' Nothing is deleted unless this read returns True.
            If _comodSerialise.ReadStaffAPI2_0(Me, siteName, userName, ActiveStaff, AllStaff, False) Then

                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(211936) & modAPIStaffv2_0.StaffName(siteName, AllStaff, False, False, garviDexStaffCode, _comodMain.UsingXero(False), _comodFiles.GarviDex.CentralisedPayrollBureau, False, False, "", False, False) & StringTable.StringTable.GetMessageText(23088), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then

                    'Delete
                    Dim staffIndex As Integer
                    staffIndex = modAPIStaffv2_0.IndexOf(AllStaff, garviDexStaffCode, True)

                    AllStaff.Items.RemoveAt(staffIndex)

                    ' The whole edited list is written back to the same site.
                    _comodSerialise.WriteStaffAPI2_0(Me, siteName, True, ActiveStaff, AllStaff, True, False)

                    PopulateStaffList("", "", False)

                End If

            End If

        End If

    End Sub


#End Region

#Region "Supporting Procedures"

#End Region

End Class
End Namespace
