' Builds a colour dialog: nested split containers hold five scrolling group panels above a bottom
' button row, with names and captions looked up by id from the string table.
Namespace WelroDex
Partial Public Class frmColours
    Inherits System.Windows.Forms.Form

#Region "Form Methods"

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.clrPick = New System.Windows.Forms.ColorDialog()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnHighlight = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.gbAllow = New System.Windows.Forms.GroupBox()
        Me.pnlAllow = New System.Windows.Forms.FlowLayoutPanel()
        Me.gbRole = New System.Windows.Forms.GroupBox()
        Me.pnlRole = New System.Windows.Forms.FlowLayoutPanel()
        Me.gbQuali = New System.Windows.Forms.GroupBox()
        Me.pnlQuali = New System.Windows.Forms.FlowLayoutPanel()
        Me.gbDept = New System.Windows.Forms.GroupBox()
        Me.pnlDept = New System.Windows.Forms.FlowLayoutPanel()
        Me.gbStandard = New System.Windows.Forms.GroupBox()
        Me.pnlStandard = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.gbAllow.SuspendLayout()
        Me.gbRole.SuspendLayout()
        Me.gbQuali.SuspendLayout()
        Me.gbDept.SuspendLayout()
        Me.gbStandard.SuspendLayout()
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
        'clrPick
        '
        Me.clrPick.FullOpen = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(644, 44)
        Me.btnCancel.Name = CStr(GetObjectByIndex(210870))
        Me.btnCancel.Size = New System.Drawing.Size(100, 23)
        Me.btnCancel.TabIndex = 55
        Me.btnCancel.Text = CStr(GetObjectByIndex(35228))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(539, 44)
        Me.btnOK.Name = CStr(GetObjectByIndex(212892))
        Me.btnOK.Size = New System.Drawing.Size(100, 23)
        Me.btnOK.TabIndex = 54
        Me.btnOK.Text = Global.StringTable.StringTable.GetMessageText(323728)
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnHighlight
        '
        Me.btnHighlight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHighlight.Location = New System.Drawing.Point(588, 6)
        Me.btnHighlight.Name = CStr(GetObjectByIndex(323758))
        Me.btnHighlight.Size = New System.Drawing.Size(156, 23)
        Me.btnHighlight.TabIndex = 56
        Me.btnHighlight.Text = Global.StringTable.StringTable.GetMessageText(323786)
        Me.btnHighlight.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(433, 44)
        Me.btnExport.Name = CStr(GetObjectByIndex(224026))
        Me.btnExport.Size = New System.Drawing.Size(100, 23)
        Me.btnExport.TabIndex = 57
        Me.btnExport.Text = CStr(GetObjectByIndex(323826))
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(327, 44)
        Me.btnImport.Name = Global.StringTable.StringTable.GetMessageText(323842)
        Me.btnImport.Size = New System.Drawing.Size(100, 23)
        Me.btnImport.TabIndex = 58
        Me.btnImport.Text = Global.StringTable.StringTable.GetMessageText(323864)
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'gbAllow
        '
        Me.gbAllow.Controls.Add(Me.pnlAllow)
        Me.gbAllow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbAllow.Location = New System.Drawing.Point(0, 0)
        Me.gbAllow.Name = Global.StringTable.StringTable.GetMessageText(323880)
        Me.gbAllow.Padding = New System.Windows.Forms.Padding(10)
        Me.gbAllow.Size = New System.Drawing.Size(256, 147)
        Me.gbAllow.TabIndex = 1
        Me.gbAllow.TabStop = False
        Me.gbAllow.Text = CStr(GetObjectByIndex(164410))
        '
        'pnlAllow
        '
        Me.pnlAllow.AutoScroll = True
        Me.pnlAllow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAllow.Location = New System.Drawing.Point(10, 23)
        Me.pnlAllow.Name = CStr(GetObjectByIndex(323898))
        Me.pnlAllow.Size = New System.Drawing.Size(236, 114)
        Me.pnlAllow.TabIndex = 1
        '
        'gbRole
        '
        Me.gbRole.Controls.Add(Me.pnlRole)
        Me.gbRole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbRole.Location = New System.Drawing.Point(0, 0)
        Me.gbRole.Name = CStr(GetObjectByIndex(323918))
        Me.gbRole.Padding = New System.Windows.Forms.Padding(10)
        Me.gbRole.Size = New System.Drawing.Size(250, 552)
        Me.gbRole.TabIndex = 0
        Me.gbRole.TabStop = False
        Me.gbRole.Text = CStr(GetObjectByIndex(304398))
        '
        'pnlRole
        '
        Me.pnlRole.AutoScroll = True
        Me.pnlRole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRole.Location = New System.Drawing.Point(10, 23)
        Me.pnlRole.Name = CStr(GetObjectByIndex(323934))
        Me.pnlRole.Size = New System.Drawing.Size(230, 519)
        Me.pnlRole.TabIndex = 1
        '
        'gbQuali
        '
        Me.gbQuali.Controls.Add(Me.pnlQuali)
        Me.gbQuali.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbQuali.Location = New System.Drawing.Point(0, 0)
        Me.gbQuali.Name = Global.StringTable.StringTable.GetMessageText(323952)
        Me.gbQuali.Padding = New System.Windows.Forms.Padding(10)
        Me.gbQuali.Size = New System.Drawing.Size(256, 158)
        Me.gbQuali.TabIndex = 2
        Me.gbQuali.TabStop = False
        Me.gbQuali.Text = CStr(GetObjectByIndex(303272))
        '
        'pnlQuali
        '
        Me.pnlQuali.AutoScroll = True
        Me.pnlQuali.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlQuali.Location = New System.Drawing.Point(10, 23)
        Me.pnlQuali.Name = Global.StringTable.StringTable.GetMessageText(323970)
        Me.pnlQuali.Size = New System.Drawing.Size(236, 125)
        Me.pnlQuali.TabIndex = 1
        '
        'gbDept
        '
        Me.gbDept.Controls.Add(Me.pnlDept)
        Me.gbDept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbDept.Location = New System.Drawing.Point(0, 0)
        Me.gbDept.Margin = New System.Windows.Forms.Padding(20, 3, 3, 3)
        Me.gbDept.Name = CStr(GetObjectByIndex(323990))
        Me.gbDept.Padding = New System.Windows.Forms.Padding(10)
        Me.gbDept.Size = New System.Drawing.Size(250, 552)
        Me.gbDept.TabIndex = 0
        Me.gbDept.TabStop = False
        Me.gbDept.Text = Global.StringTable.StringTable.GetMessageText(44968)
        '
        'pnlDept
        '
        Me.pnlDept.AutoScroll = True
        Me.pnlDept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDept.Location = New System.Drawing.Point(10, 23)
        Me.pnlDept.Name = CStr(GetObjectByIndex(324006))
        Me.pnlDept.Size = New System.Drawing.Size(230, 519)
        Me.pnlDept.TabIndex = 0
        '
        'gbStandard
        '
        Me.gbStandard.Controls.Add(Me.pnlStandard)
        Me.gbStandard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbStandard.Location = New System.Drawing.Point(0, 0)
        Me.gbStandard.Name = CStr(GetObjectByIndex(324024))
        Me.gbStandard.Padding = New System.Windows.Forms.Padding(10)
        Me.gbStandard.Size = New System.Drawing.Size(256, 239)
        Me.gbStandard.TabIndex = 3
        Me.gbStandard.TabStop = False
        Me.gbStandard.Text = CStr(GetObjectByIndex(146388))
        '
        'pnlStandard
        '
        Me.pnlStandard.AutoScroll = True
        Me.pnlStandard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStandard.Location = New System.Drawing.Point(10, 23)
        Me.pnlStandard.Name = Global.StringTable.StringTable.GetMessageText(324048)
        Me.pnlStandard.Size = New System.Drawing.Size(236, 206)
        Me.pnlStandard.TabIndex = 0
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnHighlight)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnExport)
        Me.pnlButtons.Controls.Add(Me.btnImport)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(10, 572)
        Me.pnlButtons.Name = Global.StringTable.StringTable.GetMessageText(315406)
        Me.pnlButtons.Size = New System.Drawing.Size(764, 79)
        Me.pnlButtons.TabIndex = 59
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(10, 20)
        Me.SplitContainer1.Name = CStr(GetObjectByIndex(306758))
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gbDept)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2MinSize = 100
        Me.SplitContainer1.Size = New System.Drawing.Size(764, 552)
        Me.SplitContainer1.SplitterDistance = 250
        Me.SplitContainer1.TabIndex = 60
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = CStr(GetObjectByIndex(311590))
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.gbRole)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(510, 552)
        Me.SplitContainer2.SplitterDistance = 250
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = Global.StringTable.StringTable.GetMessageText(324074)
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.gbStandard)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer3.Size = New System.Drawing.Size(256, 552)
        Me.SplitContainer3.SplitterDistance = 239
        Me.SplitContainer3.TabIndex = 0
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = CStr(GetObjectByIndex(324108))
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.gbAllow)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.gbQuali)
        Me.SplitContainer4.Size = New System.Drawing.Size(256, 309)
        Me.SplitContainer4.SplitterDistance = 147
        Me.SplitContainer4.TabIndex = 0
        '
        'frmColours
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 661)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.pnlButtons)
        Me.MinimumSize = New System.Drawing.Size(800, 650)
        Me.Name = CStr(GetObjectByIndex(324142))
        Me.Padding = New System.Windows.Forms.Padding(10, 20, 10, 10)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = CStr(GetObjectByIndex(324166))
        Me.gbAllow.ResumeLayout(False)
        Me.gbRole.ResumeLayout(False)
        Me.gbQuali.ResumeLayout(False)
        Me.gbDept.ResumeLayout(False)
        Me.gbStandard.ResumeLayout(False)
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

    End Sub
#End Region

    ''' <summary>
    ''' Returns text typed as Object, so callers wrap it in CStr.
    ''' </summary>
    Friend Shared Function GetObjectByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub ApplyPastelColours()
        Global.App.RosterHelpers.ApplyPastelColours()
    End Sub

    ''' <summary>
    ''' Throws unless target is a List(Of detColour).
    ''' </summary>
    Friend Shared Function GetColourListCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of detColour)).Count
    End Function

    Friend Shared Function GetCurrentDate() As Date
        Return Today
    End Function
End Class
End Namespace
