Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGDeptSelection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRGDeptSelection))
        Me.pnlDepts = New System.Windows.Forms.Panel()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.ucchkSelDept = New WelroDex.uctGroupCheck()
        Me.grdDept = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.txtfilter = New System.Windows.Forms.TextBox()
        Me.chkToggle = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tmrFilter = New System.Windows.Forms.Timer(Me.components)
        Me.pnlDepts.SuspendLayout()
        Me.ucchkSelDept.SuspendLayout()
        CType(Me.grdDept, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDepts
        '
        Me.pnlDepts.Controls.Add(Me.lblInstructions)
        Me.pnlDepts.Controls.Add(Me.ucchkSelDept)
        Me.pnlDepts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDepts.Location = New System.Drawing.Point(0, 0)
        Me.pnlDepts.Name = "pnlDepts"
        Me.pnlDepts.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlDepts.Size = New System.Drawing.Size(629, 494)
        Me.pnlDepts.TabIndex = 4
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.Location = New System.Drawing.Point(13, 13)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(10, 13)
        Me.lblInstructions.TabIndex = 5
        Me.lblInstructions.Text = " "
        '
        'ucchkSelDept
        '
        Me.ucchkSelDept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucchkSelDept.Controls.Add(Me.grdDept)
        Me.ucchkSelDept.Controls.Add(Me.Panel1)
        Me.ucchkSelDept.HideContainer = False
        Me.ucchkSelDept.Location = New System.Drawing.Point(6, 39)
        Me.ucchkSelDept.Name = "ucchkSelDept"
        Me.ucchkSelDept.Size = New System.Drawing.Size(619, 447)
        Me.ucchkSelDept.TabIndex = 4
        Me.ucchkSelDept.Text = "Select Departments"
        '
        'grdDept
        '
        Me.grdDept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdDept.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdDept.ColumnInfo = "10,1,0,0,0,105,Columns:0{Width:178;}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.grdDept.Location = New System.Drawing.Point(3, 94)
        Me.grdDept.Name = "grdDept"
        Me.grdDept.Rows.DefaultSize = 19
        Me.grdDept.Size = New System.Drawing.Size(609, 346)
        Me.grdDept.TabIndex = 0
        Me.grdDept.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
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
        Me.Panel1.Size = New System.Drawing.Size(609, 65)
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
        Me.chkToggle.Text = "&Toggle Selection"
        Me.chkToggle.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Set Departments to Run"
        '
        'tmrFilter
        '
        Me.tmrFilter.Interval = 500
        '
        'frmRGDeptSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(629, 494)
        Me.Controls.Add(Me.pnlDepts)
        Me.Name = "frmRGDeptSelection"
        Me.Text = "frmRGDeptSelection"
        Me.pnlDepts.ResumeLayout(False)
        Me.pnlDepts.PerformLayout()
        Me.ucchkSelDept.ResumeLayout(False)
        Me.ucchkSelDept.PerformLayout()
        CType(Me.grdDept, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlDepts As System.Windows.Forms.Panel
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents ucchkSelDept As WelroDex.uctGroupCheck
    Private WithEvents grdDept As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents txtfilter As System.Windows.Forms.TextBox
    Friend WithEvents chkToggle As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tmrFilter As System.Windows.Forms.Timer
End Class
End Namespace
