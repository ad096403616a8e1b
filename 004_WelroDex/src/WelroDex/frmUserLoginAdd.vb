' A modal dialog that collects an email address, display name and password for a login entry,
' checks them, and hands them back through the public ret fields. The caller builds it with the
' public constructor, which runs Initialise to pick a mode, shows it, and then reads retCancelled
' before using the other ret values. In system-engineer mode the password row is hidden and every
' check is skipped. In edit mode the email is locked and a password is required. With neither flag
' set the form adds a new entry. OK and Enter in the email or password box all run the same
' ProcessOK path.
Namespace WelroDex
Public Class frmUserLoginAdd

    Private ForSysEngineer As Boolean = False
    Private ForEdit As Boolean = False

    ''' <summary>
    ''' Holds the address being edited, so the duplicate scan in ProcessOK can skip that entry. It
    ''' stays empty outside edit mode.
    ''' </summary>
    Private FixEmail As String = ""

    Public retEmail As String
    Public retDisplayName As String
    Public retPassword As String
    ''' <summary>
    ''' Starts as True, so closing through Cancel or the window frame reports a cancel. Only a
    ''' ProcessOK call that passes every check sets it to False.
    ''' </summary>
    Public retCancelled As Boolean = True

    ''' <summary>
    ''' Builds the controls without running Initialise, so both mode flags stay False and no fields
    ''' are filled in.
    ''' </summary>
    Protected Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub New(ByVal ForSysEngineer As Boolean, ByVal ForEdit As Boolean, ByVal EditDisplayName As String, ByVal EditEmailAddress As String)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Initialise(ForSysEngineer, ForEdit, EditDisplayName, EditEmailAddress)

    End Sub
    ''' <summary>
    ''' If both flags are True, the system-engineer branch wins and the edit values are ignored.
    ''' With neither flag set, the controls keep their designer defaults.
    ''' </summary>
    Public Sub Initialise(ByVal ForSysEngineer As Boolean, ByVal ForEdit As Boolean, ByVal EditDisplayName As String, ByVal EditEmailAddress As String)

        Me.ForSysEngineer = ForSysEngineer
        Me.ForEdit = ForEdit

        If Me.ForSysEngineer Then
            Me.Text = ""
            lblDisplayName.Text = "" & If(AppSettings.ControlHelpers.CaptureInProgress, "", "")
            txtDisplay.Width = 68
            lblAtBridaTo.Visible = True
            lblEmailAddress.Text = "" & If(AppSettings.ControlHelpers.CaptureInProgress, "", "")
            txtEmail.UseSystemPasswordChar = True
            lblPassword.Visible = False
            txtPassword.Visible = False
        ElseIf ForEdit Then
            Me.Text = "Edit User Login"

            FixEmail = EditEmailAddress

            txtDisplay.Text = EditDisplayName
            txtEmail.Text = EditEmailAddress
            ' The email box is disabled because FixEmail, taken from this address, is what
            ' identifies the entry during the duplicate scan.
            txtEmail.Enabled = False
            lblPassword.Visible = True
            txtPassword.Visible = True
        End If

    End Sub
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ProcessOK()
    End Sub

    Private Sub ProcessOK()
        Dim DisplayName As String
        Dim Password As String
        Dim sEmail As String

        Dim indUser As Integer

        If Me.ForSysEngineer Then
            sEmail = txtEmail.Text
        Else
            sEmail = txtEmail.Text.Trim.ToLower
        End If

        DisplayName = txtDisplay.Text.Trim
        Password = txtPassword.Text.Trim

        ' In system-engineer mode no validation runs, so any input, even empty, is returned.
        If Not Me.ForSysEngineer Then
            If DisplayName = "" Then
                txtDisplay.Focus()
                txtDisplay.SelectAll()
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please specify a user name to use for the login.", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            ' A password is only required when editing. In add mode an empty password is accepted.
            If Me.ForEdit Then
                If Password = "" Then
                    txtPassword.Focus()
                    txtPassword.SelectAll()
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please specify a password to use for the login.", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            End If

            If Not _comodMain.CheckEmailAddress(sEmail, False) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The email address provided does not look like a valid email address.", MsgBoxStyle.OkOnly, Nothing)
                txtEmail.Focus()
                txtEmail.SelectAll()
                Exit Sub
            End If

            If _comodMain.gbTestingMode = False Then
                If sEmail.EndsWith("@") Then
                    If Not sEmail.EndsWith("bridato.com") AndAlso Not sEmail.EndsWith("") Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The email address provided must be a BridaTo email address. Email address must end with - bridato.com", MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If
                End If
            End If

            For indUser = 0 To (_comodFiles.LocOpts.APILogins.Count - 1)
                If Me.ForEdit Then
                    If _comodFiles.LocOpts.APILogins(indUser).Email = FixEmail Then
                        Continue For
                    End If
                End If
                If _comodFiles.LocOpts.APILogins(indUser).DisplayName.ToUpper = DisplayName.ToUpper Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Another user is already using this name. Please choose a different user name.", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
                If _comodFiles.LocOpts.APILogins(indUser).Email = sEmail Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Email address is already in use by " & _comodFiles.LocOpts.APILogins(indUser).DisplayName & ". Please choose a different email address.", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            Next
        End If

        ' The results are written only after every check has passed, and the caller reads them
        ' once the form closes.
        retEmail = sEmail
        retDisplayName = DisplayName
        retPassword = Password

        retCancelled = False

        Me.Close()

    End Sub

    Private Sub txtEmail_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtEmail.KeyPress
        ' Edit mode ignores Enter here because the email box is disabled. Otherwise Enter submits,
        ' and marking it Handled stops the key from reaching the text box.
        If Me.ForEdit Then Exit Sub
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            ProcessOK()
        End If
    End Sub

    Private Sub txtPassword_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
        If e.KeyChar = Chr(System.Windows.Forms.Keys.Enter) Then
            e.Handled = True
            ProcessOK()
        End If
    End Sub
End Class
End Namespace
