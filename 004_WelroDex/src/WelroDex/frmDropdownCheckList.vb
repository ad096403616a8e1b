' Modal picker that lets the user choose a site from a dropdown and then tick staff codes from a
' checklist built from that site's availability data. The constructor fills the site list and
' shows the dialog itself, so it returns only after the dialog closes. On load the first site is
' selected, which fires the change handler that connects to that site and refills the checklist.
' The check-all box and the item checks keep each other in step, with a guard flag so that
' clearing one item does not clear them all. OK copies the ticked codes into a list the caller
' reads through getCheckedItems, and the two option boxes are read through Sort and ShowAll.
Namespace WelroDex
Public Class frmDropdownCheckList


    Private _allowSort As Boolean
    ''' <summary>
    ''' Set while the item-check handler clears the check-all box, so the check-all handler leaves
    ''' the items as they are.
    ''' </summary>
    Private _updatingCheckAll As Boolean
    ''' <summary>
    ''' Filled only by OK, so after a cancel getCheckedItems returns an empty list.
    ''' </summary>
    Private _checkedItems As New List(Of String)
    Private _showAll As Boolean

    ''' <summary>
    ''' Shows the dialog modally before returning, so by the time a caller holds the instance the
    ''' user has already closed it and the results can be read. The sort and show-all boxes appear
    ''' only when their flags are set.
    ''' </summary>
    Public Sub New(ByRef steList As List(Of String), ByRef AllowSort As Boolean, ByRef ShowAll As Boolean, ByRef ReverseSort As Boolean, formTitle As String)
        'set the form up
        InitializeComponent()

        'Set TItle
        Me.Text = formTitle

        'set passsed in properties
        CheckBox1.Visible = AllowSort
        CheckBox2.Visible = ShowAll

        'load the dropdown
        For Each item As String In steList
            cbSites.Items.Add(item)
        Next

        Me.CenterToParent()
        Me.ShowDialog()

    End Sub

    Public Function getCheckedItems() As List(Of String)
        ' Returns the field itself, so changes made by the caller affect this form's list.
        Return _checkedItems
    End Function

    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click
        For Each item In chklstbxColumns.CheckedItems
            _checkedItems.Add(CStr(item))
        Next

        ' Setting DialogResult on a modal form closes it, which ends the ShowDialog call in the
        ' constructor.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub chkCheckAll_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkCheckAll.CheckedChanged
        Dim pos As Integer
        Dim lastItem As Integer

        ' Skipped when the item-check handler caused the change, otherwise clearing one item would
        ' clear every item. Each SetItemChecked below raises ItemCheck in turn.
        If Not _updatingCheckAll Then
            lastItem = chklstbxColumns.Items.Count - 1
            pos = 0

            While pos <= lastItem
                chklstbxColumns.SetItemChecked(pos, chkCheckAll.Checked)
                pos = pos + 1
            End While
        End If
    End Sub

    Private Sub chklstbxColumns_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles chklstbxColumns.ItemCheck
        'this function makes sure the "check all" box is checked when all are.  
        Dim total As Integer
        Dim itemCount As Integer
        Dim pos As Integer

        ' ItemCheck fires before the item's state changes, so the item being checked still reads
        ' as unchecked in the loop. A total of 1 means it was the last unchecked item: with 5
        ' items and 4 checked, checking the fifth gives a total of 1 and the check-all box turns
        ' on.
        If e.NewValue = CheckState.Checked AndAlso Not chkCheckAll.Checked Then
            total = 0
            itemCount = chklstbxColumns.Items.Count - 1
            pos = 0

            While pos <= itemCount
                If Not chklstbxColumns.GetItemChecked(pos) Then
                    total = total + 1
                End If
                pos = pos + 1
            End While

            chkCheckAll.Checked = total < 2
        ElseIf e.NewValue = CheckState.Unchecked AndAlso chkCheckAll.Checked Then
            ' The guard must be set before the change and cleared after it, so the check-all
            ' handler sees it only for this one update.
            _updatingCheckAll = True
            chkCheckAll.Checked = False
            _updatingCheckAll = False
        End If
    End Sub

    Private Sub frmDropdownCheckList_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        Dim thisform As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(thisform, True)

        'if no items to be checked, cancel
        If cbSites.Items.Count <= 0 Then
            ' With no sites the dialog is cancelled at once. Otherwise selecting index 0 raises
            ' SelectedIndexChanged, which loads the staff for the first site.
            DialogResult = DialogResult.Cancel
        Else
            cbSites.SelectedIndex = 0
        End If

        'set the dropdown listbox to be displayed IF there is more than one option availbale
        Me.SplitContainer1.Panel1Collapsed = cbSites.Items.Count <= 1

    End Sub

    ''' <summary>
    ''' Returns Nothing if reading availability fails. Otherwise it collects each StaffCode once, in
    ''' the order first seen; the Contains check makes this quadratic in the number of records.
    ''' </summary>
    Private Function convertPATtoList() As List(Of String)
        Dim stafList As List(Of String)
        Dim i As Integer
        If (_comodSerialise.ReadAvailability(Me, False, True, True) = False) Then
            Return Nothing
        End If

        'Get all the staff in the passed in .pat file and add to the list excluding duplicates
        stafList = New List(Of String)
        For i = 0 To _comodFiles.Avail.Count - 1
            If stafList.Contains(_comodFiles.Avail.Item(i).StaffCode) = False Then
                stafList.Add(_comodFiles.Avail.Item(i).StaffCode)
            End If
        Next
        Return stafList
    End Function

    ''' <summary>
    ''' Switches the session to the site picked in the dropdown, rereads its department settings,
    ''' then refills the checklist from that site's availability.
    ''' </summary>
    Public Sub polulateCheckboxes()
        Dim userName As String
        Dim installCode As String
        Dim chosenSite As clAccess.Site
        Dim server As String

        ' Connection work runs only when the selected site differs from the current default.
        ' Otherwise ShowNoMainSite is called, and the session is reset to the original username
        ' and the main site.
        If App.RosterHelpers.DefaultSiteName <> cbSites.SelectedItem Then
            server = _comodFiles.AppCredentials.Server
            userName = _comodFiles.AppCredentials.Username
            installCode = _comodFiles.AppCredentials.InstallCode

            ' At least 5 command-line arguments replace the stored credentials, since indexes 3 and
            ' 4 are read.
            If My.Application.CommandLineArgs.Count > 4 Then
                server = My.Application.CommandLineArgs(0)
                userName = My.Application.CommandLineArgs(3)
                installCode = My.Application.CommandLineArgs(4)
            End If

            ' The main site connects with the app or command-line credentials and False as the
            ' last argument; other sites use their own stored credentials and True.
            If cbSites.SelectedItem = _comodFiles.Access.MainSiteName Then
                StartupHelpers.StartupTasks.ConnectToSite(Nothing, server & "", _comodFiles.Paths(server & "", userName), userName, installCode, False)
                App.RosterHelpers.CurrentUsername = Cloud.Session.modSession.OrigUsername
                App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName
                _comodFiles.Avail = New clAvailability
                ' Departments are reread unless this location is a payroll bureau. They are copied
                ' as a clone into the settings only when set-up at site is allowed and the
                ' department list is in use.
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
                    _comodSerialise.ReadDepartments(Nothing, False, True, True)
                    If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                        If _comodFiles.Depts.Use Then
                            _comodFiles.GarviDex.Departments = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.Depts.Items)
                        End If
                    End If
                End If
            Else
                ' When the main site is listed first in the dropdown it has no entry in Sites, so
                ' indexes shift by one: with Main, A, B, choosing B at index 2 reads Sites(1).
                If cbSites.Items(0).ToString() = _comodFiles.Access.MainSiteName Then
                    chosenSite = _comodFiles.Access.Sites(cbSites.SelectedIndex - 1)
                Else
                    chosenSite = _comodFiles.Access.Sites(cbSites.SelectedIndex)
                End If
                StartupHelpers.StartupTasks.ConnectToSite(Nothing, chosenSite.Server & "", _comodFiles.Paths(chosenSite.Server & "", chosenSite.Username), chosenSite.Username, chosenSite.InstallCode, True)
                App.RosterHelpers.CurrentUsername = chosenSite.Username
                App.RosterHelpers.DefaultSiteName = chosenSite.Name
                ' Availability is replaced before the checklist reload reads it for the new site.
                _comodFiles.Avail = New clAvailability
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
                    _comodSerialise.ReadDepartments(Nothing, False, True, True)
                    If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                        If _comodFiles.Depts.Use Then
                            _comodFiles.GarviDex.Departments = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.Depts.Items)
                        End If
                    End If
                End If
            End If
        Else
            StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)
            App.RosterHelpers.CurrentUsername = Cloud.Session.modSession.OrigUsername
            App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName
            _comodFiles.Avail = New clAvailability
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
                _comodSerialise.ReadDepartments(Nothing, False, True, True)
                If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                    If _comodFiles.Depts.Use Then
                        _comodFiles.GarviDex.Departments = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.Depts.Items)
                    End If
                End If
            End If
        End If

        ' Cleared first so staff from the previously selected site do not remain.
        chklstbxColumns.Items.Clear()

        'load items into staff checklist
        Dim staffList As List(Of String)
        staffList = convertPATtoList()

        If staffList IsNot Nothing Then
            For Each staffCode As String In staffList
                chklstbxColumns.Items.Add(staffCode)
            Next
        End If

        ' An empty checklist, including one left empty by a failed availability read, shows a
        ' message and cancels the dialog.
        If chklstbxColumns.Items.Count < 1 Then
            MessageBox.modMessageBox.Show(Me, "Cleared Staff selection", "Staff Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub cbSites_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbSites.SelectedIndexChanged
        polulateCheckboxes()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub chkCheckAll_CheckedChanged_1(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' The result is discarded; the call only stores the box's current state in _allowSort.
        Sort()


    End Sub

    ''' <summary>
    ''' Reads the live box state, so the value reflects the user's choice after the dialog has
    ''' closed.
    ''' </summary>
    Public Function ShowAll() As Boolean
        _showAll = CheckBox2.Checked
        Return _showAll
    End Function
    Public Function Sort() As Boolean
        _allowSort = CheckBox1.Checked
        Return _allowSort
    End Function
    Private Sub CheckBox2_checkedChanged(sender As Object, e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ShowAll()
    End Sub
End Class

End Namespace
