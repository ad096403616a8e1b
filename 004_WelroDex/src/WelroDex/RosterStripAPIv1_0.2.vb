Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

    'Components declaration

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiCopyAcross = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiInsertIntoShift = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiInsertRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.tssUntil = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiUntilTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiFromOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiOpenUntilClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiOpenUntilRequired = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiUntilClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiUntilRequired = New System.Windows.Forms.ToolStripMenuItem()
        Me.tstbCustom = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiFromFirstPatient = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiFromPatientUntilClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiFromPatientUntilRequired = New System.Windows.Forms.ToolStripMenuItem()
        Me.tstbSearchSeperator = New System.Windows.Forms.ToolStripSeparator()
        Me.tstbSearch = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRightClick.SuspendLayout()
        Me.SuspendLayout()
        '
        'tipMain
        '
        Me.tipMain.AutomaticDelay = 0
        Me.tipMain.AutoPopDelay = 10000
        Me.tipMain.InitialDelay = 0
        Me.tipMain.IsBalloon = True
        Me.tipMain.ReshowDelay = 0
        Me.tipMain.ShowAlways = True
        '
        'mnuRightClick
        '
        Me.mnuRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiCut, Me.tsmiCopy, Me.tsmiCopyAcross, Me.tsmiPaste, Me.tsmiInsertIntoShift, Me.tsmiInsertRow, Me.tsmiClear, Me.tssUntil, Me.tsmiUntilTime, Me.tsmiFromOpen, Me.tsmiOpenUntilClose, Me.tsmiOpenUntilRequired, Me.tsmiUntilClose, Me.tsmiUntilRequired, Me.tstbCustom, Me.tsmiFromFirstPatient, Me.tsmiFromPatientUntilClose, Me.tsmiFromPatientUntilRequired, Me.tstbSearchSeperator, Me.tstbSearch, Me.ToolStripSeparator1})
        Me.mnuRightClick.Name = CStr(GetResourceString(301334))
        Me.mnuRightClick.Size = New System.Drawing.Size(211, 427)
        '
        'tsmiCut
        '
        Me.tsmiCut.Name = CStr(GetResourceString(301354))
        Me.tsmiCut.Size = New System.Drawing.Size(210, 22)
        Me.tsmiCut.Text = CStr(GetResourceString(301372))
        '
        'tsmiCopy
        '
        Me.tsmiCopy.Name = StringTable.StringTable.GetMessageText(301382)
        Me.tsmiCopy.Size = New System.Drawing.Size(210, 22)
        Me.tsmiCopy.Text = CStr(GetResourceString(301402))
        '
        'tsmiCopyAcross
        '
        Me.tsmiCopyAcross.Name = StringTable.StringTable.GetMessageText(301414)
        Me.tsmiCopyAcross.Size = New System.Drawing.Size(210, 22)
        Me.tsmiCopyAcross.Text = CStr(GetResourceString(301446))
        '
        'tsmiPaste
        '
        Me.tsmiPaste.Name = CStr(GetResourceString(301486))
        Me.tsmiPaste.Size = New System.Drawing.Size(210, 22)
        Me.tsmiPaste.Text = CStr(GetResourceString(301508))
        '
        'tsmiInsertIntoShift
        '
        Me.tsmiInsertIntoShift.Name = CStr(GetResourceString(301522))
        Me.tsmiInsertIntoShift.Size = New System.Drawing.Size(210, 22)
        Me.tsmiInsertIntoShift.Text = CStr(GetResourceString(301564))
        '
        'tsmiInsertRow
        '
        Me.tsmiInsertRow.Name = StringTable.StringTable.GetMessageText(301608)
        Me.tsmiInsertRow.Size = New System.Drawing.Size(210, 22)
        Me.tsmiInsertRow.Text = StringTable.StringTable.GetMessageText(301638)
        '
        'tsmiClear
        '
        Me.tsmiClear.Name = CStr(GetResourceString(301662))
        Me.tsmiClear.Size = New System.Drawing.Size(210, 22)
        Me.tsmiClear.Text = CStr(GetResourceString(32270))
        '
        'tssUntil
        '
        Me.tssUntil.Name = CStr(GetResourceString(301684))
        Me.tssUntil.Size = New System.Drawing.Size(207, 6)
        '
        'tsmiUntilTime
        '
        Me.tsmiUntilTime.Name = CStr(GetResourceString(301704))
        Me.tsmiUntilTime.Size = New System.Drawing.Size(210, 22)
        Me.tsmiUntilTime.Text = CStr(GetResourceString(301734))
        '
        'tsmiFromOpen
        '
        Me.tsmiFromOpen.Name = CStr(GetResourceString(301758))
        Me.tsmiFromOpen.Size = New System.Drawing.Size(210, 22)
        Me.tsmiFromOpen.Text = StringTable.StringTable.GetMessageText(301786)
        '
        'tsmiOpenUntilClose
        '
        Me.tsmiOpenUntilClose.Name = CStr(GetResourceString(301808))
        Me.tsmiOpenUntilClose.Size = New System.Drawing.Size(210, 22)
        Me.tsmiOpenUntilClose.Text = CStr(GetResourceString(301848))
        '
        'tsmiOpenUntilRequired
        '
        Me.tsmiOpenUntilRequired.Name = StringTable.StringTable.GetMessageText(301884)
        Me.tsmiOpenUntilRequired.Size = New System.Drawing.Size(210, 22)
        Me.tsmiOpenUntilRequired.Text = StringTable.StringTable.GetMessageText(301930)
        '
        'tsmiUntilClose
        '
        Me.tsmiUntilClose.Name = CStr(GetResourceString(301972))
        Me.tsmiUntilClose.Size = New System.Drawing.Size(210, 22)
        Me.tsmiUntilClose.Text = StringTable.StringTable.GetMessageText(302004)
        '
        'tsmiUntilRequired
        '
        Me.tsmiUntilRequired.Name = CStr(GetResourceString(302030))
        Me.tsmiUntilRequired.Size = New System.Drawing.Size(210, 22)
        Me.tsmiUntilRequired.Text = CStr(GetResourceString(302068))
        '
        'tstbCustom
        '
        Me.tstbCustom.Name = CStr(GetResourceString(302100))
        Me.tstbCustom.Size = New System.Drawing.Size(207, 6)
        '
        'tsmiFromFirstPatient
        '
        Me.tsmiFromFirstPatient.Name = CStr(GetResourceString(302124))
        Me.tsmiFromFirstPatient.Size = New System.Drawing.Size(210, 22)
        Me.tsmiFromFirstPatient.Text = StringTable.StringTable.GetMessageText(302168)
        '
        'tsmiFromPatientUntilClose
        '
        Me.tsmiFromPatientUntilClose.Name = StringTable.StringTable.GetMessageText(302208)
        Me.tsmiFromPatientUntilClose.Size = New System.Drawing.Size(210, 22)
        Me.tsmiFromPatientUntilClose.Text = StringTable.StringTable.GetMessageText(302262)
        '
        'tsmiFromPatientUntilRequired
        '
        Me.tsmiFromPatientUntilRequired.Name = CStr(GetResourceString(302316))
        Me.tsmiFromPatientUntilRequired.Size = New System.Drawing.Size(210, 22)
        Me.tsmiFromPatientUntilRequired.Text = StringTable.StringTable.GetMessageText(302376)
        '
        'tstbSearchSeperator
        '
        Me.tstbSearchSeperator.Name = CStr(GetResourceString(302436))
        Me.tstbSearchSeperator.Size = New System.Drawing.Size(207, 6)
        Me.tstbSearchSeperator.Visible = False
        '
        'tstbSearch
        '
        Me.tstbSearch.Name = CStr(GetResourceString(302478))
        Me.tstbSearch.Size = New System.Drawing.Size(100, 23)
        Me.tstbSearch.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = CStr(GetResourceString(304242))
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(207, 6)
        '
        'RosterStripAPIv1_0
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.DoubleBuffered = True
        Me.Name = CStr(GetResourceString(304284))
        Me.Size = New System.Drawing.Size(518, 24)
        Me.mnuRightClick.ResumeLayout(False)
        Me.mnuRightClick.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
