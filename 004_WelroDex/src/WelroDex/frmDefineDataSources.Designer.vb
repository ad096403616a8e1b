Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDefineDataSources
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
        Me.pnltop = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.scsources = New System.Windows.Forms.SplitContainer()
        Me.grdSources = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.scfields = New System.Windows.Forms.SplitContainer()
        Me.grdfields = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlbuttons = New System.Windows.Forms.Panel()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnexclude = New System.Windows.Forms.Button()
        Me.btninclude = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grIncludeExclude = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnviewfields = New System.Windows.Forms.Button()
        Me.pnltop.SuspendLayout()
        CType(Me.scsources, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scsources.Panel1.SuspendLayout()
        Me.scsources.Panel2.SuspendLayout()
        Me.scsources.SuspendLayout()
        CType(Me.grdSources, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.scfields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scfields.Panel1.SuspendLayout()
        Me.scfields.Panel2.SuspendLayout()
        Me.scfields.SuspendLayout()
        CType(Me.grdfields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlbuttons.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.grIncludeExclude, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnltop
        '
        Me.pnltop.Controls.Add(Me.Label1)
        Me.pnltop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltop.Location = New System.Drawing.Point(0, 0)
        Me.pnltop.Name = "pnltop"
        Me.pnltop.Size = New System.Drawing.Size(785, 45)
        Me.pnltop.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        '
        'scsources
        '
        Me.scsources.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scsources.Location = New System.Drawing.Point(0, 45)
        Me.scsources.Name = "scsources"
        '
        'scsources.Panel1
        '
        Me.scsources.Panel1.Controls.Add(Me.grdSources)
        Me.scsources.Panel1.Controls.Add(Me.Panel4)
        Me.scsources.Panel1.Controls.Add(Me.Panel1)
        '
        'scsources.Panel2
        '
        Me.scsources.Panel2.Controls.Add(Me.scfields)
        Me.scsources.Size = New System.Drawing.Size(785, 403)
        Me.scsources.SplitterDistance = 260
        Me.scsources.TabIndex = 1
        '
        'grdSources
        '
        Me.grdSources.ColumnInfo = ""
        Me.grdSources.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSources.Location = New System.Drawing.Point(0, 45)
        Me.grdSources.Name = "grdSources"
        Me.grdSources.Rows.DefaultSize = 19
        Me.grdSources.Size = New System.Drawing.Size(162, 358)
        Me.grdSources.TabIndex = 2
        Me.grdSources.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(260, 45)
        Me.Panel1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Label2"
        '
        'scfields
        '
        Me.scfields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scfields.Location = New System.Drawing.Point(0, 0)
        Me.scfields.Name = "scfields"
        '
        'scfields.Panel1
        '
        Me.scfields.Panel1.Controls.Add(Me.grdfields)
        Me.scfields.Panel1.Controls.Add(Me.pnlbuttons)
        Me.scfields.Panel1.Controls.Add(Me.Panel2)
        '
        'scfields.Panel2
        '
        Me.scfields.Panel2.Controls.Add(Me.grIncludeExclude)
        Me.scfields.Panel2.Controls.Add(Me.Panel3)
        Me.scfields.Size = New System.Drawing.Size(521, 403)
        Me.scfields.SplitterDistance = 342
        Me.scfields.TabIndex = 0
        '
        'grdfields
        '
        Me.grdfields.ColumnInfo = ""
        Me.grdfields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdfields.Location = New System.Drawing.Point(0, 45)
        Me.grdfields.Name = "grdfields"
        Me.grdfields.Rows.DefaultSize = 19
        Me.grdfields.Size = New System.Drawing.Size(244, 358)
        Me.grdfields.TabIndex = 3
        Me.grdfields.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlbuttons
        '
        Me.pnlbuttons.Controls.Add(Me.btnRemove)
        Me.pnlbuttons.Controls.Add(Me.btnexclude)
        Me.pnlbuttons.Controls.Add(Me.btninclude)
        Me.pnlbuttons.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlbuttons.Location = New System.Drawing.Point(244, 45)
        Me.pnlbuttons.Name = "pnlbuttons"
        Me.pnlbuttons.Size = New System.Drawing.Size(98, 358)
        Me.pnlbuttons.TabIndex = 2
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(12, 148)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 2
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnexclude
        '
        Me.btnexclude.Location = New System.Drawing.Point(12, 89)
        Me.btnexclude.Name = "btnexclude"
        Me.btnexclude.Size = New System.Drawing.Size(75, 23)
        Me.btnexclude.TabIndex = 1
        Me.btnexclude.Text = "<"
        Me.btnexclude.UseVisualStyleBackColor = True
        '
        'btninclude
        '
        Me.btninclude.Location = New System.Drawing.Point(12, 46)
        Me.btninclude.Name = "btninclude"
        Me.btninclude.Size = New System.Drawing.Size(75, 23)
        Me.btninclude.TabIndex = 0
        Me.btninclude.Text = ">"
        Me.btninclude.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(342, 45)
        Me.Panel2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Label3"
        '
        'grIncludeExclude
        '
        Me.grIncludeExclude.ColumnInfo = ""
        Me.grIncludeExclude.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grIncludeExclude.Location = New System.Drawing.Point(0, 45)
        Me.grIncludeExclude.Name = "grIncludeExclude"
        Me.grIncludeExclude.Rows.DefaultSize = 19
        Me.grIncludeExclude.Size = New System.Drawing.Size(175, 358)
        Me.grIncludeExclude.TabIndex = 3
        Me.grIncludeExclude.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(175, 45)
        Me.Panel3.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Label4"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnviewfields)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(162, 45)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(98, 358)
        Me.Panel4.TabIndex = 3
        '
        'btnviewfields
        '
        Me.btnviewfields.Location = New System.Drawing.Point(12, 46)
        Me.btnviewfields.Name = "btnviewfields"
        Me.btnviewfields.Size = New System.Drawing.Size(75, 23)
        Me.btnviewfields.TabIndex = 0
        Me.btnviewfields.Text = "Button1"
        Me.btnviewfields.UseVisualStyleBackColor = True
        '
        'frmDefineDataSources
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(785, 448)
        Me.Controls.Add(Me.scsources)
        Me.Controls.Add(Me.pnltop)
        Me.Name = "frmDefineDataSources"
        Me.Text = "frmDefineDataSources"
        Me.pnltop.ResumeLayout(False)
        Me.pnltop.PerformLayout()
        Me.scsources.Panel1.ResumeLayout(False)
        Me.scsources.Panel2.ResumeLayout(False)
        CType(Me.scsources, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scsources.ResumeLayout(False)
        CType(Me.grdSources, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.scfields.Panel1.ResumeLayout(False)
        Me.scfields.Panel2.ResumeLayout(False)
        CType(Me.scfields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scfields.ResumeLayout(False)
        CType(Me.grdfields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlbuttons.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.grIncludeExclude, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnltop As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents scsources As System.Windows.Forms.SplitContainer
    Friend WithEvents grdSources As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents scfields As System.Windows.Forms.SplitContainer
    Friend WithEvents grdfields As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlbuttons As System.Windows.Forms.Panel
    Friend WithEvents btnexclude As System.Windows.Forms.Button
    Friend WithEvents btninclude As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents grIncludeExclude As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents btnviewfields As System.Windows.Forms.Button
End Class
End Namespace
