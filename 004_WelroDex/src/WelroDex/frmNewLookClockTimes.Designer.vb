Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookClockTimes
    Inherits WelroDex.frmAdminClock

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookClockTimes))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.ndtDate = New WelroDex.NewDateTimePicker()
        Me.nbtPrevDay = New WelroDex.NewButton()
        Me.nbtNextDay = New WelroDex.NewButton()
        Me.nbtToday = New WelroDex.NewButton()
        Me.nlvClock = New WelroDex.NewListView()
        Me.nbtDelete = New WelroDex.NewButton()
        Me.nbtEdit = New WelroDex.NewButton()
        Me.nbtCreate = New WelroDex.NewButton()
        Me.nbtPrint = New WelroDex.NewButton()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.nbtImport = New WelroDex.NewButton()
        Me.SuspendLayout()
        '
        'lvwClock
        '
        Me.lvwClock.Location = New System.Drawing.Point(100, 100)
        Me.lvwClock.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwClock.Size = New System.Drawing.Size(10, 10)
        Me.lvwClock.Visible = False
        '
        'dtpDate
        '
        Me.dtpDate.Location = New System.Drawing.Point(100, 100)
        Me.dtpDate.Margin = New System.Windows.Forms.Padding(4)
        Me.dtpDate.Size = New System.Drawing.Size(10, 20)
        Me.dtpDate.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(100, 100)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4)
        Me.btnClose.Size = New System.Drawing.Size(10, 10)
        Me.btnClose.Visible = False
        '
        'btnPrevDay
        '
        Me.btnPrevDay.Location = New System.Drawing.Point(100, 100)
        Me.btnPrevDay.Margin = New System.Windows.Forms.Padding(4)
        Me.btnPrevDay.Size = New System.Drawing.Size(10, 10)
        Me.btnPrevDay.Visible = False
        '
        'btnNextDay
        '
        Me.btnNextDay.Location = New System.Drawing.Point(100, 100)
        Me.btnNextDay.Margin = New System.Windows.Forms.Padding(4)
        Me.btnNextDay.Size = New System.Drawing.Size(10, 10)
        Me.btnNextDay.Visible = False
        '
        'btnToday
        '
        Me.btnToday.Location = New System.Drawing.Point(100, 100)
        Me.btnToday.Margin = New System.Windows.Forms.Padding(4)
        Me.btnToday.Size = New System.Drawing.Size(10, 10)
        Me.btnToday.Visible = False
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(100, 100)
        Me.btnEdit.Margin = New System.Windows.Forms.Padding(4)
        Me.btnEdit.Size = New System.Drawing.Size(10, 10)
        Me.btnEdit.Visible = False
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(100, 100)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDelete.Size = New System.Drawing.Size(10, 10)
        Me.btnDelete.Visible = False
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(100, 100)
        Me.btnCreate.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCreate.Size = New System.Drawing.Size(10, 10)
        Me.btnCreate.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(100, 100)
        Me.btnPrint.Margin = New System.Windows.Forms.Padding(4)
        Me.btnPrint.Size = New System.Drawing.Size(10, 10)
        Me.btnPrint.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(StringTable.StringTable.GetMessageText(443266)), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Clock Times"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(662, 547)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = StringTable.StringTable.GetMessageText(228930)
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(42, 102)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(41, 18)
        Me.NewLabel1.TabIndex = 79
        Me.NewLabel1.Text = StringTable.StringTable.GetMessageText(131624)
        '
        'ndtDate
        '
        Me.ndtDate.AllowBlank = False
        Me.ndtDate.AutoSize = True
        Me.ndtDate.FirstDayOfWeek = 7
        Me.ndtDate.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.ndtDate.Location = New System.Drawing.Point(45, 123)
        Me.ndtDate.MaximumSize = New System.Drawing.Size(145, 33)
        Me.ndtDate.MinimumSize = New System.Drawing.Size(145, 33)
        Me.ndtDate.Name = "ndtDate"
        Me.ndtDate.SetWidth = 130
        Me.ndtDate.Size = New System.Drawing.Size(145, 33)
        Me.ndtDate.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.ndtDate.TabIndex = 80
        Me.ndtDate.TabStop = False
        Me.ndtDate.UseExtendedDateFormat = False
        Me.ndtDate.Value = New Date(2018, 7, 19, 0, 0, 0, 0)
        '
        'nbtPrevDay
        '
        Me.nbtPrevDay.FlatAppearance.BorderSize = 0
        Me.nbtPrevDay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPrevDay.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPrevDay.Highlight = False
        Me.nbtPrevDay.InvertBorder = False
        Me.nbtPrevDay.Location = New System.Drawing.Point(249, 123)
        Me.nbtPrevDay.Name = "nbtPrevDay"
        Me.nbtPrevDay.OverrideButtonColours = False
        Me.nbtPrevDay.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPrevDay.Size = New System.Drawing.Size(163, 33)
        Me.nbtPrevDay.Style = WelroDex.NewButton.NewButtonStyle.BACK
        Me.nbtPrevDay.TabIndex = 81
        Me.nbtPrevDay.Text = StringTable.StringTable.GetMessageText(634270)
        Me.nbtPrevDay.UseVisualStyleBackColor = False
        Me.nbtPrevDay.VeryRound = False
        '
        'nbtNextDay
        '
        Me.nbtNextDay.FlatAppearance.BorderSize = 0
        Me.nbtNextDay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtNextDay.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtNextDay.Highlight = False
        Me.nbtNextDay.InvertBorder = False
        Me.nbtNextDay.Location = New System.Drawing.Point(418, 123)
        Me.nbtNextDay.Name = "nbtNextDay"
        Me.nbtNextDay.OverrideButtonColours = False
        Me.nbtNextDay.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtNextDay.Size = New System.Drawing.Size(163, 33)
        Me.nbtNextDay.Style = WelroDex.NewButton.NewButtonStyle.FORWARD
        Me.nbtNextDay.TabIndex = 82
        Me.nbtNextDay.Text = StringTable.StringTable.GetMessageText(634322)
        Me.nbtNextDay.UseVisualStyleBackColor = False
        Me.nbtNextDay.VeryRound = False
        '
        'nbtToday
        '
        Me.nbtToday.FlatAppearance.BorderSize = 0
        Me.nbtToday.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtToday.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtToday.Highlight = False
        Me.nbtToday.InvertBorder = False
        Me.nbtToday.Location = New System.Drawing.Point(587, 124)
        Me.nbtToday.Name = "nbtToday"
        Me.nbtToday.OverrideButtonColours = False
        Me.nbtToday.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtToday.Size = New System.Drawing.Size(163, 33)
        Me.nbtToday.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtToday.TabIndex = 83
        Me.nbtToday.Text = StringTable.StringTable.GetMessageText(634362)
        Me.nbtToday.UseVisualStyleBackColor = False
        Me.nbtToday.VeryRound = False
        '
        'nlvClock
        '
        Me.nlvClock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvClock.AutoSizeColumns = True
        Me.nlvClock.BackColor = System.Drawing.Color.White
        Me.nlvClock.BackgroundImage = CType(resources.GetObject(StringTable.StringTable.GetMessageText(634376)), System.Drawing.Image)
        Me.nlvClock.BackgroundImageTiled = True
        Me.nlvClock.BorderColor = Nothing
        Me.nlvClock.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvClock.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvClock.FontPaddingPoints = 8.0!
        Me.nlvClock.ForceLeftAlign = False
        Me.nlvClock.FullRowSelect = True
        Me.nlvClock.HideHeaders = False
        Me.nlvClock.HideSelection = False
        Me.nlvClock.Location = New System.Drawing.Point(45, 162)
        Me.nlvClock.MultiSelect = False
        Me.nlvClock.Name = "nlvClock"
        Me.nlvClock.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.nlvClock.Size = New System.Drawing.Size(705, 359)
        Me.nlvClock.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.nlvClock.TabIndex = 84
        Me.nlvClock.TopBorderColor = Nothing
        Me.nlvClock.UseCompatibleStateImageBehavior = False
        Me.nlvClock.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvClock.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nbtDelete
        '
        Me.nbtDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtDelete.FlatAppearance.BorderSize = 0
        Me.nbtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDelete.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDelete.Highlight = False
        Me.nbtDelete.InvertBorder = True
        Me.nbtDelete.Location = New System.Drawing.Point(45, 527)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.OverrideButtonColours = False
        Me.nbtDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDelete.TabIndex = 85
        Me.nbtDelete.Text = StringTable.StringTable.GetMessageText(185458)
        Me.nbtDelete.UseVisualStyleBackColor = False
        Me.nbtDelete.VeryRound = False
        '
        'nbtEdit
        '
        Me.nbtEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtEdit.FlatAppearance.BorderSize = 0
        Me.nbtEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtEdit.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtEdit.Highlight = True
        Me.nbtEdit.InvertBorder = False
        Me.nbtEdit.Location = New System.Drawing.Point(166, 527)
        Me.nbtEdit.Name = "nbtEdit"
        Me.nbtEdit.OverrideButtonColours = False
        Me.nbtEdit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtEdit.Size = New System.Drawing.Size(115, 33)
        Me.nbtEdit.Style = WelroDex.NewButton.NewButtonStyle.EDIT
        Me.nbtEdit.TabIndex = 86
        Me.nbtEdit.Text = StringTable.StringTable.GetMessageText(634488)
        Me.nbtEdit.UseVisualStyleBackColor = False
        Me.nbtEdit.VeryRound = False
        '
        'nbtCreate
        '
        Me.nbtCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtCreate.FlatAppearance.BorderSize = 0
        Me.nbtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreate.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreate.Highlight = False
        Me.nbtCreate.InvertBorder = False
        Me.nbtCreate.Location = New System.Drawing.Point(287, 527)
        Me.nbtCreate.Name = "nbtCreate"
        Me.nbtCreate.OverrideButtonColours = False
        Me.nbtCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreate.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreate.TabIndex = 87
        Me.nbtCreate.Text = StringTable.StringTable.GetMessageText(634522)
        Me.nbtCreate.UseVisualStyleBackColor = False
        Me.nbtCreate.VeryRound = False
        '
        'nbtPrint
        '
        Me.nbtPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtPrint.FlatAppearance.BorderSize = 0
        Me.nbtPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPrint.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPrint.Highlight = False
        Me.nbtPrint.InvertBorder = True
        Me.nbtPrint.Location = New System.Drawing.Point(705, 68)
        Me.nbtPrint.Name = "nbtPrint"
        Me.nbtPrint.OverrideButtonColours = False
        Me.nbtPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPrint.Size = New System.Drawing.Size(45, 45)
        Me.nbtPrint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nbtPrint.TabIndex = 88
        Me.nbtPrint.UseVisualStyleBackColor = False
        Me.nbtPrint.VeryRound = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(488, 45)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox1.TabIndex = 89
        Me.CheckBox1.Text = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'nbtImport
        '
        Me.nbtImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtImport.FlatAppearance.BorderSize = 0
        Me.nbtImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtImport.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtImport.Highlight = False
        Me.nbtImport.InvertBorder = False
        Me.nbtImport.Location = New System.Drawing.Point(408, 527)
        Me.nbtImport.Name = "nbtImport"
        Me.nbtImport.OverrideButtonColours = False
        Me.nbtImport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtImport.Size = New System.Drawing.Size(115, 33)
        Me.nbtImport.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtImport.TabIndex = 90
        Me.nbtImport.Text = StringTable.StringTable.GetMessageText(335046)
        Me.nbtImport.UseVisualStyleBackColor = False
        Me.nbtImport.VeryRound = False
        Me.nbtImport.Visible = False
        '
        'frmNewLookClockTimes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.nbtImport)
        Me.Controls.Add(Me.nbtPrint)
        Me.Controls.Add(Me.nbtCreate)
        Me.Controls.Add(Me.nbtEdit)
        Me.Controls.Add(Me.nbtDelete)
        Me.Controls.Add(Me.nlvClock)
        Me.Controls.Add(Me.nbtToday)
        Me.Controls.Add(Me.nbtNextDay)
        Me.Controls.Add(Me.nbtPrevDay)
        Me.Controls.Add(Me.ndtDate)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.CheckBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmNewLookClockTimes"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookClockTimes"
        Me.Controls.SetChildIndex(Me.btnImport, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.CheckBox1, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.lvwClock, 0)
        Me.Controls.SetChildIndex(Me.dtpDate, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.btnPrevDay, 0)
        Me.Controls.SetChildIndex(Me.btnNextDay, 0)
        Me.Controls.SetChildIndex(Me.btnToday, 0)
        Me.Controls.SetChildIndex(Me.btnCreate, 0)
        Me.Controls.SetChildIndex(Me.btnDelete, 0)
        Me.Controls.SetChildIndex(Me.btnEdit, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.ndtDate, 0)
        Me.Controls.SetChildIndex(Me.nbtPrevDay, 0)
        Me.Controls.SetChildIndex(Me.nbtNextDay, 0)
        Me.Controls.SetChildIndex(Me.nbtToday, 0)
        Me.Controls.SetChildIndex(Me.nlvClock, 0)
        Me.Controls.SetChildIndex(Me.nbtDelete, 0)
        Me.Controls.SetChildIndex(Me.nbtEdit, 0)
        Me.Controls.SetChildIndex(Me.nbtCreate, 0)
        Me.Controls.SetChildIndex(Me.nbtPrint, 0)
        Me.Controls.SetChildIndex(Me.nbtImport, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents ndtDate As WelroDex.NewDateTimePicker
    Friend WithEvents nbtPrevDay As WelroDex.NewButton
    Friend WithEvents nbtNextDay As WelroDex.NewButton
    Friend WithEvents nbtToday As WelroDex.NewButton
    Friend WithEvents nlvClock As WelroDex.NewListView
    Friend WithEvents nbtDelete As WelroDex.NewButton
    Friend WithEvents nbtEdit As WelroDex.NewButton
    Friend WithEvents nbtCreate As WelroDex.NewButton
    Friend WithEvents nbtPrint As WelroDex.NewButton
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents nbtImport As WelroDex.NewButton

End Class
End Namespace
