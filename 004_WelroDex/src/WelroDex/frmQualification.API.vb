' Sets up the qualifications form on load, choosing its data and layout by whether this location
' is a payroll bureau. Pay details are read first, and the form closes if that read fails. Other
' locations also load staff and the user's saved grid settings, then apply site access and fill
' the employee grid. A bureau instead fills a site list and shows the site and employee controls
' only under central control.
Namespace WelroDex
Partial Public Class frmQualification_API
    Inherits System.Windows.Forms.Form

    'API2.0

    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iCtr As Integer

        ' Skips all loading in the designer, so no server data is read at design time.
        If Me.DesignMode Then Exit Sub

        'Get the pay details (list of Tables) that are available to the User 
        If _comodSerialise.ReadPayDetailsAPI2_0(Me, Cloud.Session.modSession.Username, _payDetails, _payDetails2, True) = False Then
            ' Without pay details there is nothing to show, so the form closes and returns before
            ' any control is touched.
            Me.Close()
            Exit Sub
        End If

        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
            'Get a list of staff for this site
            _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, "", Nothing, _staffList, _comodFiles.StaffAPI,
                                      False, False, False,
                                      True, True, False,
                                      True, Nothing, False)

            'Get Last Used and Custom setups saved for this user for this qualification grid
            _comodSerialise.ReadUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, _userSettings, _currentUserSettings, True, False)
        End If

        ' Clearing before BuildQualificationGrid keeps rows from an earlier load out of the new
        ' grid.
        grdQualifications.usrRows.Clear()

        'Set the check box that reflects the control of this form from the main server
        chkCentralControl.Checked = _payDetails2.QualsControlledByCentral
        chkCentralControl.Visible = _comodFiles.GarviDex.ThisLocationIsPayrollBureau

        ' A location that is neither a bureau nor a centralised bureau keeps its current size and
        ' button visibility.
        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
            Me.Size = New System.Drawing.Size(754, 312)
        ElseIf _comodFiles.GarviDex.CentralisedPayrollBureau = True Then
            btnCreateQualification.Visible = Not _payDetails2.QualsControlledByCentral
            btnDelete.Visible = Not _payDetails2.QualsControlledByCentral
            btnEdit.Visible = True
            Me.Size = New System.Drawing.Size(754, 594)
        End If

        BuildQualificationGrid()

        ' This runs after BuildQualificationGrid, so the count reflects the rows it just added.
        If grdQualifications.usrRows.Count > 0 Then
            btnEdit.Enabled = False
            btnDelete.Enabled = False
        End If

        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
            cboSite.Visible = chkCentralControl.Checked
            grdEmployee.Visible = chkCentralControl.Checked

            cboSite.Items.Clear()
            For iCtr = 0 To _comodFiles.GarviDex.Sites.Count - 1
                cboSite.Items.Add(_comodFiles.GarviDex.Sites(iCtr).FullSiteName)
            Next
            ' An empty site list leaves both the selection and _previousSiteIndex unset.
            If cboSite.Items.Count > 0 Then
                cboSite.SelectedIndex = 0
                _previousSiteIndex = 0
            End If
        End If

        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
            ApplySiteAccess(Cloud.Session.modSession.Username)
        End If

        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
            RefreshEmployeeGrid()
        End If

        ' The sort runs for every location, even when a bureau has the employee grid hidden.
        grdEmployee.usrSort(0, SortOrder.Ascending, -1)

    End Sub

    Friend Shared Function GetResourceText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetQualificationsGrid(ByVal target As Object) As Object
        ' DirectCast throws InvalidCastException if target is not a frmQualification_API.
        Return DirectCast(target, frmQualification_API).grdQualifications
    End Function
End Class
End Namespace
