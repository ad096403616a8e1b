Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmNewLookPubHolsAdd
    Inherits WelroDex.frmPubHolsAdd

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookPubHolsAdd))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.ndtPubHol = New WelroDex.NewDateTimePicker()
        Me.nckPartDay = New WelroDex.NewGroupCheck()
        Me.nlbAnd = New WelroDex.NewLabel()
        Me.nlRadBetweenTimes = New WelroDex.NewRadioButton()
        Me.ndtPartDayTo = New WelroDex.NewDateTimePicker()
        Me.nlradBeforeTime = New WelroDex.NewRadioButton()
        Me.nlradAfterTime = New WelroDex.NewRadioButton()
        Me.ndtPartDayFrom = New WelroDex.NewDateTimePicker()
        Me.chkPartDay.SuspendLayout()
        Me.nckPartDay.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(81, 107)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Visible = False
        '
        'dtpPubHol
        '
        Me.dtpPubHol.Location = New System.Drawing.Point(81, 107)
        Me.dtpPubHol.Margin = New System.Windows.Forms.Padding(4)
        Me.dtpPubHol.Size = New System.Drawing.Size(10, 20)
        Me.dtpPubHol.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(95, 147)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(95, 147)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'dtpTimeFrom
        '
        Me.dtpTimeFrom.Visible = False
        '
        'chkPartDay
        '
        Me.chkPartDay.Location = New System.Drawing.Point(81, 107)
        Me.chkPartDay.Margin = New System.Windows.Forms.Padding(5)
        Me.chkPartDay.Size = New System.Drawing.Size(24, 50)
        Me.chkPartDay.Visible = False
        Me.chkPartDay.Controls.SetChildIndex(Me.radBetween, 0)
        Me.chkPartDay.Controls.SetChildIndex(Me.dtpTimeTo, 0)
        Me.chkPartDay.Controls.SetChildIndex(Me.radBefore, 0)
        Me.chkPartDay.Controls.SetChildIndex(Me.radAfter, 0)
        Me.chkPartDay.Controls.SetChildIndex(Me.dtpTimeFrom, 0)
        '
        'radAfter
        '
        Me.radAfter.Visible = False
        '
        'radBefore
        '
        Me.radBefore.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(508, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Add Public Holiday"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(376, 337)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(246, 337)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(47, 103)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(41, 18)
        Me.NewLabel1.TabIndex = 79
        Me.NewLabel1.Text = "Date"
        '
        'ndtPubHol
        '
        Me.ndtPubHol.AllowBlank = False
        Me.ndtPubHol.AutoSize = True
        Me.ndtPubHol.FirstDayOfWeek = 7
        Me.ndtPubHol.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtPubHol.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.ndtPubHol.Location = New System.Drawing.Point(50, 124)
        Me.ndtPubHol.MaximumSize = New System.Drawing.Size(145, 33)
        Me.ndtPubHol.MinimumSize = New System.Drawing.Size(145, 33)
        Me.ndtPubHol.Name = "ndtPubHol"
        Me.ndtPubHol.Size = New System.Drawing.Size(145, 33)
        Me.ndtPubHol.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.ndtPubHol.TabIndex = 80
        Me.ndtPubHol.TabStop = False
        '
        'nckPartDay
        '
        Me.nckPartDay.Controls.Add(Me.nlbAnd)
        Me.nckPartDay.Controls.Add(Me.nlRadBetweenTimes)
        Me.nckPartDay.Controls.Add(Me.ndtPartDayTo)
        Me.nckPartDay.Controls.Add(Me.nlradBeforeTime)
        Me.nckPartDay.Controls.Add(Me.nlradAfterTime)
        Me.nckPartDay.Controls.Add(Me.ndtPartDayFrom)
        Me.nckPartDay.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckPartDay.HideContainer = False
        Me.nckPartDay.Location = New System.Drawing.Point(35, 165)
        Me.nckPartDay.Margin = New System.Windows.Forms.Padding(4)
        Me.nckPartDay.Name = "nckPartDay"
        Me.nckPartDay.Size = New System.Drawing.Size(472, 165)
        Me.nckPartDay.TabIndex = 81
        Me.nckPartDay.Text = "Part Day"
        '
        'nlbAnd
        '
        Me.nlbAnd.AutoSize = True
        Me.nlbAnd.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbAnd.Location = New System.Drawing.Point(292, 86)
        Me.nlbAnd.Name = "nlbAnd"
        Me.nlbAnd.Size = New System.Drawing.Size(34, 18)
        Me.nlbAnd.TabIndex = 85
        Me.nlbAnd.Text = "And"
        Me.nlbAnd.Visible = False
        '
        'nlRadBetweenTimes
        '
        Me.nlRadBetweenTimes.AutoSize = True
        Me.nlRadBetweenTimes.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlRadBetweenTimes.Highlight = False
        Me.nlRadBetweenTimes.Location = New System.Drawing.Point(15, 118)
        Me.nlRadBetweenTimes.Name = "nlRadBetweenTimes"
        Me.nlRadBetweenTimes.Size = New System.Drawing.Size(150, 33)
        Me.nlRadBetweenTimes.TabIndex = 84
        Me.nlRadBetweenTimes.TabStop = True
        Me.nlRadBetweenTimes.Text = "Between Times"
        Me.nlRadBetweenTimes.UseVisualStyleBackColor = False
        '
        'ndtPartDayTo
        '
        Me.ndtPartDayTo.AllowBlank = False
        Me.ndtPartDayTo.AutoSize = True
        Me.ndtPartDayTo.FirstDayOfWeek = 7
        Me.ndtPartDayTo.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtPartDayTo.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.ndtPartDayTo.Location = New System.Drawing.Point(341, 78)
        Me.ndtPartDayTo.MaximumSize = New System.Drawing.Size(120, 33)
        Me.ndtPartDayTo.MinimumSize = New System.Drawing.Size(120, 33)
        Me.ndtPartDayTo.Name = "ndtPartDayTo"
        Me.ndtPartDayTo.Size = New System.Drawing.Size(120, 33)
        Me.ndtPartDayTo.Style = WelroDex.NewDateTimePicker.PickerStyle.TIME
        Me.ndtPartDayTo.TabIndex = 84
        Me.ndtPartDayTo.TabStop = False
        Me.ndtPartDayTo.Visible = False
        '
        'nlradBeforeTime
        '
        Me.nlradBeforeTime.AutoSize = True
        Me.nlradBeforeTime.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradBeforeTime.Highlight = False
        Me.nlradBeforeTime.Location = New System.Drawing.Point(15, 79)
        Me.nlradBeforeTime.Name = "nlradBeforeTime"
        Me.nlradBeforeTime.Size = New System.Drawing.Size(126, 33)
        Me.nlradBeforeTime.TabIndex = 83
        Me.nlradBeforeTime.TabStop = True
        Me.nlradBeforeTime.Text = "Before Time"
        Me.nlradBeforeTime.UseVisualStyleBackColor = False
        '
        'nlradAfterTime
        '
        Me.nlradAfterTime.AutoSize = True
        Me.nlradAfterTime.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradAfterTime.Highlight = False
        Me.nlradAfterTime.Location = New System.Drawing.Point(15, 40)
        Me.nlradAfterTime.Name = "nlradAfterTime"
        Me.nlradAfterTime.Size = New System.Drawing.Size(115, 33)
        Me.nlradAfterTime.TabIndex = 82
        Me.nlradAfterTime.TabStop = True
        Me.nlradAfterTime.Text = "After Time"
        Me.nlradAfterTime.UseVisualStyleBackColor = False
        '
        'ndtPartDayFrom
        '
        Me.ndtPartDayFrom.AllowBlank = False
        Me.ndtPartDayFrom.AutoSize = True
        Me.ndtPartDayFrom.FirstDayOfWeek = 7
        Me.ndtPartDayFrom.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtPartDayFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.ndtPartDayFrom.Location = New System.Drawing.Point(161, 78)
        Me.ndtPartDayFrom.MaximumSize = New System.Drawing.Size(120, 33)
        Me.ndtPartDayFrom.MinimumSize = New System.Drawing.Size(120, 33)
        Me.ndtPartDayFrom.Name = "ndtPartDayFrom"
        Me.ndtPartDayFrom.Size = New System.Drawing.Size(120, 33)
        Me.ndtPartDayFrom.Style = WelroDex.NewDateTimePicker.PickerStyle.TIME
        Me.ndtPartDayFrom.TabIndex = 81
        Me.ndtPartDayFrom.TabStop = False
        '
        'frmNewLookPubHolsAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(514, 390)
        Me.Controls.Add(Me.nckPartDay)
        Me.Controls.Add(Me.ndtPubHol)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(500, 350)
        Me.Name = "frmNewLookPubHolsAdd"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookPubHolsAdd"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.dtpPubHol, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.chkPartDay, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.ndtPubHol, 0)
        Me.Controls.SetChildIndex(Me.nckPartDay, 0)
        Me.chkPartDay.ResumeLayout(False)
        Me.chkPartDay.PerformLayout()
        Me.nckPartDay.ResumeLayout(False)
        Me.nckPartDay.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents ndtPubHol As WelroDex.NewDateTimePicker
    Friend WithEvents nckPartDay As WelroDex.NewGroupCheck
    Friend WithEvents ndtPartDayFrom As WelroDex.NewDateTimePicker
    Friend WithEvents nlradBeforeTime As WelroDex.NewRadioButton
    Friend WithEvents nlradAfterTime As WelroDex.NewRadioButton
    Friend WithEvents nlbAnd As WelroDex.NewLabel
    Friend WithEvents nlRadBetweenTimes As WelroDex.NewRadioButton
    Friend WithEvents ndtPartDayTo As WelroDex.NewDateTimePicker
End Class
End Namespace
