Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptAllowancePopup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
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
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.pnlprompts = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnltop = New System.Windows.Forms.Panel()
        Me.rdClockOut = New System.Windows.Forms.RadioButton()
        Me.rdClockIn = New System.Windows.Forms.RadioButton()
        Me.rdAll = New System.Windows.Forms.RadioButton()
        Me.pnlnlbuttons = New System.Windows.Forms.Panel()
        Me.nlbtCancel = New Global.WelroDex.NewButton()
        Me.nbtSave = New Global.WelroDex.NewButton()
        Me.pnlButtons.SuspendLayout()
        Me.pnltop.SuspendLayout()
        Me.pnlnlbuttons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnDone)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 226)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(490, 46)
        Me.pnlButtons.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(403, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.Location = New System.Drawing.Point(313, 11)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.btnDone.TabIndex = 0
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'pnlprompts
        '
        Me.pnlprompts.AutoScroll = True
        Me.pnlprompts.Location = New System.Drawing.Point(0, 36)
        Me.pnlprompts.Name = "pnlprompts"
        Me.pnlprompts.Size = New System.Drawing.Size(490, 98)
        Me.pnlprompts.TabIndex = 1
        '
        'pnltop
        '
        Me.pnltop.Controls.Add(Me.rdClockOut)
        Me.pnltop.Controls.Add(Me.rdClockIn)
        Me.pnltop.Controls.Add(Me.rdAll)
        Me.pnltop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltop.Location = New System.Drawing.Point(0, 0)
        Me.pnltop.Name = "pnltop"
        Me.pnltop.Size = New System.Drawing.Size(490, 36)
        Me.pnltop.TabIndex = 2
        '
        'rdClockOut
        '
        Me.rdClockOut.AutoSize = True
        Me.rdClockOut.Location = New System.Drawing.Point(298, 7)
        Me.rdClockOut.Name = "rdClockOut"
        Me.rdClockOut.Size = New System.Drawing.Size(101, 17)
        Me.rdClockOut.TabIndex = 2
        Me.rdClockOut.Text = "On Clock Out"
        Me.rdClockOut.UseVisualStyleBackColor = True
        '
        'rdClockIn
        '
        Me.rdClockIn.AutoSize = True
        Me.rdClockIn.Location = New System.Drawing.Point(179, 7)
        Me.rdClockIn.Name = "rdClockIn"
        Me.rdClockIn.Size = New System.Drawing.Size(90, 17)
        Me.rdClockIn.TabIndex = 1
        Me.rdClockIn.Text = "Workdays Allowances"
        Me.rdClockIn.UseVisualStyleBackColor = True
        '
        'rdAll
        '
        Me.rdAll.AutoSize = True
        Me.rdAll.Checked = True
        Me.rdAll.Location = New System.Drawing.Point(13, 7)
        Me.rdAll.Name = "rdAll"
        Me.rdAll.Size = New System.Drawing.Size(132, 17)
        Me.rdAll.TabIndex = 0
        Me.rdAll.TabStop = True
        Me.rdAll.Text = "All"
        Me.rdAll.UseVisualStyleBackColor = True
        '
        'pnlnlbuttons
        '
        Me.pnlnlbuttons.BackColor = System.Drawing.Color.White
        Me.pnlnlbuttons.Controls.Add(Me.nlbtCancel)
        Me.pnlnlbuttons.Controls.Add(Me.nbtSave)
        Me.pnlnlbuttons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlnlbuttons.Location = New System.Drawing.Point(0, 180)
        Me.pnlnlbuttons.Name = "pnlnlbuttons"
        Me.pnlnlbuttons.Size = New System.Drawing.Size(490, 46)
        Me.pnlnlbuttons.TabIndex = 3
        '
        'nlbtCancel
        '
        Me.nlbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtCancel.FlatAppearance.BorderSize = 0
        Me.nlbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtCancel.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtCancel.Highlight = False
        Me.nlbtCancel.InvertBorder = False
        Me.nlbtCancel.Location = New System.Drawing.Point(281, 7)
        Me.nlbtCancel.Name = "nlbtCancel"
        Me.nlbtCancel.OverrideButtonColours = False
        Me.nlbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtCancel.Size = New System.Drawing.Size(90, 33)
        Me.nlbtCancel.Style = Global.WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlbtCancel.TabIndex = 1
        Me.nlbtCancel.Text = StringTable.StringTable.GetMessageText(221486)
        Me.nlbtCancel.UseVisualStyleBackColor = False
        Me.nlbtCancel.VeryRound = False
        '
        'nbtSave
        '
        Me.nbtSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtSave.FlatAppearance.BorderSize = 0
        Me.nbtSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtSave.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtSave.Highlight = False
        Me.nbtSave.InvertBorder = False
        Me.nbtSave.Location = New System.Drawing.Point(394, 7)
        Me.nbtSave.Name = "nbtSave"
        Me.nbtSave.OverrideButtonColours = False
        Me.nbtSave.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtSave.Size = New System.Drawing.Size(84, 33)
        Me.nbtSave.Style = Global.WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nbtSave.TabIndex = 0
        Me.nbtSave.Text = StringTable.StringTable.GetMessageText(663950)
        Me.nbtSave.UseVisualStyleBackColor = False
        Me.nbtSave.VeryRound = False
        '
        'frmOptAllowancePopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(490, 272)
        Me.Controls.Add(Me.pnlnlbuttons)
        Me.Controls.Add(Me.pnlprompts)
        Me.Controls.Add(Me.pnltop)
        Me.Controls.Add(Me.pnlButtons)
        Me.Name = "frmOptAllowancePopup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Allowances"
        Me.pnlButtons.ResumeLayout(False)
        Me.pnltop.ResumeLayout(False)
        Me.pnltop.PerformLayout()
        Me.pnlnlbuttons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents pnlprompts As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnltop As System.Windows.Forms.Panel
    Friend WithEvents rdClockOut As System.Windows.Forms.RadioButton
    Friend WithEvents rdClockIn As System.Windows.Forms.RadioButton
    Friend WithEvents rdAll As System.Windows.Forms.RadioButton
    Friend WithEvents pnlnlbuttons As System.Windows.Forms.Panel
    Friend WithEvents nbtSave As WelroDex.NewButton
    Friend WithEvents nlbtCancel As WelroDex.NewButton
End Class
End Namespace
