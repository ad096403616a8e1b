Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGDeptListSelection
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
    Friend WithEvents pnlDepts As System.Windows.Forms.Panel
    Friend WithEvents grdDeptList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents chkToggle As System.Windows.Forms.CheckBox
    Friend WithEvents txtfilter As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tmrFilter As System.Windows.Forms.Timer
    Friend WithEvents chkIncludeSitesNoDepts As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlDepts = New System.Windows.Forms.Panel()
        Me.txtfilter = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grdDeptList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.chkToggle = New System.Windows.Forms.CheckBox()
        Me.tmrFilter = New System.Windows.Forms.Timer(Me.components)
        Me.chkIncludeSitesNoDepts = New System.Windows.Forms.CheckBox()
        Me.pnlDepts.SuspendLayout()
        CType(Me.grdDeptList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlDepts
        '
        Me.pnlDepts.Controls.Add(Me.chkIncludeSitesNoDepts)
        Me.pnlDepts.Controls.Add(Me.txtfilter)
        Me.pnlDepts.Controls.Add(Me.Label1)
        Me.pnlDepts.Controls.Add(Me.grdDeptList)
        Me.pnlDepts.Controls.Add(Me.chkToggle)
        Me.pnlDepts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDepts.Location = New System.Drawing.Point(0, 0)
        Me.pnlDepts.Name = "pnlDepts"
        Me.pnlDepts.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlDepts.Size = New System.Drawing.Size(432, 511)
        Me.pnlDepts.TabIndex = 3
        '
        'txtfilter
        '
        Me.txtfilter.Location = New System.Drawing.Point(122, 10)
        Me.txtfilter.Name = "txtfilter"
        Me.txtfilter.Size = New System.Drawing.Size(198, 20)
        Me.txtfilter.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Filter DepartmentID"
        '
        'grdDeptList
        '
        Me.grdDeptList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdDeptList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdDeptList.ColumnInfo = "2,0,1,0,0,105,Columns:0{Visible:=False;AllowEditing:=False;}1{Width:=224;AllowEdi" & _
            "ting:=False;}2{AllowEditing:=False;}"
        Me.grdDeptList.Location = New System.Drawing.Point(5, 61)
        Me.grdDeptList.Name = "grdDeptList"
        Me.grdDeptList.Rows.DefaultSize = 19
        Me.grdDeptList.Size = New System.Drawing.Size(422, 444)
        Me.grdDeptList.TabIndex = 0
        Me.grdDeptList.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'chkToggle
        '
        Me.chkToggle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkToggle.AutoSize = True
        Me.chkToggle.Checked = True
        Me.chkToggle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkToggle.Location = New System.Drawing.Point(9, 35)
        Me.chkToggle.Name = "chkToggle"
        Me.chkToggle.Size = New System.Drawing.Size(106, 17)
        Me.chkToggle.TabIndex = 1
        Me.chkToggle.Text = "Select/Unselect"
        Me.chkToggle.UseVisualStyleBackColor = True
        '
        'tmrFilter
        '
        Me.tmrFilter.Interval = 500
        '
        'chkIncludeSitesNoDepts
        '
        Me.chkIncludeSitesNoDepts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeSitesNoDepts.AutoSize = True
        Me.chkIncludeSitesNoDepts.Location = New System.Drawing.Point(122, 35)
        Me.chkIncludeSitesNoDepts.Name = "chkIncludeSitesNoDepts"
        Me.chkIncludeSitesNoDepts.Size = New System.Drawing.Size(200, 17)
        Me.chkIncludeSitesNoDepts.TabIndex = 4
        Me.chkIncludeSitesNoDepts.Text = "Include Sites With No Departments"
        Me.chkIncludeSitesNoDepts.UseVisualStyleBackColor = True
        '
        'frmRGDeptListSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(432, 511)
        Me.Controls.Add(Me.pnlDepts)
        Me.Name = "frmRGDeptListSelection"
        Me.Text = "Department Selection"
        Me.pnlDepts.ResumeLayout(False)
        Me.pnlDepts.PerformLayout()
        CType(Me.grdDeptList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
