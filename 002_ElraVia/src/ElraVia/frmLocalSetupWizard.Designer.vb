Namespace ElraVia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmLocalSetupWizard
    Inherits Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' Set by the constructor before InitializeComponent: Cancelled stays True unless the wizard is
    ' finished, nWizardPage is the page shown (1 the setup page, 2 the submit page).
    Friend Cancelled As Boolean
    Friend nWizardPage As Integer
    Friend cLoword As Integer
    Friend nCountdownSeconds As Integer

    Friend WithEvents pnlSetupPage As System.Windows.Forms.Panel
    Friend WithEvents pnlSubmitPage As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents radPassword As System.Windows.Forms.RadioButton
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnSetPassword As System.Windows.Forms.Button
    Friend WithEvents grpSubmitToDB As System.Windows.Forms.GroupBox
    Friend WithEvents grpSubmitToPayroll As System.Windows.Forms.GroupBox
    Friend WithEvents grpSubmitToFile As System.Windows.Forms.GroupBox
    Friend WithEvents grpSubmitToHeadOffice As System.Windows.Forms.GroupBox
    Friend WithEvents grpExportToFolder As System.Windows.Forms.GroupBox
    Friend WithEvents grpEmail As System.Windows.Forms.GroupBox
    Friend WithEvents pnlFileOptions As System.Windows.Forms.Panel
    Friend WithEvents chkFileOptions As System.Windows.Forms.CheckBox
    Friend WithEvents pnlExportFolder As System.Windows.Forms.Panel
    Friend WithEvents btnSubmitToLoc As System.Windows.Forms.Button
    Friend WithEvents btnSubmitNow As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlSetupPage = New System.Windows.Forms.Panel()
        Me.pnlSubmitPage = New System.Windows.Forms.Panel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.radPassword = New System.Windows.Forms.RadioButton()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox()
        Me.btnSetPassword = New System.Windows.Forms.Button()
        Me.grpSubmitToDB = New System.Windows.Forms.GroupBox()
        Me.grpSubmitToPayroll = New System.Windows.Forms.GroupBox()
        Me.grpSubmitToFile = New System.Windows.Forms.GroupBox()
        Me.grpSubmitToHeadOffice = New System.Windows.Forms.GroupBox()
        Me.grpExportToFolder = New System.Windows.Forms.GroupBox()
        Me.grpEmail = New System.Windows.Forms.GroupBox()
        Me.pnlFileOptions = New System.Windows.Forms.Panel()
        Me.chkFileOptions = New System.Windows.Forms.CheckBox()
        Me.pnlExportFolder = New System.Windows.Forms.Panel()
        Me.btnSubmitToLoc = New System.Windows.Forms.Button()
        Me.btnSubmitNow = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.pnlSetupPage.SuspendLayout()
        Me.pnlSubmitPage.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.grpSubmitToFile.SuspendLayout()
        Me.grpExportToFolder.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSetupPage
        '
        Me.pnlSetupPage.Controls.Add(Me.radPassword)
        Me.pnlSetupPage.Controls.Add(Me.txtPassword)
        Me.pnlSetupPage.Controls.Add(Me.txtConfirmPassword)
        Me.pnlSetupPage.Controls.Add(Me.btnSetPassword)
        Me.pnlSetupPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSetupPage.Name = "pnlSetupPage"
        Me.radPassword.Location = New System.Drawing.Point(16, 16)
        Me.radPassword.Size = New System.Drawing.Size(300, 20)
        Me.radPassword.Name = "radPassword"
        Me.txtPassword.Location = New System.Drawing.Point(32, 44)
        Me.txtPassword.Size = New System.Drawing.Size(200, 20)
        Me.txtPassword.UseSystemPasswordChar = True
        Me.txtPassword.Name = "txtPassword"
        Me.txtConfirmPassword.Location = New System.Drawing.Point(32, 72)
        Me.txtConfirmPassword.Size = New System.Drawing.Size(200, 20)
        Me.txtConfirmPassword.UseSystemPasswordChar = True
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        Me.btnSetPassword.Location = New System.Drawing.Point(240, 70)
        Me.btnSetPassword.Size = New System.Drawing.Size(100, 24)
        Me.btnSetPassword.Name = "btnSetPassword"
        '
        'pnlSubmitPage
        '
        Me.grpSubmitToFile.Controls.Add(Me.chkFileOptions)
        Me.grpSubmitToFile.Controls.Add(Me.pnlFileOptions)
        Me.chkFileOptions.Location = New System.Drawing.Point(12, 20)
        Me.chkFileOptions.Size = New System.Drawing.Size(300, 20)
        Me.chkFileOptions.Name = "chkFileOptions"
        Me.pnlFileOptions.Location = New System.Drawing.Point(12, 44)
        Me.pnlFileOptions.Size = New System.Drawing.Size(420, 30)
        Me.pnlFileOptions.Name = "pnlFileOptions"
        Me.grpExportToFolder.Controls.Add(Me.pnlExportFolder)
        Me.grpExportToFolder.Controls.Add(Me.btnSubmitToLoc)
        Me.pnlExportFolder.Location = New System.Drawing.Point(12, 20)
        Me.pnlExportFolder.Size = New System.Drawing.Size(300, 30)
        Me.pnlExportFolder.Name = "pnlExportFolder"
        Me.btnSubmitToLoc.Location = New System.Drawing.Point(320, 22)
        Me.btnSubmitToLoc.Size = New System.Drawing.Size(110, 24)
        Me.btnSubmitToLoc.Visible = False
        Me.btnSubmitToLoc.Name = "btnSubmitToLoc"
        Me.grpSubmitToDB.Name = "grpSubmitToDB"
        Me.grpSubmitToPayroll.Name = "grpSubmitToPayroll"
        Me.grpSubmitToFile.Name = "grpSubmitToFile"
        Me.grpSubmitToHeadOffice.Name = "grpSubmitToHeadOffice"
        Me.grpExportToFolder.Name = "grpExportToFolder"
        Me.grpEmail.Name = "grpEmail"
        Me.grpEmail.Visible = False
        Me.grpExportToFolder.Visible = False
        ' The groups stack from the top in the order the constructor shows them.
        For Each grp As System.Windows.Forms.GroupBox In New System.Windows.Forms.GroupBox() {Me.grpEmail, Me.grpSubmitToHeadOffice, Me.grpExportToFolder, Me.grpSubmitToFile, Me.grpSubmitToPayroll, Me.grpSubmitToDB}
            grp.Dock = System.Windows.Forms.DockStyle.Top
            grp.Height = 84
            Me.pnlSubmitPage.Controls.Add(grp)
        Next
        Me.pnlSubmitPage.AutoScroll = True
        Me.pnlSubmitPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSubmitPage.Name = "pnlSubmitPage"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnSubmitNow)
        Me.pnlButtons.Controls.Add(Me.btnNext)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Height = 40
        Me.pnlButtons.Name = "pnlButtons"
        Me.btnSubmitNow.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnSubmitNow.Location = New System.Drawing.Point(250, 8)
        Me.btnSubmitNow.Size = New System.Drawing.Size(100, 24)
        Me.btnSubmitNow.Enabled = False
        Me.btnSubmitNow.Name = "btnSubmitNow"
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnNext.Location = New System.Drawing.Point(360, 8)
        Me.btnNext.Size = New System.Drawing.Size(100, 24)
        Me.btnNext.Name = "btnNext"
        '
        'frmLocalSetupWizard
        '
        Me.ClientSize = New System.Drawing.Size(470, 420)
        Me.Controls.Add(Me.pnlSubmitPage)
        Me.Controls.Add(Me.pnlSetupPage)
        Me.Controls.Add(Me.pnlButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmLocalSetupWizard"
        Me.pnlSetupPage.ResumeLayout(False)
        Me.pnlSubmitPage.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.grpSubmitToFile.ResumeLayout(False)
        Me.grpExportToFolder.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Shows the wizard page that nWizardPage names: 1 the setup (password) page, 2 the submit page,
    ''' whose Submit button the constructor has enabled by then.
    ''' </summary>
    Private Sub SetupWizardPages()
        pnlSetupPage.Visible = (nWizardPage = 1)
        pnlSubmitPage.Visible = (nWizardPage = 2)
        btnSubmitNow.Visible = btnSubmitNow.Enabled
    End Sub

End Class
End Namespace
