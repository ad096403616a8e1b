Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSettingsColours
    Inherits frmColours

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsColours))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nssMain = New ClientControls.ButtonListPanel()
        Me.nlpDepartments = New System.Windows.Forms.FlowLayoutPanel()
        Me.nlpStandard = New System.Windows.Forms.FlowLayoutPanel()
        Me.nlpOvertime = New System.Windows.Forms.FlowLayoutPanel()
        Me.nlpAllowances = New System.Windows.Forms.FlowLayoutPanel()
        Me.nlpQualifications = New System.Windows.Forms.FlowLayoutPanel()
        Me.nlpRoles = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkPastel = New WelroDex.NewCheckBox()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nbtExport = New WelroDex.NewButton()
        Me.nbtImport = New WelroDex.NewButton()
        Me.nckUseDeptColours = New WelroDex.NewCheckBox()
        Me.pnlButtons.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(-110, -25)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(-215, -25)
        '
        'btnHighlight
        '
        Me.btnHighlight.Location = New System.Drawing.Point(-166, -63)
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(-321, -25)
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(-427, -25)
        '
        'gbAllow
        '
        Me.gbAllow.Dock = System.Windows.Forms.DockStyle.None
        Me.gbAllow.Size = New System.Drawing.Size(10, 10)
        Me.gbAllow.Visible = False
        '
        'gbRole
        '
        Me.gbRole.Dock = System.Windows.Forms.DockStyle.None
        Me.gbRole.Size = New System.Drawing.Size(10, 10)
        Me.gbRole.Visible = False
        '
        'gbQuali
        '
        Me.gbQuali.Dock = System.Windows.Forms.DockStyle.None
        Me.gbQuali.Size = New System.Drawing.Size(10, 10)
        Me.gbQuali.Visible = False
        '
        'gbDept
        '
        Me.gbDept.Dock = System.Windows.Forms.DockStyle.None
        Me.gbDept.Size = New System.Drawing.Size(10, 10)
        Me.gbDept.Visible = False
        '
        'gbStandard
        '
        Me.gbStandard.Dock = System.Windows.Forms.DockStyle.None
        Me.gbStandard.Size = New System.Drawing.Size(10, 10)
        Me.gbStandard.Visible = False
        '
        'pnlButtons
        '
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlButtons.Size = New System.Drawing.Size(10, 10)
        Me.pnlButtons.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.None
        Me.SplitContainer1.Size = New System.Drawing.Size(129, 10)
        Me.SplitContainer1.Visible = False
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.None
        Me.SplitContainer2.Size = New System.Drawing.Size(54, 10)
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.None
        Me.SplitContainer3.Size = New System.Drawing.Size(10, 54)
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.None
        Me.SplitContainer4.Size = New System.Drawing.Size(10, 54)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.SystemColors.Window
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1018, 96)
        Me.NewTitleBar1.TabIndex = 66
        Me.NewTitleBar1.Text = "Colour Settings"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nssMain
        '
        Me.nssMain.SetAllowWrap(False)
        Me.nssMain.BackColor = System.Drawing.Color.White
        Me.nssMain.SetGapSize(3)
        Me.nssMain.SetButtonWidthValue(115)
        Me.nssMain.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nssMain.SetSearchText(Nothing)
        Me.nssMain.Items = CType(resources.GetObject("nssMain.Items"), System.Collections.Generic.List(Of String))
        Me.nssMain.Location = New System.Drawing.Point(7, 106)
        Me.nssMain.Margin = New System.Windows.Forms.Padding(4)
        Me.nssMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.nssMain.Name = "nssMain"
        Me.nssMain.SetFontSize(9.749999!)
        Me.nssMain.SetButtonWidth(115)
        Me.nssMain.SelectedIndex = 0
        Me.nssMain.ShowPage(False, 0)
        Me.nssMain.Size = New System.Drawing.Size(1009, 40)
        Me.nssMain.TabIndex = 67
        '
        'nlpDepartments
        '
        Me.nlpDepartments.AutoScroll = True
        Me.nlpDepartments.Location = New System.Drawing.Point(9, 153)
        Me.nlpDepartments.Name = "nlpDepartments"
        Me.nlpDepartments.Size = New System.Drawing.Size(1007, 507)
        Me.nlpDepartments.TabIndex = 73
        '
        'nlpStandard
        '
        Me.nlpStandard.Location = New System.Drawing.Point(9, 153)
        Me.nlpStandard.Name = "nlpStandard"
        Me.nlpStandard.Size = New System.Drawing.Size(1007, 507)
        Me.nlpStandard.TabIndex = 74
        '
        'nlpOvertime
        '
        Me.nlpOvertime.AutoScroll = True
        Me.nlpOvertime.Location = New System.Drawing.Point(9, 153)
        Me.nlpOvertime.Name = "nlpOvertime"
        Me.nlpOvertime.Size = New System.Drawing.Size(1007, 507)
        Me.nlpOvertime.TabIndex = 75
        '
        'nlpAllowances
        '
        Me.nlpAllowances.Location = New System.Drawing.Point(9, 153)
        Me.nlpAllowances.Name = "nlpAllowances"
        Me.nlpAllowances.Size = New System.Drawing.Size(1007, 507)
        Me.nlpAllowances.TabIndex = 76
        '
        'nlpQualifications
        '
        Me.nlpQualifications.AutoScroll = True
        Me.nlpQualifications.Location = New System.Drawing.Point(9, 153)
        Me.nlpQualifications.Name = "nlpQualifications"
        Me.nlpQualifications.Size = New System.Drawing.Size(1007, 507)
        Me.nlpQualifications.TabIndex = 77
        '
        'nlpRoles
        '
        Me.nlpRoles.AutoScroll = True
        Me.nlpRoles.Location = New System.Drawing.Point(9, 153)
        Me.nlpRoles.Name = "nlpRoles"
        Me.nlpRoles.Size = New System.Drawing.Size(1007, 507)
        Me.nlpRoles.TabIndex = 78
        '
        'chkPastel
        '
        Me.chkPastel.AutoSize = True
        Me.chkPastel.BackColor = System.Drawing.Color.Transparent
        Me.chkPastel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkPastel.ForeColor = System.Drawing.Color.Transparent
        Me.chkPastel.Highlight = False
        Me.chkPastel.Location = New System.Drawing.Point(803, 113)
        Me.chkPastel.Name = "chkPastel"
        Me.chkPastel.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkPastel.Size = New System.Drawing.Size(202, 33)
        Me.chkPastel.TabIndex = 79
        Me.chkPastel.Text = "Pastelise the button colours?"
        Me.chkPastel.UseVisualStyleBackColor = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(890, 680)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 81
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(760, 680)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 80
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nbtExport
        '
        Me.nbtExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtExport.FlatAppearance.BorderSize = 0
        Me.nbtExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtExport.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtExport.Highlight = False
        Me.nbtExport.InvertBorder = False
        Me.nbtExport.Location = New System.Drawing.Point(145, 680)
        Me.nbtExport.Name = "nbtExport"
        Me.nbtExport.OverrideButtonColours = False
        Me.nbtExport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtExport.Size = New System.Drawing.Size(115, 33)
        Me.nbtExport.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtExport.TabIndex = 110
        Me.nbtExport.Text = "Export"
        Me.nbtExport.UseVisualStyleBackColor = False
        Me.nbtExport.VeryRound = False
        '
        'nbtImport
        '
        Me.nbtImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtImport.FlatAppearance.BorderSize = 0
        Me.nbtImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtImport.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtImport.Highlight = False
        Me.nbtImport.InvertBorder = False
        Me.nbtImport.Location = New System.Drawing.Point(24, 680)
        Me.nbtImport.Name = "nbtImport"
        Me.nbtImport.OverrideButtonColours = False
        Me.nbtImport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtImport.Size = New System.Drawing.Size(115, 33)
        Me.nbtImport.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtImport.TabIndex = 111
        Me.nbtImport.Text = "Import"
        Me.nbtImport.UseVisualStyleBackColor = False
        Me.nbtImport.VeryRound = False
        '
        'nckUseDeptColours
        '
        Me.nckUseDeptColours.AutoSize = True
        Me.nckUseDeptColours.BackColor = System.Drawing.Color.Transparent
        Me.nckUseDeptColours.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckUseDeptColours.ForeColor = System.Drawing.Color.Transparent
        Me.nckUseDeptColours.Highlight = False
        Me.nckUseDeptColours.Location = New System.Drawing.Point(350, 681)
        Me.nckUseDeptColours.Name = "nckUseDeptColours"
        Me.nckUseDeptColours.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckUseDeptColours.Size = New System.Drawing.Size(313, 33)
        Me.nckUseDeptColours.TabIndex = 112
        Me.nckUseDeptColours.Text = "Use department colours?"
        Me.nckUseDeptColours.UseVisualStyleBackColor = False
        '
        'frmNewLookSettingsColours
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1024, 728)
        Me.Controls.Add(Me.nckUseDeptColours)
        Me.Controls.Add(Me.nbtImport)
        Me.Controls.Add(Me.nbtExport)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.chkPastel)
        Me.Controls.Add(Me.nssMain)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlpAllowances)
        Me.Controls.Add(Me.nlpOvertime)
        Me.Controls.Add(Me.nlpStandard)
        Me.Controls.Add(Me.nlpDepartments)
        Me.Controls.Add(Me.nlpRoles)
        Me.Controls.Add(Me.nlpQualifications)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2568, 1441)
        Me.MinimumSize = New System.Drawing.Size(1024, 728)
        Me.Name = "frmNewLookSettingsColours"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookSettingsColours"
        Me.Controls.SetChildIndex(Me.nlpQualifications, 0)
        Me.Controls.SetChildIndex(Me.nlpRoles, 0)
        Me.Controls.SetChildIndex(Me.nlpDepartments, 0)
        Me.Controls.SetChildIndex(Me.nlpStandard, 0)
        Me.Controls.SetChildIndex(Me.nlpOvertime, 0)
        Me.Controls.SetChildIndex(Me.nlpAllowances, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nssMain, 0)
        Me.Controls.SetChildIndex(Me.pnlButtons, 0)
        Me.Controls.SetChildIndex(Me.SplitContainer1, 0)
        Me.Controls.SetChildIndex(Me.chkPastel, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nbtExport, 0)
        Me.Controls.SetChildIndex(Me.nbtImport, 0)
        Me.Controls.SetChildIndex(Me.nckUseDeptColours, 0)
        Me.pnlButtons.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nlpDepartments As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents nlpStandard As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents nlpOvertime As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents nlpAllowances As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents nlpQualifications As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents nlpRoles As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents chkPastel As NewCheckBox
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nbtExport As NewButton
    Friend WithEvents nbtImport As NewButton
    Friend WithEvents nckUseDeptColours As NewCheckBox
End Class
End Namespace
