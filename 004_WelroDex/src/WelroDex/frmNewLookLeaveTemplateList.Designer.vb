Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookLeaveTemplateList
    Inherits System.Windows.Forms.Form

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlFutureRosters = New System.Windows.Forms.Panel()
        Me.pnlFutureContainer = New System.Windows.Forms.Panel()
        Me.pnlFutureItemHeading = New System.Windows.Forms.Panel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.pnlFutureMainHeading = New System.Windows.Forms.Panel()
        Me.NewLabel7 = New WelroDex.NewLabel()
        Me.pnlFutureContainer.SuspendLayout()
        Me.pnlFutureItemHeading.SuspendLayout()
        Me.pnlFutureMainHeading.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFutureRosters
        '
        Me.pnlFutureRosters.AutoScroll = True
        Me.pnlFutureRosters.BackColor = System.Drawing.Color.FromArgb(30, 129, 194)
        Me.pnlFutureRosters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFutureRosters.Location = New System.Drawing.Point(0, 118)
        Me.pnlFutureRosters.Name = Global.StringTable.StringTable.GetMessageText(877600)
        Me.pnlFutureRosters.Size = New System.Drawing.Size(986, 442)
        Me.pnlFutureRosters.TabIndex = 9
        '
        'pnlFutureContainer
        '
        Me.pnlFutureContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFutureContainer.Controls.Add(Me.pnlFutureRosters)
        Me.pnlFutureContainer.Controls.Add(Me.pnlFutureItemHeading)
        Me.pnlFutureContainer.Controls.Add(Me.pnlFutureMainHeading)
        Me.pnlFutureContainer.Location = New System.Drawing.Point(16, 17)
        Me.pnlFutureContainer.Name = Global.StringTable.StringTable.GetMessageText(877636)
        Me.pnlFutureContainer.Size = New System.Drawing.Size(986, 560)
        Me.pnlFutureContainer.TabIndex = 12
        '
        'pnlFutureItemHeading
        '
        Me.pnlFutureItemHeading.BackColor = System.Drawing.Color.White
        Me.pnlFutureItemHeading.Controls.Add(Me.NewLabel1)
        Me.pnlFutureItemHeading.Controls.Add(Me.NewLabel3)
        Me.pnlFutureItemHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFutureItemHeading.Location = New System.Drawing.Point(0, 71)
        Me.pnlFutureItemHeading.Name = Global.StringTable.StringTable.GetMessageText(877676)
        Me.pnlFutureItemHeading.Size = New System.Drawing.Size(986, 47)
        Me.pnlFutureItemHeading.TabIndex = 8
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(28, 13)
        Me.NewLabel1.Name = Global.StringTable.StringTable.GetMessageText(35434)
        Me.NewLabel1.Size = New System.Drawing.Size(60, 22)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = Global.StringTable.StringTable.GetMessageText(29224)
        '
        'NewLabel3
        '
        Me.NewLabel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(882, 13)
        Me.NewLabel3.Name = Global.StringTable.StringTable.GetMessageText(631554)
        Me.NewLabel3.Size = New System.Drawing.Size(69, 22)
        Me.NewLabel3.TabIndex = 4
        Me.NewLabel3.Text = Global.StringTable.StringTable.GetMessageText(877720)
        '
        'pnlFutureMainHeading
        '
        Me.pnlFutureMainHeading.BackColor = System.Drawing.Color.FromArgb(31, 46, 55)
        Me.pnlFutureMainHeading.Controls.Add(Me.NewLabel7)
        Me.pnlFutureMainHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFutureMainHeading.Location = New System.Drawing.Point(0, 0)
        Me.pnlFutureMainHeading.Name = Global.StringTable.StringTable.GetMessageText(877738)
        Me.pnlFutureMainHeading.Size = New System.Drawing.Size(986, 71)
        Me.pnlFutureMainHeading.TabIndex = 7
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 15.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.ForeColor = System.Drawing.Color.White
        Me.NewLabel7.Location = New System.Drawing.Point(25, 23)
        Me.NewLabel7.Name = Global.StringTable.StringTable.GetMessageText(636184)
        Me.NewLabel7.Size = New System.Drawing.Size(190, 27)
        Me.NewLabel7.TabIndex = 9
        Me.NewLabel7.Text = Global.StringTable.StringTable.GetMessageText(877782)
        '
        'frmNewLookLeaveTemplateList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(30, 129, 194)
        Me.ClientSize = New System.Drawing.Size(1018, 594)
        Me.Controls.Add(Me.pnlFutureContainer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = Global.StringTable.StringTable.GetMessageText(877816)
        Me.Text = Global.StringTable.StringTable.GetMessageText(877816)
        Me.pnlFutureContainer.ResumeLayout(False)
        Me.pnlFutureItemHeading.ResumeLayout(False)
        Me.pnlFutureItemHeading.PerformLayout()
        Me.pnlFutureMainHeading.ResumeLayout(False)
        Me.pnlFutureMainHeading.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlFutureRosters As System.Windows.Forms.Panel
    Friend WithEvents pnlFutureContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlFutureItemHeading As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents NewLabel3 As WelroDex.NewLabel
    Friend WithEvents pnlFutureMainHeading As System.Windows.Forms.Panel
    Friend WithEvents NewLabel7 As WelroDex.NewLabel
End Class
End Namespace
