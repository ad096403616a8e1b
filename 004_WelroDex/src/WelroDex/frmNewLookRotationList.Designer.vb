Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookRotationList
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

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.pnlFutureContainer = New System.Windows.Forms.Panel()
    Me.pnlFutureRosters = New System.Windows.Forms.Panel()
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
    'pnlFutureContainer
    '
    Me.pnlFutureContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pnlFutureContainer.Controls.Add(Me.pnlFutureRosters)
    Me.pnlFutureContainer.Controls.Add(Me.pnlFutureItemHeading)
    Me.pnlFutureContainer.Controls.Add(Me.pnlFutureMainHeading)
    Me.pnlFutureContainer.Location = New System.Drawing.Point(16, 16)
    Me.pnlFutureContainer.Name = "pnlFutureContainer"
    Me.pnlFutureContainer.Size = New System.Drawing.Size(986, 560)
    Me.pnlFutureContainer.TabIndex = 11
    '
    'pnlFutureRosters
    '
    Me.pnlFutureRosters.AutoScroll = True
    Me.pnlFutureRosters.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
    Me.pnlFutureRosters.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlFutureRosters.Location = New System.Drawing.Point(0, 118)
    Me.pnlFutureRosters.Name = "pnlFutureRosters"
    Me.pnlFutureRosters.Size = New System.Drawing.Size(986, 442)
    Me.pnlFutureRosters.TabIndex = 9
    '
    'pnlFutureItemHeading
    '
    Me.pnlFutureItemHeading.BackColor = System.Drawing.Color.White
    Me.pnlFutureItemHeading.Controls.Add(Me.NewLabel1)
    Me.pnlFutureItemHeading.Controls.Add(Me.NewLabel3)
    Me.pnlFutureItemHeading.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlFutureItemHeading.Location = New System.Drawing.Point(0, 71)
    Me.pnlFutureItemHeading.Name = "pnlFutureItemHeading"
    Me.pnlFutureItemHeading.Size = New System.Drawing.Size(986, 47)
    Me.pnlFutureItemHeading.TabIndex = 8
    '
    'NewLabel1
    '
    Me.NewLabel1.AutoSize = True
    Me.NewLabel1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
    Me.NewLabel1.Location = New System.Drawing.Point(28, 13)
    Me.NewLabel1.Name = "NewLabel1"
    Me.NewLabel1.Size = New System.Drawing.Size(60, 22)
    Me.NewLabel1.TabIndex = 0
    Me.NewLabel1.Text = "Week 1"
    '
    'NewLabel3
    '
    Me.NewLabel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.NewLabel3.AutoSize = True
    Me.NewLabel3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
    Me.NewLabel3.Location = New System.Drawing.Point(882, 13)
    Me.NewLabel3.Name = "NewLabel3"
    Me.NewLabel3.Size = New System.Drawing.Size(69, 22)
    Me.NewLabel3.TabIndex = 4
    Me.NewLabel3.Text = "16/12/14"
    '
    'pnlFutureMainHeading
    '
    Me.pnlFutureMainHeading.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(55, Byte), Integer))
    Me.pnlFutureMainHeading.Controls.Add(Me.NewLabel7)
    Me.pnlFutureMainHeading.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlFutureMainHeading.Location = New System.Drawing.Point(0, 0)
    Me.pnlFutureMainHeading.Name = "pnlFutureMainHeading"
    Me.pnlFutureMainHeading.Size = New System.Drawing.Size(986, 71)
    Me.pnlFutureMainHeading.TabIndex = 7
    '
    'NewLabel7
    '
    Me.NewLabel7.AutoSize = True
    Me.NewLabel7.Font = New System.Drawing.Font("Tahoma", 15.0!, System.Drawing.FontStyle.Bold)
    Me.NewLabel7.ForeColor = System.Drawing.Color.White
    Me.NewLabel7.Location = New System.Drawing.Point(25, 23)
    Me.NewLabel7.Name = "NewLabel7"
    Me.NewLabel7.Size = New System.Drawing.Size(114, 27)
    Me.NewLabel7.TabIndex = 9
    Me.NewLabel7.Text = "My Future"
    '
    'frmNewLookRotationList
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(1018, 594)
    Me.Controls.Add(Me.pnlFutureContainer)
    Me.DoubleBuffered = True
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.MinimumSize = New System.Drawing.Size(1018, 594)
    Me.Name = "frmNewLookRotationList"
    Me.Text = "frmNewLookRotationList"
    Me.pnlFutureContainer.ResumeLayout(False)
    Me.pnlFutureItemHeading.ResumeLayout(False)
    Me.pnlFutureItemHeading.PerformLayout()
    Me.pnlFutureMainHeading.ResumeLayout(False)
    Me.pnlFutureMainHeading.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents pnlFutureContainer As Panel
  Friend WithEvents pnlFutureRosters As Panel
  Friend WithEvents pnlFutureItemHeading As Panel
  Friend WithEvents NewLabel1 As NewLabel
  Friend WithEvents NewLabel3 As NewLabel
  Friend WithEvents pnlFutureMainHeading As Panel
  Friend WithEvents NewLabel7 As NewLabel
End Class
End Namespace
