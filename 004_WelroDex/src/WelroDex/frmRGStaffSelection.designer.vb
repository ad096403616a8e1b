Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGStaffSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRGStaffSelection))
        Me.pnlDepts = New System.Windows.Forms.Panel()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.ucchkSelStaff = New WelroDex.uctGroupCheck()
        Me.grdStaff = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkMatchbyText = New System.Windows.Forms.CheckBox()
        Me.chkReverseFilter = New System.Windows.Forms.CheckBox()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.txtfilter = New System.Windows.Forms.TextBox()
        Me.chkShowTerminated = New System.Windows.Forms.CheckBox()
        Me.chkToggle = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tmrFilter = New System.Windows.Forms.Timer(Me.components)
        Me.pnlDepts.SuspendLayout()
        Me.ucchkSelStaff.SuspendLayout()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDepts
        '
        Me.pnlDepts.Controls.Add(Me.lblInstructions)
        Me.pnlDepts.Controls.Add(Me.ucchkSelStaff)
        Me.pnlDepts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDepts.Location = New System.Drawing.Point(0, 0)
        Me.pnlDepts.Name = "pnlDepts"
        Me.pnlDepts.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlDepts.Size = New System.Drawing.Size(651, 474)
        Me.pnlDepts.TabIndex = 3
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.Location = New System.Drawing.Point(13, 13)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(635, 13)
        Me.lblInstructions.TabIndex = 5
        Me.lblInstructions.Text = "Departments To Use"
        '
        'ucchkSelStaff
        '
        Me.ucchkSelStaff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucchkSelStaff.Controls.Add(Me.grdStaff)
        Me.ucchkSelStaff.Controls.Add(Me.Panel1)
        Me.ucchkSelStaff.HideContainer = False
        Me.ucchkSelStaff.Location = New System.Drawing.Point(6, 39)
        Me.ucchkSelStaff.Name = "ucchkSelStaff"
        Me.ucchkSelStaff.Size = New System.Drawing.Size(641, 427)
        Me.ucchkSelStaff.TabIndex = 4
        Me.ucchkSelStaff.Text = "Staff"
        '
        'grdStaff
        '
        Me.grdStaff.AllowFiltering = True
        Me.grdStaff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdStaff.ColumnInfo = "10,1,0,0,0,105,Columns:"
        Me.grdStaff.Location = New System.Drawing.Point(3, 126)
        Me.grdStaff.Name = "grdStaff"
        Me.grdStaff.Rows.DefaultSize = 19
        Me.grdStaff.Size = New System.Drawing.Size(631, 294)
        Me.grdStaff.TabIndex = 0
        Me.grdStaff.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.chkMatchbyText)
        Me.Panel1.Controls.Add(Me.chkReverseFilter)
        Me.Panel1.Controls.Add(Me.btnClear)
        Me.Panel1.Controls.Add(Me.txtfilter)
        Me.Panel1.Controls.Add(Me.chkShowTerminated)
        Me.Panel1.Controls.Add(Me.chkToggle)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(3, 23)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(631, 97)
        Me.Panel1.TabIndex = 8
        '
        'chkMatchbyText
        '
        Me.chkMatchbyText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkMatchbyText.AutoSize = True
        Me.chkMatchbyText.Location = New System.Drawing.Point(122, 34)
        Me.chkMatchbyText.Name = "chkMatchbyText"
        Me.chkMatchbyText.Size = New System.Drawing.Size(227, 17)
        Me.chkMatchbyText.TabIndex = 10
        Me.chkMatchbyText.Text = "Use Text Filter"
        Me.chkMatchbyText.UseVisualStyleBackColor = True
        Me.chkMatchbyText.Visible = False
        '
        'chkReverseFilter
        '
        Me.chkReverseFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkReverseFilter.AutoSize = True
        Me.chkReverseFilter.Location = New System.Drawing.Point(444, 10)
        Me.chkReverseFilter.Name = "chkReverseFilter"
        Me.chkReverseFilter.Size = New System.Drawing.Size(158, 17)
        Me.chkReverseFilter.TabIndex = 9
        Me.chkReverseFilter.Text = "Reverse Filter"
        Me.chkReverseFilter.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.FlatAppearance.BorderSize = 0
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Location = New System.Drawing.Point(391, 7)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(24, 23)
        Me.btnClear.TabIndex = 8
        Me.btnClear.UseVisualStyleBackColor = True
        Me.btnClear.Visible = False
        '
        'txtfilter
        '
        Me.txtfilter.Location = New System.Drawing.Point(122, 7)
        Me.txtfilter.Name = "txtfilter"
        Me.txtfilter.Size = New System.Drawing.Size(234, 20)
        Me.txtfilter.TabIndex = 3
        '
        'chkShowTerminated
        '
        Me.chkShowTerminated.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowTerminated.AutoSize = True
        Me.chkShowTerminated.Location = New System.Drawing.Point(122, 57)
        Me.chkShowTerminated.Name = "chkShowTerminated"
        Me.chkShowTerminated.Size = New System.Drawing.Size(142, 17)
        Me.chkShowTerminated.TabIndex = 7
        Me.chkShowTerminated.Text = "Show Terminated Staff"
        Me.chkShowTerminated.UseVisualStyleBackColor = True
        '
        'chkToggle
        '
        Me.chkToggle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkToggle.AutoSize = True
        Me.chkToggle.Checked = True
        Me.chkToggle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkToggle.Location = New System.Drawing.Point(10, 57)
        Me.chkToggle.Name = "chkToggle"
        Me.chkToggle.Size = New System.Drawing.Size(106, 17)
        Me.chkToggle.TabIndex = 1
        Me.chkToggle.Text = "Toggle Checks"
        Me.chkToggle.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Show Starting With:"
        '
        'tmrFilter
        '
        Me.tmrFilter.Interval = 500
        '
        'frmRGStaffSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(651, 474)
        Me.Controls.Add(Me.pnlDepts)
        Me.Name = "frmRGStaffSelection"
        Me.Text = "Select Staff"
        Me.pnlDepts.ResumeLayout(False)
        Me.pnlDepts.PerformLayout()
        Me.ucchkSelStaff.ResumeLayout(False)
        Me.ucchkSelStaff.PerformLayout()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlDepts As System.Windows.Forms.Panel
    Friend WithEvents chkToggle As System.Windows.Forms.CheckBox
    Friend WithEvents txtfilter As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ucchkSelStaff As WelroDex.uctGroupCheck
    Friend WithEvents chkShowTerminated As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Private WithEvents grdStaff As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tmrFilter As System.Windows.Forms.Timer
    Friend WithEvents chkReverseFilter As System.Windows.Forms.CheckBox
    Friend WithEvents chkMatchbyText As System.Windows.Forms.CheckBox
End Class
End Namespace
