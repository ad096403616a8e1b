Namespace Models
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RosterCopyForm
    Inherits RosterDialogs.CreateRosterForm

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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RosterCopyForm))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtCreate = New WelroDex.NewButton()
        Me.nckCopyNames = New WelroDex.NewCheckBox()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nlbMain = New WelroDex.NewLabel()
        Me.ndtStartDate = New WelroDex.NewDateTimePicker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ntbTemplate = New WelroDex.NewTextBox()
        Me.pnlSelect = New System.Windows.Forms.Panel()
        Me.nlbCopyFrom = New WelroDex.NewLabel()
        Me.nlvSelect = New WelroDex.NewListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.pnlStep1.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.grpPrevious.SuspendLayout()
        Me.pnlNavigate.SuspendLayout()
        Me.grpTemplate.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStep1
        '
        Me.pnlStep1.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlStep1.Location = New System.Drawing.Point(3, 3)
        Me.pnlStep1.Size = New System.Drawing.Size(10, 10)
        Me.pnlStep1.Visible = False
        '
        'lblInstruct
        '
        Me.lblInstruct.Dock = System.Windows.Forms.DockStyle.None
        Me.lblInstruct.Visible = False
        '
        'pnlStep2
        '
        Me.pnlStep2.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlStep2.Location = New System.Drawing.Point(3, 3)
        Me.pnlStep2.Size = New System.Drawing.Size(10, 10)
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.None
        Me.Label4.Size = New System.Drawing.Size(0, 0)
        Me.Label4.Visible = False
        '
        'grpPrevious
        '
        Me.grpPrevious.Visible = False
        '
        'chkCopyNames
        '
        Me.chkCopyNames.Visible = False
        '
        'lstRosters
        '
        Me.lstRosters.Visible = False
        '
        'radPrevious
        '
        Me.radPrevious.Visible = False
        '
        'radBlank
        '
        Me.radBlank.Visible = False
        '
        'pnlNavigate
        '
        Me.pnlNavigate.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlNavigate.Location = New System.Drawing.Point(0, 0)
        Me.pnlNavigate.Size = New System.Drawing.Size(10, 10)
        Me.pnlNavigate.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(33, -27)
        Me.btnCancel.Visible = False
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(-129, -27)
        Me.btnNext.Visible = False
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(-48, -27)
        Me.btnCreate.Visible = False
        '
        'btnPrev
        '
        Me.btnPrev.Location = New System.Drawing.Point(-210, -27)
        Me.btnPrev.Visible = False
        '
        'radTemplate
        '
        Me.radTemplate.Visible = False
        '
        'grpTemplate
        '
        Me.grpTemplate.Visible = False
        '
        'lstTemplates
        '
        Me.lstTemplates.Visible = False
        '
        'radRotating
        '
        Me.radRotating.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(StringTable.StringTable.GetMessageText(443266)), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = StringTable.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(423, 96)
        Me.NewTitleBar1.TabIndex = 63
        Me.NewTitleBar1.Text = StringTable.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtCreate
        '
        Me.nbtCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCreate.FlatAppearance.BorderSize = 0
        Me.nbtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreate.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreate.Highlight = False
        Me.nbtCreate.InvertBorder = True
        Me.nbtCreate.Location = New System.Drawing.Point(290, 509)
        Me.nbtCreate.Name = StringTable.StringTable.GetMessageText(634500)
        Me.nbtCreate.OverrideButtonColours = False
        Me.nbtCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreate.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreate.TabIndex = 22
        Me.nbtCreate.Text = StringTable.StringTable.GetMessageText(634522)
        Me.nbtCreate.UseVisualStyleBackColor = False
        Me.nbtCreate.VeryRound = False
        '
        'nckCopyNames
        '
        Me.nckCopyNames.AutoSize = True
        Me.nckCopyNames.BackColor = System.Drawing.Color.Transparent
        Me.nckCopyNames.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckCopyNames.ForeColor = System.Drawing.Color.Transparent
        Me.nckCopyNames.Highlight = False
        Me.nckCopyNames.Location = New System.Drawing.Point(102, 277)
        Me.nckCopyNames.Name = StringTable.StringTable.GetMessageText(858454)
        Me.nckCopyNames.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckCopyNames.Size = New System.Drawing.Size(217, 33)
        Me.nckCopyNames.TabIndex = 65
        Me.nckCopyNames.Text = StringTable.StringTable.GetMessageText(760582)
        Me.nckCopyNames.UseVisualStyleBackColor = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(169, 509)
        Me.nbtCancel.Name = StringTable.StringTable.GetMessageText(634660)
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 66
        Me.nbtCancel.Text = StringTable.StringTable.GetMessageText(35348)
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nlbMain
        '
        Me.nlbMain.AutoSize = True
        Me.nlbMain.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbMain.Location = New System.Drawing.Point(30, 19)
        Me.nlbMain.Name = StringTable.StringTable.GetMessageText(858482)
        Me.nlbMain.Size = New System.Drawing.Size(184, 18)
        Me.nlbMain.TabIndex = 68
        Me.nlbMain.Text = StringTable.StringTable.GetMessageText(858500)
        '
        'ndtStartDate
        '
        Me.ndtStartDate.AllowBlank = False
        Me.ndtStartDate.AutoSize = True
        Me.ndtStartDate.FirstDayOfWeek = 7
        Me.ndtStartDate.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.ndtStartDate.Location = New System.Drawing.Point(33, 40)
        Me.ndtStartDate.MaximumSize = New System.Drawing.Size(145, 33)
        Me.ndtStartDate.MinimumSize = New System.Drawing.Size(145, 33)
        Me.ndtStartDate.Name = StringTable.StringTable.GetMessageText(858554)
        Me.ndtStartDate.SetWidth = 130
        Me.ndtStartDate.Size = New System.Drawing.Size(145, 33)
        Me.ndtStartDate.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.ndtStartDate.TabIndex = 0
        Me.ndtStartDate.TabStop = False
        Me.ndtStartDate.UseExtendedDateFormat = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.nlbMain)
        Me.Panel1.Controls.Add(Me.ndtStartDate)
        Me.Panel1.Controls.Add(Me.ntbTemplate)
        Me.Panel1.Location = New System.Drawing.Point(3, 99)
        Me.Panel1.Name = StringTable.StringTable.GetMessageText(305958)
        Me.Panel1.Size = New System.Drawing.Size(423, 87)
        Me.Panel1.TabIndex = 69
        '
        'ntbTemplate
        '
        Me.ntbTemplate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbTemplate.EditMaskActual = Nothing
        Me.ntbTemplate.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbTemplate.HintText = ""
        Me.ntbTemplate.Location = New System.Drawing.Point(33, 40)
        Me.ntbTemplate.MaxLength = 14
        Me.ntbTemplate.Multiline = True
        Me.ntbTemplate.MultilineNewLook = False
        Me.ntbTemplate.Name = StringTable.StringTable.GetMessageText(858582)
        Me.ntbTemplate.ReadOnly = True
        Me.ntbTemplate.ReadOnlyNewLook = False
        Me.ntbTemplate.Size = New System.Drawing.Size(181, 33)
        Me.ntbTemplate.TabIndex = 0
        Me.ntbTemplate.TabStop = False
        Me.ntbTemplate.UsePasswordChar = False
        '
        'pnlSelect
        '
        Me.pnlSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSelect.BackColor = System.Drawing.Color.White
        Me.pnlSelect.Controls.Add(Me.nlbCopyFrom)
        Me.pnlSelect.Controls.Add(Me.nlvSelect)
        Me.pnlSelect.Controls.Add(Me.nckCopyNames)
        Me.pnlSelect.Location = New System.Drawing.Point(3, 185)
        Me.pnlSelect.Name = StringTable.StringTable.GetMessageText(232766)
        Me.pnlSelect.Size = New System.Drawing.Size(423, 318)
        Me.pnlSelect.TabIndex = 70
        '
        'nlbCopyFrom
        '
        Me.nlbCopyFrom.AutoSize = True
        Me.nlbCopyFrom.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbCopyFrom.Location = New System.Drawing.Point(30, 16)
        Me.nlbCopyFrom.Name = StringTable.StringTable.GetMessageText(858608)
        Me.nlbCopyFrom.Size = New System.Drawing.Size(188, 18)
        Me.nlbCopyFrom.TabIndex = 69
        Me.nlbCopyFrom.Text = StringTable.StringTable.GetMessageText(858634)
        '
        'nlvSelect
        '
        Me.nlvSelect.AutoSizeColumns = True
        Me.nlvSelect.BackColor = System.Drawing.Color.White
        Me.nlvSelect.BackgroundImage = CType(resources.GetObject(StringTable.StringTable.GetMessageText(858688)), System.Drawing.Image)
        Me.nlvSelect.BackgroundImageTiled = True
        Me.nlvSelect.BorderColor = Nothing
        Me.nlvSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvSelect.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.nlvSelect.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvSelect.FontPaddingPoints = 8.0!
        Me.nlvSelect.ForceLeftAlign = False
        Me.nlvSelect.HideHeaders = False
        Me.nlvSelect.HideSelection = False
        Me.nlvSelect.Location = New System.Drawing.Point(33, 37)
        Me.nlvSelect.MultiSelect = False
        Me.nlvSelect.Name = StringTable.StringTable.GetMessageText(858742)
        Me.nlvSelect.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.nlvSelect.Size = New System.Drawing.Size(350, 234)
        Me.nlvSelect.TabIndex = 66
        Me.nlvSelect.TopBorderColor = Nothing
        Me.nlvSelect.UseCompatibleStateImageBehavior = False
        Me.nlvSelect.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvSelect.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = StringTable.StringTable.GetMessageText(320662)
        Me.ColumnHeader1.Width = 350
        '
        'RosterCopyForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(429, 563)
        Me.ControlBox = True
        Me.Controls.Add(Me.pnlSelect)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtCreate)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = StringTable.StringTable.GetMessageText(858764)
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = StringTable.StringTable.GetMessageText(858764)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.pnlStep1, 0)
        Me.Controls.SetChildIndex(Me.pnlStep2, 0)
        Me.Controls.SetChildIndex(Me.pnlNavigate, 0)
        Me.Controls.SetChildIndex(Me.nbtCreate, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.pnlSelect, 0)
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep1.PerformLayout()
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep2.PerformLayout()
        Me.grpPrevious.ResumeLayout(False)
        Me.pnlNavigate.ResumeLayout(False)
        Me.grpTemplate.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlSelect.ResumeLayout(False)
        Me.pnlSelect.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtCreate As WelroDex.NewButton
    Friend WithEvents nckCopyNames As WelroDex.NewCheckBox
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nlbMain As WelroDex.NewLabel
    Friend WithEvents ndtStartDate As WelroDex.NewDateTimePicker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlSelect As System.Windows.Forms.Panel
    Friend WithEvents nlvSelect As WelroDex.NewListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents nlbCopyFrom As WelroDex.NewLabel
    Friend WithEvents ntbTemplate As WelroDex.NewTextBox

End Class
End Namespace
