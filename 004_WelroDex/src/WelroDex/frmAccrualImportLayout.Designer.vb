Namespace WelroDex
Partial Class frmAccrualImportLayout
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tc = New System.Windows.Forms.TabControl()
        Me.tpfselect = New System.Windows.Forms.TabPage()
        Me.gblayout = New System.Windows.Forms.GroupBox()
        Me.rdDataDown = New System.Windows.Forms.RadioButton()
        Me.rdSdownAcrrualAcross = New System.Windows.Forms.RadioButton()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.tpFieldSelection = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.fpKeyfields = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.fpcolpos = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.fpAccrualCodeFields = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlBut = New System.Windows.Forms.Panel()
        Me.btnReview = New System.Windows.Forms.Button()
        Me.btnclose = New System.Windows.Forms.Button()
        Me.butok = New System.Windows.Forms.Button()
        Me.fGreFileView = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tc.SuspendLayout()
        Me.tpfselect.SuspendLayout()
        Me.gblayout.SuspendLayout()
        Me.tpFieldSelection.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlBut.SuspendLayout()
        CType(Me.fGreFileView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tc
        '
        Me.tc.Controls.Add(Me.tpfselect)
        Me.tc.Controls.Add(Me.tpFieldSelection)
        Me.tc.Dock = System.Windows.Forms.DockStyle.Top
        Me.tc.Location = New System.Drawing.Point(0, 0)
        Me.tc.Name = "TabControl1"
        Me.tc.SelectedIndex = 0
        Me.tc.Size = New System.Drawing.Size(675, 177)
        Me.tc.TabIndex = 0
        '
        'tpfselect
        '
        Me.tpfselect.Controls.Add(Me.gblayout)
        Me.tpfselect.Controls.Add(Me.btnBrowse)
        Me.tpfselect.Controls.Add(Me.Label1)
        Me.tpfselect.Controls.Add(Me.txtFileName)
        Me.tpfselect.Location = New System.Drawing.Point(4, 22)
        Me.tpfselect.Name = "tpfselect"
        Me.tpfselect.Padding = New System.Windows.Forms.Padding(3)
        Me.tpfselect.Size = New System.Drawing.Size(667, 151)
        Me.tpfselect.TabIndex = 0
        Me.tpfselect.Text = "File Select"
        Me.tpfselect.UseVisualStyleBackColor = True
        '
        'gblayout
        '
        Me.gblayout.Controls.Add(Me.rdDataDown)
        Me.gblayout.Controls.Add(Me.rdSdownAcrrualAcross)
        Me.gblayout.Location = New System.Drawing.Point(13, 56)
        Me.gblayout.Name = "gblayout"
        Me.gblayout.Size = New System.Drawing.Size(572, 81)
        Me.gblayout.TabIndex = 3
        Me.gblayout.TabStop = False
        Me.gblayout.Text = "Save/Close"
        '
        'rdDataDown
        '
        Me.rdDataDown.AutoSize = True
        Me.rdDataDown.Location = New System.Drawing.Point(7, 48)
        Me.rdDataDown.Name = "rdDataDown"
        Me.rdDataDown.Size = New System.Drawing.Size(193, 17)
        Me.rdDataDown.TabIndex = 1
        Me.rdDataDown.Text = ""
        Me.rdDataDown.UseVisualStyleBackColor = True
        '
        'rdSdownAcrrualAcross
        '
        Me.rdSdownAcrrualAcross.AutoSize = True
        Me.rdSdownAcrrualAcross.Checked = True
        Me.rdSdownAcrrualAcross.Location = New System.Drawing.Point(7, 20)
        Me.rdSdownAcrrualAcross.Name = "rdSdownAcrrualAcross"
        Me.rdSdownAcrrualAcross.Size = New System.Drawing.Size(304, 17)
        Me.rdSdownAcrrualAcross.TabIndex = 0
        Me.rdSdownAcrrualAcross.TabStop = True
        Me.rdSdownAcrrualAcross.Text = ""
        Me.rdSdownAcrrualAcross.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(510, 25)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(315, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Not Selected Fields"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(8, 25)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(481, 20)
        Me.txtFileName.TabIndex = 0
        '
        'tpFieldSelection
        '
        Me.tpFieldSelection.Controls.Add(Me.SplitContainer2)
        Me.tpFieldSelection.Location = New System.Drawing.Point(4, 22)
        Me.tpFieldSelection.Name = "tpFieldSelection"
        Me.tpFieldSelection.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFieldSelection.Size = New System.Drawing.Size(667, 151)
        Me.tpFieldSelection.TabIndex = 1
        Me.tpFieldSelection.Text = "Field Select"
        Me.tpFieldSelection.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.fpKeyfields)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label2)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer1)
        Me.SplitContainer2.Size = New System.Drawing.Size(661, 145)
        Me.SplitContainer2.SplitterDistance = 263
        Me.SplitContainer2.TabIndex = 3
        '
        'fpKeyfields
        '
        Me.fpKeyfields.BackColor = System.Drawing.Color.Silver
        Me.fpKeyfields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpKeyfields.Location = New System.Drawing.Point(0, 20)
        Me.fpKeyfields.Name = "fpKeyfields"
        Me.fpKeyfields.Size = New System.Drawing.Size(263, 125)
        Me.fpKeyfields.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(263, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Save Data Fields"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.fpcolpos)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.fpAccrualCodeFields)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer1.Size = New System.Drawing.Size(394, 145)
        Me.SplitContainer1.SplitterDistance = 179
        Me.SplitContainer1.TabIndex = 2
        '
        'fpcolpos
        '
        Me.fpcolpos.BackColor = System.Drawing.Color.Silver
        Me.fpcolpos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpcolpos.Location = New System.Drawing.Point(0, 20)
        Me.fpcolpos.Name = "fpcolpos"
        Me.fpcolpos.Size = New System.Drawing.Size(179, 125)
        Me.fpcolpos.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(179, 20)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Key Field to be used for Accrual Code"
        '
        'fpAccrualCodeFields
        '
        Me.fpAccrualCodeFields.BackColor = System.Drawing.Color.Silver
        Me.fpAccrualCodeFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpAccrualCodeFields.Location = New System.Drawing.Point(0, 20)
        Me.fpAccrualCodeFields.Name = "fpAccrualCodeFields"
        Me.fpAccrualCodeFields.Size = New System.Drawing.Size(211, 125)
        Me.fpAccrualCodeFields.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(211, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Column Order"
        '
        'pnlBut
        '
        Me.pnlBut.Controls.Add(Me.btnReview)
        Me.pnlBut.Controls.Add(Me.btnclose)
        Me.pnlBut.Controls.Add(Me.butok)
        Me.pnlBut.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBut.Location = New System.Drawing.Point(0, 350)
        Me.pnlBut.Name = "pnlBut"
        Me.pnlBut.Size = New System.Drawing.Size(675, 69)
        Me.pnlBut.TabIndex = 2
        '
        'btnReview
        '
        Me.btnReview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReview.Location = New System.Drawing.Point(300, 23)
        Me.btnReview.Name = "btnReview"
        Me.btnReview.Size = New System.Drawing.Size(75, 23)
        Me.btnReview.TabIndex = 2
        Me.btnReview.Text = "Review"
        Me.btnReview.UseVisualStyleBackColor = True
        '
        'btnclose
        '
        Me.btnclose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnclose.Location = New System.Drawing.Point(588, 23)
        Me.btnclose.Name = "btnclose"
        Me.btnclose.Size = New System.Drawing.Size(75, 23)
        Me.btnclose.TabIndex = 1
        Me.btnclose.Text = ""
        Me.btnclose.UseVisualStyleBackColor = True
        '
        'butok
        '
        Me.butok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butok.Location = New System.Drawing.Point(488, 23)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(85, 23)
        Me.butok.TabIndex = 0
        Me.butok.Text = "Save"
        Me.butok.UseVisualStyleBackColor = True
        '
        'fGreFileView
        '
        Me.fGreFileView.ColumnInfo = ""
        Me.fGreFileView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fGreFileView.Location = New System.Drawing.Point(0, 177)
        Me.fGreFileView.Name = "fGreFileView"
        Me.fGreFileView.Rows.DefaultSize = 19
        Me.fGreFileView.Size = New System.Drawing.Size(675, 173)
        Me.fGreFileView.TabIndex = 0
        Me.fGreFileView.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'frmAccrualImportLayout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(675, 419)
        Me.Controls.Add(Me.fGreFileView)
        Me.Controls.Add(Me.pnlBut)
        Me.Controls.Add(Me.tc)
        Me.DoubleBuffered = True
        Me.Name = "frmAccrualImportLayout"
        Me.Text = "Accrual Import Code"
        Me.tc.ResumeLayout(False)
        Me.tpfselect.ResumeLayout(False)
        Me.tpfselect.PerformLayout()
        Me.gblayout.ResumeLayout(False)
        Me.gblayout.PerformLayout()
        Me.tpFieldSelection.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlBut.ResumeLayout(False)
        CType(Me.fGreFileView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
