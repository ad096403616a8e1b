' Collects a site's display name, server, username and install code in a dialog, and hands the
' result back through retSite and retCancelled. The constructor decides the mode: a list of
' existing names opens add mode, while an existing Site opens edit mode, where only a new install
' code can be typed. OK checks the name, then calls ConnectToSite, and fills retSite only when
' that call succeeds. When the form is shown, a user who is not a system engineer gets a message
' and the dialog closes as cancelled.
Option Explicit On
Option Strict On

Namespace WelroDex
Partial Public Class frmAddSite

    Public retSite As clAccess.Site
    ''' <summary>
    ''' Stays True unless an OK path completes, so Cancel, closing the window and the engineer check
    ''' all report a cancel.
    ''' </summary>
    Public retCancelled As Boolean = True
    Private EditMode As Boolean = False
    Protected mExistingSiteNames As List(Of String)

#Region " Constructors/Dispose "

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' Name and username are copied in for display, and mtbCode is cleared so a new code must be
    ''' entered; the old code goes to txtOldInsCode for reference.
    ''' </summary>
    Public Sub New(ByRef EditThisEntry As clAccess.Site)

        ' This call is required by the designer.
        InitializeComponent()

        ' With an empty list, the duplicate check in btnOK never matches, so the entry's own name
        ' is not rejected.
        mExistingSiteNames = New List(Of String)

        Me.EditMode = True

        txtDisplayName.Text = EditThisEntry.Name
        cboServer.Text = "unallocated"
        mtbUsername.Text = EditThisEntry.Username
        txtOldInsCode.Text = EditThisEntry.InstallCode
        mtbCode.Text = ""

        retSite = EditThisEntry

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal ExistingSiteNames As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        mExistingSiteNames = ExistingSiteNames

        cboServer.Text = "unallocated"

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim site As String
        Dim i As Integer

        site = txtDisplayName.Text.Trim()

        If site = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Must have site name.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        'Check if Site existing
        For i = 0 To (mExistingSiteNames.Count - 1)
            ' Both sides are upper-cased, so "Main" and "MAIN" clash. Only the typed name was
            ' trimmed, not the stored names.
            If site.ToUpper = mExistingSiteNames(i).ToUpper Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "This name exists already", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        Next

        If Not EditMode Then

            ' The server text gets "_" appended, so "unallocated" becomes "unallocated_", both as
            ' the site key and for the Paths lookup. On failure the form stays open and retSite
            ' stays unset.
            If StartupHelpers.StartupTasks.ConnectToSite(Me, cboServer.Text & "_", _comodFiles.Paths(cboServer.Text & "_", GetUsername()), GetUsername(), GetInstallCode(), True) Then
                StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)
                retSite = New clAccess.Site
                retSite.Name = site
                retSite.Server = cboServer.Text
                retSite.Username = GetUsername()
                retSite.InstallCode = GetInstallCode()
                retCancelled = False
                Me.Close()
            End If

        Else

            ' A failed connection keeps the dialog open. On success only InstallCode changes on
            ' retSite, and name, server and username stay as they were.
            If Not StartupHelpers.StartupTasks.ConnectToSite(Me, cboServer.Text & "_", _comodFiles.Paths(cboServer.Text & "_", GetUsername()), GetUsername(), GetInstallCode(), True) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Cannot create this site - the path already exists. Try giving it a different name.", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)
            retSite.InstallCode = GetInstallCode()
            retCancelled = False
            Me.Close()

        End If

    End Sub

    Private Sub frmAddSite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        End If

    End Sub


    Protected Overridable Sub SetUsername(ByVal Username As String)

        mtbUsername.Text = Username

    End Sub

    Protected Overridable Sub SetInstallCode(ByVal InstallCode As String)

        txtOldInsCode.Text = InstallCode

    End Sub

    ''' <summary>
    ''' The username is trimmed, but GetInstallCode returns mtbCode's text untrimmed.
    ''' </summary>
    Protected Overridable Function GetUsername() As String

        Return mtbUsername.Text.Trim()

    End Function

    Protected Overridable Function GetInstallCode() As String

        Return mtbCode.Text

    End Function

    Protected Overridable Function MaskFull() As Boolean

        Return mtbCode.MaskFull

    End Function

    Protected Overridable Sub SetFocusOnUsername()

        mtbUsername.Focus()

    End Sub

    Protected Overridable Sub SetFocusOnInstallCode()

        mtbCode.Focus()

    End Sub

    Private Sub frmAddSite_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        ' Edit mode locks the identifying fields, and the old code is hidden while AppSettings
        ' reports a capture in progress.
        If Not Me.EditMode Then
            Me.lblold.Visible = False
            Me.txtOldInsCode.Visible = False
        Else
            Me.txtDisplayName.Enabled = False
            Me.cboServer.Enabled = False
            Me.mtbUsername.Enabled = False
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                Me.lblold.Visible = True
                Me.txtOldInsCode.Visible = True
            End If
        End If

        ' Reached in add mode and in edit mode alike.
        If Not _comodFiles.Access.IsSystemEngineer Then
            ' This runs after the form is already visible, and it sets retCancelled to True again
            ' so the caller sees a cancel whatever happened before.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Only system engineers can create sites.", MsgBoxStyle.OkOnly, Nothing)
            Me.retCancelled = True
            Me.Close()
            Exit Sub
        End If

    End Sub

End Class
End Namespace
