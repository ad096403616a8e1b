Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGRoleSelection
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRGRoleSelection))
        Me.pnlDepts = New System.Windows.Forms.Panel()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.ucchkSelRole = New uctGroupCheck()
        Me.grdRole = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.txtfilter = New System.Windows.Forms.TextBox()
        Me.chkToggle = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tmrFilter = New System.Windows.Forms.Timer(Me.components)
        Me.pnlDepts.SuspendLayout()
        Me.ucchkSelRole.SuspendLayout()
        CType(Me.grdRole, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDepts
        '
        Me.pnlDepts.Controls.Add(Me.lblInstructions)
        Me.pnlDepts.Controls.Add(Me.ucchkSelRole)
        Me.pnlDepts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDepts.Location = New System.Drawing.Point(0, 0)
        Me.pnlDepts.Name = "pnlDepts"
        Me.pnlDepts.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlDepts.Size = New System.Drawing.Size(800, 450)
        Me.pnlDepts.TabIndex = 5
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.Location = New System.Drawing.Point(13, 13)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(10, 13)
        Me.lblInstructions.TabIndex = 5
        Me.lblInstructions.Text = "Select the Dept(s):"
        '
        'ucchkSelRole
        '
        Me.ucchkSelRole.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucchkSelRole.Controls.Add(Me.grdRole)
        Me.ucchkSelRole.Controls.Add(Me.Panel1)
        Me.ucchkSelRole.HideContainer = False
        Me.ucchkSelRole.Location = New System.Drawing.Point(6, 39)
        Me.ucchkSelRole.Name = "ucchkSelRole"
        Me.ucchkSelRole.Size = New System.Drawing.Size(790, 403)
        Me.ucchkSelRole.TabIndex = 4
        Me.ucchkSelRole.Text = "Role / Group Select"
        '
        'grdRole
        '
        Me.grdRole.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdRole.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdRole.ColumnInfo = "6,1,0,0,0,85,Columns:"
        Me.grdRole.Location = New System.Drawing.Point(3, 94)
        Me.grdRole.Name = "grdRole"
        Me.grdRole.Rows.DefaultSize = 19
        Me.grdRole.Size = New System.Drawing.Size(780, 302)
        Me.grdRole.TabIndex = 0
        Me.grdRole.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.btnClear)
        Me.Panel1.Controls.Add(Me.txtfilter)
        Me.Panel1.Controls.Add(Me.chkToggle)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(3, 23)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(780, 65)
        Me.Panel1.TabIndex = 8
        '
        'btnClear
        '
        Me.btnClear.FlatAppearance.BorderSize = 0
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Location = New System.Drawing.Point(427, 7)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(24, 23)
        Me.btnClear.TabIndex = 8
        Me.btnClear.UseVisualStyleBackColor = True
        Me.btnClear.Visible = False
        '
        'txtfilter
        '
        Me.txtfilter.Location = New System.Drawing.Point(158, 7)
        Me.txtfilter.Name = "txtfilter"
        Me.txtfilter.Size = New System.Drawing.Size(234, 20)
        Me.txtfilter.TabIndex = 3
        '
        'chkToggle
        '
        Me.chkToggle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkToggle.AutoSize = True
        Me.chkToggle.Checked = True
        Me.chkToggle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkToggle.Location = New System.Drawing.Point(10, 33)
        Me.chkToggle.Name = "chkToggle"
        Me.chkToggle.Size = New System.Drawing.Size(106, 17)
        Me.chkToggle.TabIndex = 1
        Me.chkToggle.Text = "Select / Unselect"
        Me.chkToggle.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Quick Filter - Start Typing..."
        '
        'tmrFilter
        '
        Me.tmrFilter.Interval = 500
        '
        'frmRGRoleSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.pnlDepts)
        Me.Name = "frmRGRoleSelection"
        Me.Text = "frmRGRoleSelection"
        Me.pnlDepts.ResumeLayout(False)
        Me.pnlDepts.PerformLayout()
        Me.ucchkSelRole.ResumeLayout(False)
        Me.ucchkSelRole.PerformLayout()
        CType(Me.grdRole, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlDepts As System.Windows.Forms.Panel
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents ucchkSelRole As uctGroupCheck
    Private WithEvents grdRole As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents txtfilter As System.Windows.Forms.TextBox
    Friend WithEvents chkToggle As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tmrFilter As System.Windows.Forms.Timer
End Class
End Namespace
