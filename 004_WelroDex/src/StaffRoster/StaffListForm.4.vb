' Rebuilds the staff list view from AllStaff, with each member passing a chain of filters in turn:
' payroll-bureau store, sites with separately run payroll, onboarding state, department access and
' termination. PopulateStaffList does the whole rebuild between BeginUpdate and EndUpdate, then
' sorts, optionally reselects a named row, and updates the total label. HasDepartmentAccess is the
' per-staff department check used when the logged-in user sees only some departments. Onboarding
' selection 2 depends on an onboarded-staff list fetched once per call before the loop.
Imports ObsaTo.Core

Namespace StaffRoster
Partial Friend Class StaffListForm
	Inherits System.Windows.Forms.Form
    Implements WelroDex.frmStaffEdit_API.iParent
    Implements ExternalHosting.DepartmentRosterForm.IStaffSelector


    ''' <summary>
    ''' selectName may hold a first name, "first" plus separator plus surname, or a row Tag value,
    ''' and is matched after the list is rebuilt. filterOnboarding applies the cbOnboard filter.
    ''' </summary>
    Protected Sub PopulateStaffList(Optional ByVal selectName As String = "", Optional ByVal selectSurname As String = "", Optional ByVal filterOnboarding As Boolean = False)
        Dim flareStaff As FlareOnboarded, payrollSites As List(Of String)
        Dim flareError As String
        Dim siteIndex As Integer, staffIndex As Integer, siteItem As Integer, flareIndex As Integer
        Dim onboardSelection As Integer, show As Boolean
        Dim newItem As ListViewItem, itemIndex As Integer
        Dim storeName As String

        ' storeName stays empty unless a store is chosen and this location is the payroll bureau
        ' of a centralised payroll setup. An empty storeName turns off both store filtering and
        ' the payroll-site exclusion below.
        storeName = ""
        If cboStore(False) > -1 Then
            If WelroDex._comodFiles.GarviDex.CentralisedPayrollBureau Then
                If WelroDex._comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    storeName = GetUsernameForStore()
                End If
            End If
        End If

        lvwStaff.Items.Clear()

        ' Sorting is switched off while the list is cleared and refilled. It is switched on again
        ' once every row has been added.
        lvwStaff.Sorting = SortOrder.None
        Me.lvwStaff.BeginUpdate()

        ' The extra column exists only while a capture is in progress and terminated staff are
        ' shown. Otherwise it is removed, so repeated calls never add it twice.
        If AppSettings.ControlHelpers.CaptureInProgress AndAlso chkShowTerm.Checked Then
            If Not Me.lvwStaff.Columns.ContainsKey(StringTable.StringTable.GetMessageText(433020)) Then
                Me.lvwStaff.Columns.Add(StringTable.StringTable.GetMessageText(433020), StringTable.StringTable.GetMessageText(320686))
            End If
        ElseIf Me.lvwStaff.Columns.ContainsKey(StringTable.StringTable.GetMessageText(433020)) Then
            Me.lvwStaff.Columns.RemoveByKey(StringTable.StringTable.GetMessageText(433020))
        End If

        RunSizeStaffListColumns(Me)

        flareStaff = Nothing
        ' flareStaff stays Nothing unless _hasPendingChanges is set or onboarding selection 2 is
        ' filtered, and is Nothing again if the fetch reports an error.
        If _hasPendingChanges OrElse (filterOnboarding AndAlso cbOnboard.SelectedIndex = 2) Then
            flareError = ""
            WelroDex._comodMain.BridaToAPIv2_0.GetFlareOnboardedStaff(WelroDex.Cloud.Session.modSession.Username, flareStaff, flareError)
            If flareError <> "" Then
                MessageBox.Show(flareError)
                flareStaff = Nothing
            End If
        End If

        ' Lists the sites whose payroll is run separately for storeName. Staff in any of these
        ' sites are hidden later.
        payrollSites = New List(Of String)
        If storeName <> "" Then
            For siteIndex = 0 To WelroDex._comodFiles.GarviDex.Sites.Count - 1
                If WelroDex._comodFiles.GarviDex.Sites(siteIndex).SeparatePayrollForMainSite = storeName Then
                    payrollSites.Add(WelroDex._comodFiles.GarviDex.Sites(siteIndex).SiteName)
                End If
            Next
        End If

        For staffIndex = 0 To Me.AllStaff.Items.Count - 1
            ' Non-payroll staff are never listed, whatever the other filters say.
            If Not Me.AllStaff.Items(staffIndex).IsNonPayroll Then
                If storeName = "" Then
                    show = True
                ElseIf Me.AllStaff.Items(staffIndex).Sites.Contains(storeName) Then
                    show = True
                ElseIf Me.AllStaff.Items(staffIndex).Sites.Contains(StringTable.StringTable.GetMessageText(25274)) Then
                    show = True
                Else
                    ' storeName is only non-empty at a payroll bureau, so this branch normally
                    ' hides staff outside the store.
                    show = Not WelroDex._comodFiles.GarviDex.ThisLocationIsPayrollBureau
                End If

                If show Then
                    For siteItem = 0 To Me.AllStaff.Items(staffIndex).Sites.Count - 1
                        If payrollSites.Contains(Me.AllStaff.Items(staffIndex).Sites(siteItem).ToString()) Then
                            show = False
                            Exit For
                        End If
                    Next
                End If

                If show Then
                    If filterOnboarding Then
                        ' Every onboarding selection first requires a non-zero Onboarding value
                        ' for the store's site. Selection 1 keeps only those with no FlareId.
                        ' Selection 2 keeps those with a FlareId that are not in flareStaff.
                        show = Me.AllStaff.Items(staffIndex).SiteInfo(GetUsernameForStore()).Onboarding <> 0
                        onboardSelection = cbOnboard.SelectedIndex
                        If onboardSelection = 1 Then
                            If show Then
                                show = Me.AllStaff.Items(staffIndex).SiteInfo(GetUsernameForStore()).FlareId = 0
                            End If
                        ElseIf onboardSelection = 2 Then
                            If Me.AllStaff.Items(staffIndex).SiteInfo(GetUsernameForStore()).FlareId = 0 Then
                                show = False
                            End If
                            ' If the fetch failed or was skipped, selection 2 shows no one.
                            ' Otherwise any staff Code matching an onboarded _id is removed.
                            If flareStaff Is Nothing Then
                                show = False
                            ElseIf show Then
                                For flareIndex = 0 To flareStaff.Items.Count - 1
                                    If flareStaff.Items(flareIndex)._id = Me.AllStaff.Items(staffIndex).Code Then
                                        show = False
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

                If show Then
                    ' The department restriction is skipped at the payroll bureau. It also passes
                    ' system engineers, users with no department list, and users whose list count
                    ' equals the department count, which is taken to mean all departments.
                    If WelroDex._comodFiles.GarviDex.Custom.UserDepartmentRestrictionOnStaff Then
                        If Not WelroDex._comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                            If WelroDex._comodFiles.Access.LoggedInAsSystemEngineer() Then
                                show = True
                            ElseIf WelroDex._comodFiles.Access.Users(WelroDex._comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 Then
                                show = True
                            ElseIf WelroDex._comodFiles.Access.Users(WelroDex._comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = WelroDex._comodFiles.Depts.Items.Count Then
                                show = True
                            Else
                                show = HasDepartmentAccess(Me.AllStaff.Items(staffIndex).Code)
                            End If
                        End If
                    End If
                End If

                If show Then
                    ' Terminated staff appear only when chkShowTerm is ticked. Rows start with
                    ' empty text and PopulateStaffRow fills them.
                    If chkShowTerm.Checked OrElse Not IsStaffTerminated(Me.AllStaff.Items(staffIndex)) Then
                        newItem = Me.lvwStaff.Items.Add("")
                        PopulateStaffRow(newItem, Me.AllStaff.Items(staffIndex))
                    End If
                End If
            End If
        Next

        ' Both sorters take a value one higher when onboarding selection 1 is active. The first
        ' sorter is in place when Sorting becomes Ascending, and the second then replaces it.
        lvwStaff.ListViewItemSorter = New ColumnSortRequest(If(cbOnboard.SelectedIndex = 1, 1, 0))
        lvwStaff.Sorting = SortOrder.Ascending
        lvwStaff.ListViewItemSorter = New ColumnSortRequest(If(cbOnboard.SelectedIndex = 1, _initStageOne + 1, _initStageOne))

        Me.lvwStaff.EndUpdate()

        If selectName <> "" OrElse selectSurname <> "" Then
            For itemIndex = 0 To Me.lvwStaff.Items.Count - 1
                ' A row matches on separate first name and surname, on the two joined by the
                ' separator text, or on its Tag. Only the first match is selected and scrolled to
                ' the top.
                If (Me.lvwStaff.Items(itemIndex).SubItems(FirstNameColumn).Text = selectName AndAlso Me.lvwStaff.Items(itemIndex).SubItems(_nameColumn).Text = selectSurname) _
                    OrElse selectName = Me.lvwStaff.Items(itemIndex).SubItems(FirstNameColumn).Text & StringTable.StringTable.GetMessageText(4832) & Me.lvwStaff.Items(itemIndex).SubItems(_nameColumn).Text _
                    OrElse selectName = Me.lvwStaff.Items(itemIndex).Tag Then
                    Me.lvwStaff.Items(itemIndex).Selected = True
                    Me.lvwStaff.TopItem = Me.lvwStaff.Items(itemIndex)
                    Exit For
                End If
            Next
        End If

        ' The total shows visible rows, so it reflects every filter above.
        SetLabelText(GetTotalStaffLabel(Me), CStr(Me.lvwStaff.Items.Count))
    End Sub


    ''' <summary>
    ''' Returns True when the staff member has no departments, or shares at least one department
    ''' with the logged-in user's accessible list.
    ''' </summary>
    Private Function HasDepartmentAccess(ByVal staffCode As String) As Boolean
        Dim deptIndex As Integer, staffDeptIndex As Integer
        Dim staffDepts As List(Of String)

        ' Departments are read for the selected store's username, falling back to the session
        ' username when no store key is set.
        If cboStore.SelectedKey IsNot Nothing Then
            staffDepts = RosterRules2.StaffRosterHelpers.GetStaffDepartments(CType(cboStore.SelectedKey, StoreItem).Username, staffCode)
        Else
            staffDepts = RosterRules2.StaffRosterHelpers.GetStaffDepartments(WelroDex.Cloud.Session.modSession.Username, staffCode)
        End If

        ' Staff with no departments are visible to every restricted user.
        If staffDepts.Count = 0 Then
            Return True
        End If

        ' Compares each accessible department against each staff department and stops at the first
        ' equal pair. For example, accessible {A, B} and staff {C, B} returns True on B.
        For deptIndex = 0 To WelroDex._comodFiles.Access.Users(WelroDex._comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
            For staffDeptIndex = 0 To staffDepts.Count - 1
                If WelroDex._comodFiles.Access.Users(WelroDex._comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(deptIndex) = staffDepts(staffDeptIndex) Then
                    Return True
                End If
            Next
        Next

        Return False

    End Function
End Class
End Namespace
