' Prepares the staff list form when it loads by setting up the store selector, the name column
' headings and the onboarding filter, then filling the staff list. The load handler returns early
' inside the designer. Otherwise it calls LoadStaffMain, wrapped in a waiting overlay while a
' capture is in progress. LoadStaffMain reads staff through _comodSerialise.ReadStaff unless this
' location is the payroll bureau under a centralised bureau, and closes the form if that read
' fails. The store combo is filled from all GarviDex sites on the bureau, or from the user's
' accessible sites elsewhere.
Imports ObsaTo.Core
Imports WelroDex
Imports WelroDex.Cloud.Session

Namespace StaffRoster
Partial Friend Class StaffListForm
    Inherits Form
    Implements frmStaffEdit_API.iParent, ExternalHosting.DepartmentRosterForm.IStaffSelector

    Protected WithEvents btnOnboard As Button
    Protected WithEvents cbOnboard As ComboBox
    Protected WithEvents pnlStaff As Panel
    Protected WithEvents pnlStaffMain As Panel
    Protected WithEvents btnExportForPayroll As Button
    Protected WithEvents btnDelete As Button

    Private Sub frmStaffMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Return
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' The Using block disposes the overlay once LoadStaffMain returns, even if it throws.
            Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                LoadStaffMain()
            End Using
        Else
            LoadStaffMain()
        End If
    End Sub

    Private Sub LoadStaffMain()
        Dim accessibleSites As List(Of clAccess.Site)
        Dim ndx As Integer
        Dim siteNo As Integer
        Dim canCreateStaff As Boolean

        btnSetSelected.Visible = False

        lvwStaff.MultiSelect = False

        Me.Text = GetStringResource(439140)

        _filterText = App.RosterHelpers.DefaultSiteName

        ' ReadStaff is skipped only when both bureau flags are true; that case loads the site list
        ' below instead.
        If Not (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau) Then
            If Not _comodSerialise.ReadStaff( _
                        Me, _
                        _comodMain.gbUsingSiteLevelDepartments, _
                        False, _
                        "", _
                        Nothing, _
                        ActiveStaff, _
                        AllStaff, _
                        Not _comodFiles.GarviDex.CentralisedPayrollBureau, _
                        False, _
                        False, _
                        True, _
                        True, _
                        False, _
                        True, _
                        Nothing, _
                        False _
                        ) Then

                ' On a failed read the form is still marked initialised, then closed, and no list
                ' is built.
                IsInitialized = True
                Me.Close()
                Return

            End If
        End If

        ' If the GarviDex Site is Centralised payroll bureau Then
        ' Get all sites and add to the collection
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then

            lvwStaff.Columns(SiteColumn).Text = GetStringResource(17910)
            lblStore.Visible = True
            Me.cboStore.Visible = True

            For ndx = 0 To _comodFiles.GarviDex.Sites.Count - 1
                With _comodFiles.GarviDex.Sites(ndx)
                    ' Each entry is keyed and displayed by FullSiteName and carries a StoreItem
                    ' with the site name and its separate-payroll setting.
                    cboStore.Add(.FullSiteName, .FullSiteName, New StoreItem(.SiteName, .SeparatePayrollForMainSite), False)
                End With
            Next ndx

            ' A throw while restoring the last selected store falls back to the first item; the
            ' check below covers a lookup that finds no match without throwing.
            Try
                cboStore.SelectByDisplayString(_comodFiles.LocOpts.Control.LastSelectedStore)

            Catch ex As Exception
                cboStore.SelectFirstItem(False)

            End Try

            If cboStore.SelectedIndex = -1 Then
                cboStore.SelectFirstItem(False)
            End If

        ElseIf _comodFiles.GarviDex.CentralisedPayrollBureau Then

            ' Staff creation is enabled when the API key is non-empty and onboarding is enabled.
            ' Otherwise SiteUnderCentralCanCreateStaff decides, so an empty key always defers to
            ' that custom setting.
            canCreateStaff = If(_comodFiles.GarviDex.Flare.APIKey _
                                = "", _
                                False, _
                                _comodFiles.SiteSettings.StaffOnboardingEnabled)
            canCreateStaff = If(canCreateStaff, True, _comodFiles.GarviDex.Custom.SiteUnderCentralCanCreateStaff)
            btnCreate.Visible = canCreateStaff
            btnSetSelected.Visible = False
            lvwStaff.MultiSelect = False

        End If

        ' Runs for every location that is not the payroll bureau, including sites under a
        ' centralised bureau.
        If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then

            lblStore.Visible = True
            Me.cboStore.Visible = True

            accessibleSites = Nothing
            Call _comodMain.GetAccessibleSites(Me, accessibleSites, False, False)

            ' NO_SORT keeps the stores in the order GetAccessibleSites returned them.
            cboStore.SortType = uctSortedCombo.SortTypes.NO_SORT

            For siteNo = 0 To accessibleSites.Count - 1
                With accessibleSites(siteNo)
                    cboStore.Add( _
                    .Name, _
                    .Name, _
                    New StoreItem(.Username, ""), _
                    False _
                    )
                End With
            Next siteNo

            ' The handler is detached while the initial store is chosen so LoadForm does not run
            ' mid-setup, and it is reattached afterwards.
            RemoveHandler cboStore.SelectedIndexChanged, AddressOf LoadForm

            ' A session whose username matches the app credentials gets the first store. Other
            ' users get the store matching the default site name held in _filterText.
            If modSession.Username = _comodFiles.AppCredentials.Username Then
                cboStore.SelectFirstItem(False)
            Else
                cboStore.SelectByDisplayString(_filterText, True, False)
            End If

            If cboStore.SelectedIndex = -1 Then
                cboStore.SelectFirstItem(False)
            End If

            AddHandler cboStore.SelectedIndexChanged, AddressOf LoadForm

            ' Check if there is more than One (1) Store, if so make
            ' the Store Combobox visible
            Me.cboStore.Visible = (cboStore.Count > 1)
            ' With zero or one store, both the combo and its label stay hidden.
            lblStore.Visible = (cboStore.Count > 1)

        End If

        ShowExportForPayroll()

        ' The two name columns swap. With ShowSurnameLast the first name goes in column 1 and the
        ' other name in column 2; otherwise the order is reversed.
        If _comodFiles.LocOpts.ShowSurnameLast Then
            FirstNameColumn = 1
            _nameColumn = 2
        Else
            _nameColumn = 1
            FirstNameColumn = 2
        End If

        lvwStaff.Columns(FirstNameColumn).Text = GetStringResource(245464)
        lvwStaff.Columns(_nameColumn).Text = StringTable.StringTable.GetMessageText(25432)

        ' This uses the same API-key and onboarding test as canCreateStaff. When it is true, the
        ' onboarding filter is shown at its first entry and PopulateStaffList is not called on
        ' this path.
        _hasPendingChanges = If(_comodFiles.GarviDex.Flare.APIKey _
                                = "", _
                                False, _
                                _comodFiles.SiteSettings.StaffOnboardingEnabled)

        If _hasPendingChanges Then
            Me.pnlOnboard.Visible = True
            GetFilterOnboardingLabel(Me).Visible = True
            cbOnboard.Visible = True
            cbOnboard.SelectedIndex = 0
        Else
            PopulateStaffList("", "", False)
        End If

        IsInitialized = True

        ' This can only hide the create button, never show it. It stays visible for a system
        ' engineer, for a user with no department list, or for a user whose list covers every
        ' department. A user limited to 3 of 5 departments loses it.
        If _comodFiles.GarviDex.Custom.UserDepartmentRestrictionOnStaff Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
                If btnCreate.Visible Then
                    btnCreate.Visible = IsSystemEngineerLoggedIn(_comodFiles.Access) OrElse _
                        (_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _
                         _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = _comodFiles.Depts.Items.Count)
                End If
            End If
        End If

        ' The delete button is shown only while a debugger is attached.
        btnDelete.Visible = Debugger.IsAttached

    End Sub

End Class

End Namespace
