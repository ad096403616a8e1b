' Shows a modal dialog for picking a site, a roster and, optionally, a department, then exposes
' the choice through public fields. The constructor fills the lists and opens the dialog itself,
' so the fields are ready when New returns. Load selects the first site, which calls
' polulateOtherDropdowns: it connects to that site, refreshes shared settings and departments, and
' reloads the roster and department lists. Picking a department decides whether the print checkbox
' is offered. The OK button checks the selections before closing.
Imports App

Namespace WelroDex
Public Class frmMultipleDropdownList
    ''' <summary>
    ''' Output fields; they are written only when the OK button passes its checks, so after Cancel
    ''' they keep their earlier values.
    ''' </summary>
    Public selectedRst As String
    Public selectedDept As String
    Public printOption As Boolean
    ''' <summary>
    ''' Holds showOptions from the constructor, because the department handler and Shown need it
    ''' after construction.
    ''' </summary>
    Dim showPrint As Boolean = False

    ''' <summary>
    ''' The form calls ShowDialog itself, so New blocks until the user closes the dialog, and the
    ''' caller reads the public fields afterwards.
    ''' </summary>
    Sub New(ByRef steList As List(Of String), ByRef rstList As List(Of String), formTitle As String, ByRef selectedRst As String, ByRef selectedDept As String, ByRef byDept As Boolean, showOptions As Boolean, Optional OnlyIncludeVisible As Boolean = False, Optional OnlyIncludeText As String = "")

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = formTitle
        ComboBox3.Visible = byDept
        Label3.Visible = byDept

        For Each sit In steList
            Me.ComboBox1.Items.Add(sit)
        Next

        For Each rst In rstList
            ComboBox2.Items.Add(rst)
        Next

        ' Only the "**ALL**" entry is added here; the real department names are added when a site
        ' is selected during Load.
        ComboBox3.Items.Add("**ALL**")
        showPrint = showOptions

        Me.chkOnlyInclude.Visible = OnlyIncludeVisible

        If OnlyIncludeText <> "" Then
            Me.chkOnlyInclude.Text = OnlyIncludeText
        End If

        Me.ShowDialog()
    End Sub

    Private Sub frmMultipleDropdownList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Load has already selected a site, which selects "**ALL**" and sets chkOption visibility
        ' from showPrint; this line applies showPrint again.
        Me.chkOption.Visible = showPrint
        ' The form is moved far off-screen while it is skinned and fitted, then moved back by the
        ' same 10000 pixels.
        Me.Left = Me.Left - 10000
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.Left = Me.Left + 10000
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' An unselected combo returns Nothing, and VB's = treats Nothing as equal to "", so an
        ' empty selection shows a message and leaves the dialog open.
        If Me.ComboBox2.SelectedItem = "" Then
            MessageBox.Show(Me, "Select a site before trying to print!")
        ElseIf Me.ComboBox3.SelectedItem = "" Then
            MessageBox.Show(Me, "Select a roster before trying to print!")
        Else
            selectedDept = CStr(Me.ComboBox3.SelectedItem)
            selectedRst = CStr(Me.ComboBox2.SelectedItem)
            printOption = Me.chkOption.Checked
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Connects to the selected site and reloads the roster and department lists; the shared
    ''' settings and connection stay switched after the dialog closes.
    ''' </summary>
    Public Sub polulateOtherDropdowns()
        'called when site selection changes
        Dim svr As String
        Dim ste As String
        Dim sty As String
        Dim stc As clAccess.Site
        Dim m As Integer
        Dim rsts As List(Of String)
        Dim thisSiteSettings As clGarviDexSettings

        ' Copies the current settings first, so the last branch can restore them after
        ' ShowNoMainSite.
        thisSiteSettings = Clone(Of clGarviDexSettings)(GarviDex)

        If RosterHelpers.DefaultSiteName <> ComboBox1.SelectedItem Then
            svr = AppCredentials.Server
            ste = AppCredentials.Username
            sty = AppCredentials.InstallCode

            ' At least five command-line arguments override the credentials, because indices 3 and
            ' 4 are read.
            If My.Application.CommandLineArgs.Count > 4 Then
                svr = My.Application.CommandLineArgs(0)
                ste = My.Application.CommandLineArgs(3)
                sty = My.Application.CommandLineArgs(4)
            End If

            If Me.ComboBox1.SelectedItem = Access.MainSiteName Then
                StartupHelpers.StartupTasks.ConnectToSite(Nothing, svr & "\rosters", Paths(svr & "\rosters", ste), ste, sty, False)
                RosterHelpers.CurrentUsername = ste
                RosterHelpers.DefaultSiteName = Access.MainSiteName

                If Not GarviDex.ThisLocationIsPayrollBureau Then
                    ReadDepartments(Nothing, False, True, True)
                    If GarviDex.DepartmentOption = enmDeptOptions.ALLOW_SETUP_AT_SITE AndAlso Depts.Use Then
                        GarviDex.Departments = Clone(Of clGarviDexSettings.clDepartments)(Depts.Items)
                    End If
                End If

            Else
                ' When the main site is listed first, Access.Sites lacks that entry, so the index
                ' shifts by one. Example: items [Main, A, B] with B selected (index 2) gives
                ' Access.Sites(1).
                If ComboBox1.Items(0).ToString() = Access.MainSiteName Then
                    stc = Access.Sites(Me.ComboBox1.SelectedIndex - 1)
                Else
                    m = Access.IndexOfSite(CStr(Me.ComboBox1.SelectedItem))
                    ' An unknown site name ends the method early, so the roster and department
                    ' lists keep their previous contents.
                    If m = -1 Then
                        Exit Sub
                    End If
                    stc = Access.Sites(m)
                End If

                StartupHelpers.StartupTasks.ConnectToSite(Nothing, stc.Server & "\rosters", Paths(stc.Server & "\rosters", stc.Username), stc.Username, stc.InstallCode, False)
                RosterHelpers.CurrentUsername = stc.Username
                RosterHelpers.DefaultSiteName = stc.Name

                If Not GarviDex.ThisLocationIsPayrollBureau Then
                    ReadDepartments(Nothing, False, True, True)
                    If GarviDex.DepartmentOption = enmDeptOptions.ALLOW_SETUP_AT_SITE AndAlso Depts.Use Then
                        GarviDex.Departments = Clone(Of clGarviDexSettings.clDepartments)(Depts.Items)
                    End If
                End If
            End If

        Else
            ' Reached when the selection already equals RosterHelpers.DefaultSiteName; it switches
            ' back to the main site and restores the settings copied at the start.
            StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)
            RosterHelpers.CurrentUsername = Cloud.Session.modSession.OrigUsername
            RosterHelpers.DefaultSiteName = Access.MainSiteName
            GarviDex = Clone(Of clGarviDexSettings)(thisSiteSettings)

            If Not GarviDex.ThisLocationIsPayrollBureau Then
                ReadDepartments(Nothing, False, True, True)
                If GarviDex.DepartmentOption = enmDeptOptions.ALLOW_SETUP_AT_SITE AndAlso Depts.Use Then
                    GarviDex.Departments = Clone(Of clGarviDexSettings.clDepartments)(Depts.Items)
                End If
            End If
        End If

        ComboBox2.Items.Clear()

        'get the list of rosters that are available to load at the sites rosters directory
        rsts = GetRosterFileDates(Me, Date.MinValue, False, False, False, True, Nothing, True, False, Nothing)
        If rsts.Count <> -1 Then
            For Each r In rsts
                Me.ComboBox2.Items.Add(r)
            Next
        End If

        Me.ComboBox3.Items.Clear()
        ' "**ALL**" is always index 0, so the selection below picks it and fires the department
        ' handler, which sets the print checkbox.
        Me.ComboBox3.Items.Add("**ALL**")
        For Each d In Depts.Items
            Me.ComboBox3.Items.Add(d.Name)
        Next

        If Me.ComboBox2.Items.Count > 0 Then
            Me.ComboBox2.SelectedIndex = 0
        End If

        If Me.ComboBox3.Items.Count > 0 Then
            Me.ComboBox3.SelectedIndex = 0
        End If

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        polulateOtherDropdowns()
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' The print option is offered only for "**ALL**"; it is also unchecked here, so
        ' printOption comes back False for a single department.
        If Me.ComboBox3.Text <> CStr("**ALL**") Then
            Me.chkOption.Checked = False
            Me.chkOption.Visible = False
        Else
            Me.chkOption.Visible = showPrint
        End If
    End Sub

    Private Sub SplitContainer1_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterCancelEventArgs) Handles SplitContainer1.SplitterMoving
        ' Cancelling every move keeps the splitter fixed.
        e.Cancel = True
    End Sub

    Private Sub frmMultipleDropdownList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.ComboBox1.Items.Count > 0 Then
            ' Setting the index fires ComboBox1_SelectedIndexChanged, which loads the other two
            ' lists before the form first appears.
            Me.ComboBox1.SelectedIndex = 0
        End If

        If Me.ComboBox1.Items.Count = 1 Then
            ' With only one site there is nothing to choose, so the site panel is hidden.
            SplitContainer1.Panel1Collapsed = True
        End If
    End Sub
End Class



End Namespace
