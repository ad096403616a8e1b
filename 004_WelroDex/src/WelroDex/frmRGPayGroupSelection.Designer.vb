Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGPayGroupSelection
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
        components = New System.ComponentModel.Container
        pnlSites = New System.Windows.Forms.Panel
        txtfilter = New System.Windows.Forms.TextBox
        Label1 = New System.Windows.Forms.Label
        grdPayGroups = New C1.Win.C1FlexGrid.C1FlexGrid
        chkToggle = New System.Windows.Forms.CheckBox
        tmrFilter = New System.Windows.Forms.Timer(Me.components)
        pnlSites.SuspendLayout()
        CType(grdPayGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlSites
        '
        Me.pnlSites.Controls.Add(Me.txtfilter)
        Me.pnlSites.Controls.Add(Me.Label1)
        Me.pnlSites.Controls.Add(Me.grdPayGroups)
        Me.pnlSites.Controls.Add(Me.chkToggle)
        Me.pnlSites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSites.Location = New System.Drawing.Point(0, 0)
        Me.pnlSites.Name = "pnlSites"
        Me.pnlSites.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlSites.Size = New System.Drawing.Size(327, 353)
        Me.pnlSites.TabIndex = 3
        '
        'txtfilter
        '
        Me.txtfilter.Location = New System.Drawing.Point(121, 6)
        Me.txtfilter.Name = "txtfilter"
        Me.txtfilter.Size = New System.Drawing.Size(177, 20)
        Me.txtfilter.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Filter Pay Groups:"
        '
        'grdPayGroups
        '
        Me.grdPayGroups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdPayGroups.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdPayGroups.ColumnInfo = ""
        Me.grdPayGroups.Location = New System.Drawing.Point(5, 62)
        Me.grdPayGroups.Name = ""
        Me.grdPayGroups.Rows.DefaultSize = 19
        Me.grdPayGroups.Size = New System.Drawing.Size(317, 285)
        Me.grdPayGroups.TabIndex = 0
        Me.grdPayGroups.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'chkToggle
        '
        Me.chkToggle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkToggle.AutoSize = True
        Me.chkToggle.Checked = True
        Me.chkToggle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkToggle.Location = New System.Drawing.Point(5, 39)
        Me.chkToggle.Name = "chkToggle"
        Me.chkToggle.Size = New System.Drawing.Size(106, 17)
        Me.chkToggle.TabIndex = 1
        Me.chkToggle.Text = "Include Inactive"
        Me.chkToggle.UseVisualStyleBackColor = True
        '
        'tmrFilter
        '
        Me.tmrFilter.Interval = 500
        '
        'frmRGPayGroupSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(327, 353)
        Me.Controls.Add(Me.pnlSites)
        Me.Name = "frmRGPayGroupSelection"
        Me.Text = "PayGroup Selection"
        Me.pnlSites.ResumeLayout(False)
        Me.pnlSites.PerformLayout()
        CType(Me.grdPayGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSites As System.Windows.Forms.Panel
    Friend WithEvents grdPayGroups As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents chkToggle As System.Windows.Forms.CheckBox
    Friend WithEvents txtfilter As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tmrFilter As System.Windows.Forms.Timer
End Class
End Namespace
