' Lets the user pick a store from a list of site names, then switches the application's connection
' and roster defaults to that site. The constructor fills the combo box and shows the form
' modally, so the whole selection happens before the constructor returns. On load, an empty list
' cancels and a single entry accepts at once; otherwise the first entry is preselected. Pressing
' OK runs setSiteDetails, which connects to the chosen site, records its username and name as the
' roster defaults, and then rereads department settings.
Namespace WelroDex
Public Class frmStoreSelection

#Region "Form Controls / Intialise"
    Public Sub New(ByRef steList As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each Site As String In steList
            cboStore.Items.Add(Site)
        Next

        Me.CenterToParent()
        ' ShowDialog blocks here, so the form's DialogResult is already set by the time New
        ' returns to the caller.
        Me.ShowDialog()
    End Sub

#End Region

#Region "Form Control Events"

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        setSiteDetails()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' Setting DialogResult while the form is shown modally closes it, so with zero or one
        ' entries the user never sees the choice, and neither case calls setSiteDetails.
        Select Case (Me.cboStore.Items.Count)
            Case 0
                DialogResult = System.Windows.Forms.DialogResult.Cancel
            Case 1
                DialogResult = System.Windows.Forms.DialogResult.OK
            Case Else
                cboStore.SelectedIndex = 0
        End Select
    End Sub

#End Region

#Region "Form Functions"
    Private Sub setSiteDetails()
        Dim mSite As clAccess.Site
        Dim server As String
        Dim username As String
        Dim installCode As String
        Dim siteIndex As Integer

        ' Choosing the site that is already the default skips connecting and takes the else branch
        ' instead.
        If App.RosterHelpers.DefaultSiteName <> Me.cboStore.SelectedItem Then
            server = _comodFiles.AppCredentials.Server
            username = _comodFiles.AppCredentials.Username
            installCode = _comodFiles.AppCredentials.InstallCode

            ' Command-line arguments override stored credentials when there are at least five
            ' entries, since indexes 0, 3 and 4 are read.
            If My.Application.CommandLineArgs.Count > 4 Then
                server = My.Application.CommandLineArgs(0)
                username = My.Application.CommandLineArgs(3)
                installCode = My.Application.CommandLineArgs(4)
            End If

            If Me.cboStore.SelectedItem = _comodFiles.Access.MainSiteName Then
                'Set Main Site Information
                StartupHelpers.StartupTasks.ConnectToSite(Nothing, server & "working", _
                                _comodFiles.Paths(server & "working", username), username, _
                                      installCode, False)

                App.RosterHelpers.CurrentUsername = username
                App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName
            Else
                ' A result of -1 means the combo text matched no site, so the first entry in Sites
                ' is used instead.
                siteIndex = _comodFiles.Access.IndexOfSite(Me.cboStore.Text)
                If siteIndex <> -1 Then
                    mSite = _comodFiles.Access.Sites(siteIndex)
                Else
                    mSite = _comodFiles.Access.Sites(0)
                End If

                StartupHelpers.StartupTasks.ConnectToSite(Nothing, mSite.Server & "working", _
                        MyFilesPath(mSite), mSite.Username, mSite.InstallCode, True)

                App.RosterHelpers.CurrentUsername = mSite.Username
                App.RosterHelpers.DefaultSiteName = mSite.Name
            End If
        Else
            StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)

            App.RosterHelpers.CurrentUsername = Cloud.Session.modSession.OrigUsername
            App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName
        End If

        ' Departments are reread after every branch above unless this location is a payroll
        ' bureau. They are cloned into the settings only when departments may be set up at site
        ' and Depts.Use is set.
        If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            _comodSerialise.ReadDepartments(Nothing, False, True, True)

            If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                If _comodFiles.Depts.Use Then
                    _comodFiles.GarviDex.Departments = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.Depts.Items)
                End If
            End If
        End If

        Return
    End Sub

    ''' <summary>
    ''' Builds the files path the same way as the main-site branch: the site's server with "working"
    ''' appended, plus its username.
    ''' </summary>
    Private Function MyFilesPath(ByVal mSite As clAccess.Site) As String
        Return _comodFiles.Paths(mSite.Server & "working", mSite.Username)
    End Function

#End Region

End Class
End Namespace
