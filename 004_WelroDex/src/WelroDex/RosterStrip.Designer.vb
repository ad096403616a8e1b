Namespace WelroDex
Partial Class RosterStrip
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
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
        Me.mnuRightClick.SuspendLayout()
        Me.SuspendLayout()
        '
        'tipMain
        '
        Me.tipMain.AutomaticDelay = 0
        Me.tipMain.IsBalloon = True
        Me.tipMain.ShowAlways = True
        '
        'mnuRightClick
        '
        Me.mnuRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiCut, Me.tsmiCopy, Me.tsmiCopyAcross, Me.tsmiPaste, Me.tsmiInsertIntoShift, Me.tsmiInsertRow, Me.tsmiClear, Me.tssUntil, Me.tsmiUntilTime, Me.tsmiFromOpen, Me.tsmiOpenUntilClose, Me.tsmiOpenUntilRequired, Me.tsmiUntilClose, Me.tsmiUntilRequired, Me.tstbCustom, Me.tsmiFromFirstPatient, Me.tsmiFromPatientUntilClose, Me.tsmiFromPatientUntilRequired, Me.tstbSearchSeperator, Me.tstbSearch})
        Me.mnuRightClick.Name = GetResourceString(301334)
        Me.mnuRightClick.Size = New System.Drawing.Size(211, 421)
        '
        'tsmiCut
        '
        Me.tsmiCut.Name = GetResourceString(301354)
        Me.tsmiCut.Size = New System.Drawing.Size(210, 22)
        Me.tsmiCut.Text = CStr(GetResourceString(301372))
        '
        'tsmiCopy
        '
        Me.tsmiCopy.Name = StringResources2.StringTable.GetMessageText(301382)
        Me.tsmiCopy.Size = New System.Drawing.Size(210, 22)
        Me.tsmiCopy.Text = StringResources2.StringTable.GetMessageText(301402)
        '
        'tsmiCopyAcross
        '
        Me.tsmiCopyAcross.Name = StringResources2.StringTable.GetMessageText(301414)
        Me.tsmiCopyAcross.Size = New System.Drawing.Size(210, 22)
        Me.tsmiCopyAcross.Text = StringResources2.StringTable.GetMessageText(301446)
        '
        'tsmiPaste
        '
        Me.tsmiPaste.Name = CStr(GetResourceString(301486))
        Me.tsmiPaste.Size = New System.Drawing.Size(210, 22)
        Me.tsmiPaste.Text = StringResources2.StringTable.GetMessageText(301508)
        '
        'tsmiInsertIntoShift
        '
        Me.tsmiInsertIntoShift.Name = CStr(GetResourceString(301522))
        Me.tsmiInsertIntoShift.Size = New System.Drawing.Size(210, 22)
        Me.tsmiInsertIntoShift.Text = GetResourceString(301564)
        '
        'tsmiInsertRow
        '
        Me.tsmiInsertRow.Name = GetResourceString(301608)
        Me.tsmiInsertRow.Size = New System.Drawing.Size(210, 22)
        Me.tsmiInsertRow.Text = StringResources2.StringTable.GetMessageText(301638)
        '
        'tsmiClear
        '
        Me.tsmiClear.Name = GetResourceString(301662)
        Me.tsmiClear.Size = New System.Drawing.Size(210, 22)
        Me.tsmiClear.Text = GetResourceString(32270)
        '
        'tssUntil
        '
        Me.tssUntil.Name = GetResourceString(301684)
        Me.tssUntil.Size = New System.Drawing.Size(207, 6)
        '
        'tsmiUntilTime
        '
        Me.tsmiUntilTime.Name = StringResources2.StringTable.GetMessageText(301704)
        Me.tsmiUntilTime.Size = New System.Drawing.Size(210, 22)
        Me.tsmiUntilTime.Text = GetResourceString(301734)
        '
        'tsmiFromOpen
        '
        Me.tsmiFromOpen.Name = CStr(GetResourceString(301758))
        Me.tsmiFromOpen.Size = New System.Drawing.Size(210, 22)
        Me.tsmiFromOpen.Text = GetResourceString(301786)
        '
        'tsmiOpenUntilClose
        '
        Me.tsmiOpenUntilClose.Name = StringResources2.StringTable.GetMessageText(301808)
        Me.tsmiOpenUntilClose.Size = New System.Drawing.Size(210, 22)
        Me.tsmiOpenUntilClose.Text = GetResourceString(301848)
        '
        'tsmiOpenUntilRequired
        '
        Me.tsmiOpenUntilRequired.Name = CStr(GetResourceString(301884))
        Me.tsmiOpenUntilRequired.Size = New System.Drawing.Size(210, 22)
        Me.tsmiOpenUntilRequired.Text = GetResourceString(301930)
        '
        'tsmiUntilClose
        '
        Me.tsmiUntilClose.Name = StringResources2.StringTable.GetMessageText(301972)
        Me.tsmiUntilClose.Size = New System.Drawing.Size(210, 22)
        Me.tsmiUntilClose.Text = StringResources2.StringTable.GetMessageText(302004)
        '
        'tsmiUntilRequired
        '
        Me.tsmiUntilRequired.Name = CStr(GetResourceString(302030))
        Me.tsmiUntilRequired.Size = New System.Drawing.Size(210, 22)
        Me.tsmiUntilRequired.Text = GetResourceString(302068)
        '
        'tstbCustom
        '
        Me.tstbCustom.Name = GetResourceString(302100)
        Me.tstbCustom.Size = New System.Drawing.Size(207, 6)
        '
        'tsmiFromFirstPatient
        '
        Me.tsmiFromFirstPatient.Name = CStr(GetResourceString(302124))
        Me.tsmiFromFirstPatient.Size = New System.Drawing.Size(210, 22)
        Me.tsmiFromFirstPatient.Text = StringResources2.StringTable.GetMessageText(302168)
        '
        'tsmiFromPatientUntilClose
        '
        Me.tsmiFromPatientUntilClose.Name = GetResourceString(302208)
        Me.tsmiFromPatientUntilClose.Size = New System.Drawing.Size(210, 22)
        Me.tsmiFromPatientUntilClose.Text = StringResources2.StringTable.GetMessageText(302262)
        '
        'tsmiFromPatientUntilRequired
        '
        Me.tsmiFromPatientUntilRequired.Name = CStr(GetResourceString(302316))
        Me.tsmiFromPatientUntilRequired.Size = New System.Drawing.Size(210, 22)
        Me.tsmiFromPatientUntilRequired.Text = GetResourceString(302376)
        '
        'tstbSearchSeperator
        '
        Me.tstbSearchSeperator.Name = GetResourceString(302436)
        Me.tstbSearchSeperator.Size = New System.Drawing.Size(207, 6)
        Me.tstbSearchSeperator.Visible = False
        '
        'tstbSearch
        '
        Me.tstbSearch.Name = StringResources2.StringTable.GetMessageText(302478)
        Me.tstbSearch.Size = New System.Drawing.Size(100, 23)
        Me.tstbSearch.Visible = False
        '
        'RosterStrip
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = GetControlColor()
        Me.DoubleBuffered = True
        Me.Name = StringResources2.StringTable.GetMessageText(302502)
        Me.Size = New System.Drawing.Size(518, 24)
        Me.mnuRightClick.ResumeLayout(False)
        Me.mnuRightClick.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tipMain As System.Windows.Forms.ToolTip
    Friend WithEvents mnuRightClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssUntil As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmiUntilClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiUntilRequired As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiInsertRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCopyAcross As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tstbSearchSeperator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tstbSearch As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsmiFromOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiOpenUntilRequired As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiOpenUntilClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tstbCustom As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmiFromFirstPatient As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiFromPatientUntilClose As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
