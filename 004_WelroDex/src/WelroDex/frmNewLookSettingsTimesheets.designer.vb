Namespace WelroDex
Partial Class frmNewLookSettingsTimesheets
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsTimesheets))
        Me.nlpGeneral = New System.Windows.Forms.Panel()
        Me.nchkNotesPerDept = New NewCheckBox()
        Me.nchkAllowMultiDepartmentEOD = New NewCheckBox()
        Me.nchkOnlyShowWorkedHours = New NewCheckBox()
        Me.nraEmail = New NewGroupOption()
        Me.nckReadReceipt = New NewCheckBox()
        Me.nraFile = New NewGroupOption()
        Me.ntbFilePath = New NewTextBox()
        Me.nckShowDollarFigures = New NewCheckBox()
        Me.nckListPaidTimes = New NewCheckBox()
        Me.nlbFile = New NewLabel()
        Me.nbtFile = New NewButton()
        Me.nraEndOfDayOnly = New NewGroupOption()
        Me.nraNoSubmit = New NewGroupOption()
        Me.NewLabel1 = New NewLabel()
        Me.ndtFirstTimesheet = New NewDateTimePicker()
        Me.nckSnapPaid = New NewCheckBox()
        Me.DbOption = New NewGroupOption()
        Me.nraHeadOffice = New NewGroupOption()
        Me.nlpAutomaticPays = New System.Windows.Forms.Panel()
        Me.pnlAdjust = New System.Windows.Forms.Panel()
        Me.NewLabel11 = New NewLabel()
        Me.ncoAdjust = New NewCombo()
        Me.NewLabel12 = New NewLabel()
        Me.nraPayByRoster = New NewGroupOption()
        Me.nckIncludeClockNoRoster = New NewCheckBox()
        Me.nckClearNoClock = New NewCheckBox()
        Me.nudInLate = New NewNumericUpDown()
        Me.nudInEarly = New NewNumericUpDown()
        Me.nudOutEarly = New NewNumericUpDown()
        Me.nudOutLate = New NewNumericUpDown()
        Me.NewLabel9 = New NewLabel()
        Me.NewLabel10 = New NewLabel()
        Me.NewLabel7 = New NewLabel()
        Me.NewLabel8 = New NewLabel()
        Me.NewLabel5 = New NewLabel()
        Me.NewLabel6 = New NewLabel()
        Me.NewLabel4 = New NewLabel()
        Me.NewLabel3 = New NewLabel()
        Me.NewLabel2 = New NewLabel()
        Me.nraPayByClock = New NewGroupOption()
        Me.NewLabel17 = New NewLabel()
        Me.NewLabel18 = New NewLabel()
        Me.NewLabel19 = New NewLabel()
        Me.NewLabel16 = New NewLabel()
        Me.NewLabel15 = New NewLabel()
        Me.nudInLeeway = New NewNumericUpDown()
        Me.nudBreakLeeway = New NewNumericUpDown()
        Me.nudOutLeeway = New NewNumericUpDown()
        Me.NewLabel14 = New NewLabel()
        Me.NewLabel13 = New NewLabel()
        Me.nckInsertBreaks = New NewGroupCheck()
        Me.nudBreakLonger = New NewNumericUpDown()
        Me.nudBreakMins = New NewNumericUpDown()
        Me.nckUseClockDept = New NewGroupCheck()
        Me.nckSplitDept = New NewCheckBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.nssMain = New ClientControls.ButtonListPanel()
        Me.nbtDone = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.NewTitleBar1 = New NewTitleBar()
        Me.nlpGeneral.SuspendLayout()
        Me.nraEmail.SuspendLayout()
        Me.nraFile.SuspendLayout()
        Me.nlpAutomaticPays.SuspendLayout()
        Me.pnlAdjust.SuspendLayout()
        Me.nraPayByRoster.SuspendLayout()
        CType(Me.nudInLate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudInEarly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudOutEarly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudOutLate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nraPayByClock.SuspendLayout()
        CType(Me.nudInLeeway, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBreakLeeway, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudOutLeeway, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nckInsertBreaks.SuspendLayout()
        CType(Me.nudBreakLonger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBreakMins, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nckUseClockDept.SuspendLayout()
        Me.SuspendLayout()
        '
        'nlpGeneral
        '
        Me.nlpGeneral.Controls.Add(Me.nchkNotesPerDept)
        Me.nlpGeneral.Controls.Add(Me.nchkAllowMultiDepartmentEOD)
        Me.nlpGeneral.Controls.Add(Me.nchkOnlyShowWorkedHours)
        Me.nlpGeneral.Controls.Add(Me.nraEmail)
        Me.nlpGeneral.Controls.Add(Me.nraFile)
        Me.nlpGeneral.Controls.Add(Me.nraEndOfDayOnly)
        Me.nlpGeneral.Controls.Add(Me.nraNoSubmit)
        Me.nlpGeneral.Controls.Add(Me.NewLabel1)
        Me.nlpGeneral.Controls.Add(Me.ndtFirstTimesheet)
        Me.nlpGeneral.Controls.Add(Me.nckSnapPaid)
        Me.nlpGeneral.Controls.Add(Me.DbOption)
        Me.nlpGeneral.Controls.Add(Me.nraHeadOffice)
        Me.nlpGeneral.Location = New System.Drawing.Point(16, 142)
        Me.nlpGeneral.Name = CStr(GetLookupValue(950564))
        Me.nlpGeneral.Size = New System.Drawing.Size(981, 493)
        Me.nlpGeneral.TabIndex = 196
        '
        'nchkNotesPerDept
        '
        Me.nchkNotesPerDept.AutoSize = True
        Me.nchkNotesPerDept.BackColor = System.Drawing.Color.Transparent
        Me.nchkNotesPerDept.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkNotesPerDept.ForeColor = System.Drawing.Color.Transparent
        Me.nchkNotesPerDept.Highlight = False
        Me.nchkNotesPerDept.Location = New System.Drawing.Point(17, 454)
        Me.nchkNotesPerDept.Name = CStr(GetLookupValue(950588))
        Me.nchkNotesPerDept.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkNotesPerDept.Size = New System.Drawing.Size(353, 33)
        Me.nchkNotesPerDept.TabIndex = 216
        Me.nchkNotesPerDept.Text = CStr(GetLookupValue(950624))
        Me.nchkNotesPerDept.UseVisualStyleBackColor = False
        '
        'nchkAllowMultiDepartmentEOD
        '
        Me.nchkAllowMultiDepartmentEOD.AutoSize = True
        Me.nchkAllowMultiDepartmentEOD.BackColor = System.Drawing.Color.Transparent
        Me.nchkAllowMultiDepartmentEOD.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkAllowMultiDepartmentEOD.ForeColor = System.Drawing.Color.Transparent
        Me.nchkAllowMultiDepartmentEOD.Highlight = False
        Me.nchkAllowMultiDepartmentEOD.Location = New System.Drawing.Point(16, 420)
        Me.nchkAllowMultiDepartmentEOD.Name = CStr(GetLookupValue(950712))
        Me.nchkAllowMultiDepartmentEOD.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkAllowMultiDepartmentEOD.Size = New System.Drawing.Size(446, 33)
        Me.nchkAllowMultiDepartmentEOD.TabIndex = 215
        Me.nchkAllowMultiDepartmentEOD.Text = CStr(GetLookupValue(950770))
        Me.nchkAllowMultiDepartmentEOD.UseVisualStyleBackColor = False
        Me.nchkAllowMultiDepartmentEOD.Visible = False
        '
        'nchkOnlyShowWorkedHours
        '
        Me.nchkOnlyShowWorkedHours.AutoSize = True
        Me.nchkOnlyShowWorkedHours.BackColor = System.Drawing.Color.Transparent
        Me.nchkOnlyShowWorkedHours.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkOnlyShowWorkedHours.ForeColor = System.Drawing.Color.Transparent
        Me.nchkOnlyShowWorkedHours.Highlight = False
        Me.nchkOnlyShowWorkedHours.Location = New System.Drawing.Point(17, 383)
        Me.nchkOnlyShowWorkedHours.Name = CStr(GetLookupValue(950884))
        Me.nchkOnlyShowWorkedHours.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkOnlyShowWorkedHours.Size = New System.Drawing.Size(279, 33)
        Me.nchkOnlyShowWorkedHours.TabIndex = 214
        Me.nchkOnlyShowWorkedHours.Text = CStr(GetLookupValue(619008))
        Me.nchkOnlyShowWorkedHours.UseVisualStyleBackColor = False
        '
        'nraEmail
        '
        Me.nraEmail.Checked = False
        Me.nraEmail.Controls.Add(Me.nckReadReceipt)
        Me.nraEmail.HideContainer = False
        Me.nraEmail.Location = New System.Drawing.Point(14, 297)
        Me.nraEmail.Name = StringTable.StringTable.GetMessageText(950934)
        Me.nraEmail.Size = New System.Drawing.Size(287, 75)
        Me.nraEmail.TabIndex = 211
        Me.nraEmail.Text = CStr(GetLookupValue(950954))
        '
        'nckReadReceipt
        '
        Me.nckReadReceipt.AutoSize = True
        Me.nckReadReceipt.BackColor = System.Drawing.Color.Transparent
        Me.nckReadReceipt.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckReadReceipt.ForeColor = System.Drawing.Color.Transparent
        Me.nckReadReceipt.Highlight = False
        Me.nckReadReceipt.Location = New System.Drawing.Point(30, 35)
        Me.nckReadReceipt.Name = StringTable.StringTable.GetMessageText(938882)
        Me.nckReadReceipt.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckReadReceipt.Size = New System.Drawing.Size(203, 33)
        Me.nckReadReceipt.TabIndex = 5
        Me.nckReadReceipt.Text = CStr(GetLookupValue(765670))
        Me.nckReadReceipt.UseVisualStyleBackColor = False
        '
        'nraFile
        '
        Me.nraFile.Checked = False
        Me.nraFile.Controls.Add(Me.nbtFile)
        Me.nraFile.Controls.Add(Me.ntbFilePath)
        Me.nraFile.Controls.Add(Me.nckShowDollarFigures)
        Me.nraFile.Controls.Add(Me.nckListPaidTimes)
        Me.nraFile.Controls.Add(Me.nlbFile)
        Me.nraFile.HideContainer = False
        Me.nraFile.Location = New System.Drawing.Point(14, 167)
        Me.nraFile.Name = CStr(GetLookupValue(951012))
        Me.nraFile.Size = New System.Drawing.Size(543, 124)
        Me.nraFile.TabIndex = 208
        Me.nraFile.Text = CStr(GetLookupValue(951030))
        '
        'ntbFilePath
        '
        Me.ntbFilePath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbFilePath.EditMaskActual = Nothing
        Me.ntbFilePath.EnableScrollBar = False
        Me.ntbFilePath.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbFilePath.HintText = ""
        Me.ntbFilePath.Location = New System.Drawing.Point(30, 35)
        Me.ntbFilePath.Multiline = True
        Me.ntbFilePath.MultilineNewLook = False
        Me.ntbFilePath.Name = StringTable.StringTable.GetMessageText(951080)
        Me.ntbFilePath.ReadOnly = True
        Me.ntbFilePath.ReadOnlyNewLook = False
        Me.ntbFilePath.Size = New System.Drawing.Size(320, 33)
        Me.ntbFilePath.TabIndex = 32
        Me.ntbFilePath.TabStop = False
        Me.ntbFilePath.UsePasswordChar = False
        Me.ntbFilePath.Visible = False
        '
        'nckShowDollarFigures
        '
        Me.nckShowDollarFigures.AutoSize = True
        Me.nckShowDollarFigures.BackColor = System.Drawing.Color.Transparent
        Me.nckShowDollarFigures.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckShowDollarFigures.ForeColor = System.Drawing.Color.Transparent
        Me.nckShowDollarFigures.Highlight = False
        Me.nckShowDollarFigures.Location = New System.Drawing.Point(255, 81)
        Me.nckShowDollarFigures.Name = CStr(GetLookupValue(951106))
        Me.nckShowDollarFigures.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckShowDollarFigures.Size = New System.Drawing.Size(272, 33)
        Me.nckShowDollarFigures.TabIndex = 31
        Me.nckShowDollarFigures.Text = CStr(GetLookupValue(951150))
        Me.nckShowDollarFigures.UseVisualStyleBackColor = False
        '
        'nckListPaidTimes
        '
        Me.nckListPaidTimes.AutoSize = True
        Me.nckListPaidTimes.BackColor = System.Drawing.Color.Transparent
        Me.nckListPaidTimes.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckListPaidTimes.ForeColor = System.Drawing.Color.Transparent
        Me.nckListPaidTimes.Highlight = False
        Me.nckListPaidTimes.Location = New System.Drawing.Point(30, 81)
        Me.nckListPaidTimes.Name = CStr(GetLookupValue(951218))
        Me.nckListPaidTimes.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckListPaidTimes.Size = New System.Drawing.Size(210, 33)
        Me.nckListPaidTimes.TabIndex = 30
        Me.nckListPaidTimes.Text = StringTable.StringTable.GetMessageText(951254)
        Me.nckListPaidTimes.UseVisualStyleBackColor = False
        '
        'nlbFile
        '
        Me.nlbFile.AutoSize = True
        Me.nlbFile.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbFile.Location = New System.Drawing.Point(115, 42)
        Me.nlbFile.Name = CStr(GetLookupValue(951308))
        Me.nlbFile.Size = New System.Drawing.Size(0, 18)
        Me.nlbFile.TabIndex = 29
        '
        'nbtFile
        '
        Me.nbtFile.FlatAppearance.BorderSize = 0
        Me.nbtFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtFile.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtFile.Highlight = False
        Me.nbtFile.InvertBorder = False
        Me.nbtFile.Location = New System.Drawing.Point(30, 35)
        Me.nbtFile.Name = CStr(GetLookupValue(951326))
        Me.nbtFile.OverrideButtonColours = False
        Me.nbtFile.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtFile.Size = New System.Drawing.Size(79, 33)
        Me.nbtFile.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtFile.TabIndex = 28
        Me.nbtFile.Text = CStr(GetLookupValue(873312))
        Me.nbtFile.UseVisualStyleBackColor = False
        Me.nbtFile.VeryRound = False
        '
        'nraEndOfDayOnly
        '
        Me.nraEndOfDayOnly.Checked = False
        Me.nraEndOfDayOnly.HideContainer = False
        Me.nraEndOfDayOnly.Location = New System.Drawing.Point(14, 128)
        Me.nraEndOfDayOnly.Name = CStr(GetLookupValue(951344))
        Me.nraEndOfDayOnly.Size = New System.Drawing.Size(693, 33)
        Me.nraEndOfDayOnly.TabIndex = 207
        Me.nraEndOfDayOnly.Text = StringTable.StringTable.GetMessageText(951378)
        '
        'nraNoSubmit
        '
        Me.nraNoSubmit.Checked = False
        Me.nraNoSubmit.HideContainer = False
        Me.nraNoSubmit.Location = New System.Drawing.Point(14, 89)
        Me.nraNoSubmit.Name = StringTable.StringTable.GetMessageText(951556)
        Me.nraNoSubmit.Size = New System.Drawing.Size(399, 33)
        Me.nraNoSubmit.TabIndex = 206
        Me.nraNoSubmit.Text = CStr(GetLookupValue(951582))
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(11, 14)
        Me.NewLabel1.Name = StringTable.StringTable.GetMessageText(35434)
        Me.NewLabel1.Size = New System.Drawing.Size(179, 18)
        Me.NewLabel1.TabIndex = 171
        Me.NewLabel1.Text = StringTable.StringTable.GetMessageText(951680)
        '
        'ndtFirstTimesheet
        '
        Me.ndtFirstTimesheet.AllowBlank = False
        Me.ndtFirstTimesheet.AutoSize = True
        Me.ndtFirstTimesheet.FirstDayOfWeek = 7
        Me.ndtFirstTimesheet.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtFirstTimesheet.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.ndtFirstTimesheet.Location = New System.Drawing.Point(14, 35)
        Me.ndtFirstTimesheet.MaximumSize = New System.Drawing.Size(145, 33)
        Me.ndtFirstTimesheet.MinimumSize = New System.Drawing.Size(145, 33)
        Me.ndtFirstTimesheet.Name = CStr(GetLookupValue(951734))
        Me.ndtFirstTimesheet.SetWidth = 130
        Me.ndtFirstTimesheet.Size = New System.Drawing.Size(145, 33)
        Me.ndtFirstTimesheet.Style = NewDateTimePicker.PickerStyle.DATE
        Me.ndtFirstTimesheet.TabIndex = 170
        Me.ndtFirstTimesheet.TabStop = False
        Me.ndtFirstTimesheet.UseExtendedDateFormat = False
        Me.ndtFirstTimesheet.Value = New Date(2018, 7, 10, 0, 0, 0, 0)
        '
        'nckSnapPaid
        '
        Me.nckSnapPaid.AutoSize = True
        Me.nckSnapPaid.BackColor = System.Drawing.Color.Transparent
        Me.nckSnapPaid.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckSnapPaid.ForeColor = System.Drawing.Color.Transparent
        Me.nckSnapPaid.Highlight = False
        Me.nckSnapPaid.Location = New System.Drawing.Point(421, 14)
        Me.nckSnapPaid.Name = CStr(GetLookupValue(951772))
        Me.nckSnapPaid.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckSnapPaid.Size = New System.Drawing.Size(557, 33)
        Me.nckSnapPaid.TabIndex = 192
        Me.nckSnapPaid.Text = CStr(GetLookupValue(951798))
        Me.nckSnapPaid.UseVisualStyleBackColor = False
        '
        'DbOption
        '
        Me.DbOption.Checked = False
        Me.DbOption.HideContainer = False
        Me.DbOption.Location = New System.Drawing.Point(14, 167)
        Me.DbOption.Name = StringTable.StringTable.GetMessageText(951952)
        Me.DbOption.Size = New System.Drawing.Size(438, 33)
        Me.DbOption.TabIndex = 213
        Me.DbOption.Text = CStr(GetLookupValue(951966))
        '
        'nraHeadOffice
        '
        Me.nraHeadOffice.Checked = False
        Me.nraHeadOffice.HideContainer = False
        Me.nraHeadOffice.Location = New System.Drawing.Point(14, 167)
        Me.nraHeadOffice.Name = StringTable.StringTable.GetMessageText(952020)
        Me.nraHeadOffice.Size = New System.Drawing.Size(438, 33)
        Me.nraHeadOffice.TabIndex = 212
        Me.nraHeadOffice.Text = CStr(GetLookupValue(952050))
        '
        'nlpAutomaticPays
        '
        Me.nlpAutomaticPays.Controls.Add(Me.pnlAdjust)
        Me.nlpAutomaticPays.Controls.Add(Me.nraPayByRoster)
        Me.nlpAutomaticPays.Controls.Add(Me.nraPayByClock)
        Me.nlpAutomaticPays.Controls.Add(Me.nckInsertBreaks)
        Me.nlpAutomaticPays.Controls.Add(Me.nckUseClockDept)
        Me.nlpAutomaticPays.Location = New System.Drawing.Point(16, 142)
        Me.nlpAutomaticPays.Name = CStr(GetLookupValue(952118))
        Me.nlpAutomaticPays.Size = New System.Drawing.Size(981, 493)
        Me.nlpAutomaticPays.TabIndex = 197
        '
        'pnlAdjust
        '
        Me.pnlAdjust.Controls.Add(Me.NewLabel11)
        Me.pnlAdjust.Controls.Add(Me.ncoAdjust)
        Me.pnlAdjust.Controls.Add(Me.NewLabel12)
        Me.pnlAdjust.Location = New System.Drawing.Point(505, 242)
        Me.pnlAdjust.Name = CStr(GetLookupValue(952154))
        Me.pnlAdjust.Size = New System.Drawing.Size(388, 46)
        Me.pnlAdjust.TabIndex = 193
        '
        'NewLabel11
        '
        Me.NewLabel11.AutoSize = True
        Me.NewLabel11.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel11.Location = New System.Drawing.Point(3, 13)
        Me.NewLabel11.Name = CStr(GetLookupValue(669086))
        Me.NewLabel11.Size = New System.Drawing.Size(205, 18)
        Me.NewLabel11.TabIndex = 6
        Me.NewLabel11.Text = CStr(GetLookupValue(952176))
        '
        'ncoAdjust
        '
        Me.ncoAdjust.CheckBoxes = False
        Me.ncoAdjust.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoAdjust.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoAdjust.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoAdjust.Highlight = False
        Me.ncoAdjust.ForceAtLeastOneCheck = False
        Me.ncoAdjust.FormattingEnabled = True
        Me.ncoAdjust.InvertBorder = False
        Me.ncoAdjust.ForceRounded = False
        Me.ncoAdjust.Items.AddRange(New Object() {GetLookupValue(50742), GetLookupValue(189856), GetLookupValue(221934), GetLookupValue(221942), GetLookupValue(221950)})
        Me.ncoAdjust.Location = New System.Drawing.Point(228, 4)
        Me.ncoAdjust.Name = CStr(GetLookupValue(952236))
        Me.ncoAdjust.PopupThreshold = 0
        Me.ncoAdjust.Size = New System.Drawing.Size(75, 30)
        Me.ncoAdjust.Style = NewCombo.NewComboStyle.NORMAL
        Me.ncoAdjust.TabIndex = 7
        Me.ncoAdjust.Text = ""
        '
        'NewLabel12
        '
        Me.NewLabel12.AutoSize = True
        Me.NewLabel12.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel12.Location = New System.Drawing.Point(312, 13)
        Me.NewLabel12.Name = CStr(GetLookupValue(668912))
        Me.NewLabel12.Size = New System.Drawing.Size(65, 18)
        Me.NewLabel12.TabIndex = 174
        Me.NewLabel12.Text = CStr(GetLookupValue(218504))
        '
        'nraPayByRoster
        '
        Me.nraPayByRoster.Checked = False
        Me.nraPayByRoster.Controls.Add(Me.nckIncludeClockNoRoster)
        Me.nraPayByRoster.Controls.Add(Me.nckClearNoClock)
        Me.nraPayByRoster.Controls.Add(Me.nudInLate)
        Me.nraPayByRoster.Controls.Add(Me.nudInEarly)
        Me.nraPayByRoster.Controls.Add(Me.nudOutEarly)
        Me.nraPayByRoster.Controls.Add(Me.nudOutLate)
        Me.nraPayByRoster.Controls.Add(Me.NewLabel9)
        Me.nraPayByRoster.Controls.Add(Me.NewLabel10)
        Me.nraPayByRoster.Controls.Add(Me.NewLabel7)
        Me.nraPayByRoster.Controls.Add(Me.NewLabel8)
        Me.nraPayByRoster.Controls.Add(Me.NewLabel5)
        Me.nraPayByRoster.Controls.Add(Me.NewLabel6)
        Me.nraPayByRoster.Controls.Add(Me.NewLabel4)
        Me.nraPayByRoster.Controls.Add(Me.NewLabel3)
        Me.nraPayByRoster.Controls.Add(Me.NewLabel2)
        Me.nraPayByRoster.HideContainer = False
        Me.nraPayByRoster.Location = New System.Drawing.Point(13, 15)
        Me.nraPayByRoster.Name = StringTable.StringTable.GetMessageText(952258)
        Me.nraPayByRoster.Size = New System.Drawing.Size(451, 309)
        Me.nraPayByRoster.TabIndex = 172
        Me.nraPayByRoster.Text = CStr(GetLookupValue(952290))
        '
        'nckIncludeClockNoRoster
        '
        Me.nckIncludeClockNoRoster.AutoSize = True
        Me.nckIncludeClockNoRoster.BackColor = System.Drawing.Color.Transparent
        Me.nckIncludeClockNoRoster.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckIncludeClockNoRoster.ForeColor = System.Drawing.Color.Transparent
        Me.nckIncludeClockNoRoster.Highlight = False
        Me.nckIncludeClockNoRoster.Location = New System.Drawing.Point(31, 271)
        Me.nckIncludeClockNoRoster.Name = CStr(GetLookupValue(952362))
        Me.nckIncludeClockNoRoster.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckIncludeClockNoRoster.Size = New System.Drawing.Size(393, 33)
        Me.nckIncludeClockNoRoster.TabIndex = 192
        Me.nckIncludeClockNoRoster.Text = CStr(GetLookupValue(952412))
        Me.nckIncludeClockNoRoster.UseVisualStyleBackColor = False
        '
        'nckClearNoClock
        '
        Me.nckClearNoClock.AutoSize = True
        Me.nckClearNoClock.BackColor = System.Drawing.Color.Transparent
        Me.nckClearNoClock.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckClearNoClock.ForeColor = System.Drawing.Color.Transparent
        Me.nckClearNoClock.Highlight = False
        Me.nckClearNoClock.Location = New System.Drawing.Point(31, 232)
        Me.nckClearNoClock.Name = CStr(GetLookupValue(952518))
        Me.nckClearNoClock.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckClearNoClock.Size = New System.Drawing.Size(418, 33)
        Me.nckClearNoClock.TabIndex = 17
        Me.nckClearNoClock.Text = CStr(GetLookupValue(952552))
        Me.nckClearNoClock.UseVisualStyleBackColor = False
        '
        'nudInLate
        '
        Me.nudInLate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudInLate.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudInLate.Location = New System.Drawing.Point(290, 62)
        Me.nudInLate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudInLate.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudInLate.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudInLate.Name = CStr(GetLookupValue(952666))
        Me.nudInLate.Size = New System.Drawing.Size(54, 33)
        Me.nudInLate.TabIndex = 16
        '
        'nudInEarly
        '
        Me.nudInEarly.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudInEarly.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudInEarly.Location = New System.Drawing.Point(290, 148)
        Me.nudInEarly.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudInEarly.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudInEarly.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudInEarly.Name = StringTable.StringTable.GetMessageText(952688)
        Me.nudInEarly.Size = New System.Drawing.Size(54, 33)
        Me.nudInEarly.TabIndex = 15
        '
        'nudOutEarly
        '
        Me.nudOutEarly.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudOutEarly.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudOutEarly.Location = New System.Drawing.Point(290, 105)
        Me.nudOutEarly.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudOutEarly.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudOutEarly.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudOutEarly.Name = StringTable.StringTable.GetMessageText(952712)
        Me.nudOutEarly.Size = New System.Drawing.Size(54, 33)
        Me.nudOutEarly.TabIndex = 14
        '
        'nudOutLate
        '
        Me.nudOutLate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudOutLate.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudOutLate.Location = New System.Drawing.Point(290, 191)
        Me.nudOutLate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudOutLate.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudOutLate.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudOutLate.Name = CStr(GetLookupValue(952738))
        Me.nudOutLate.Size = New System.Drawing.Size(54, 33)
        Me.nudOutLate.TabIndex = 5
        '
        'NewLabel9
        '
        Me.NewLabel9.AutoSize = True
        Me.NewLabel9.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel9.Location = New System.Drawing.Point(351, 198)
        Me.NewLabel9.Name = CStr(GetLookupValue(668648))
        Me.NewLabel9.Size = New System.Drawing.Size(65, 18)
        Me.NewLabel9.TabIndex = 13
        Me.NewLabel9.Text = CStr(GetLookupValue(218504))
        '
        'NewLabel10
        '
        Me.NewLabel10.AutoSize = True
        Me.NewLabel10.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel10.Location = New System.Drawing.Point(56, 198)
        Me.NewLabel10.Name = CStr(GetLookupValue(668386))
        Me.NewLabel10.Size = New System.Drawing.Size(219, 18)
        Me.NewLabel10.TabIndex = 12
        Me.NewLabel10.Text = CStr(GetLookupValue(952762))
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.Location = New System.Drawing.Point(351, 155)
        Me.NewLabel7.Name = StringTable.StringTable.GetMessageText(636184)
        Me.NewLabel7.Size = New System.Drawing.Size(65, 18)
        Me.NewLabel7.TabIndex = 11
        Me.NewLabel7.Text = CStr(GetLookupValue(218504))
        '
        'NewLabel8
        '
        Me.NewLabel8.AutoSize = True
        Me.NewLabel8.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel8.Location = New System.Drawing.Point(56, 155)
        Me.NewLabel8.Name = StringTable.StringTable.GetMessageText(635896)
        Me.NewLabel8.Size = New System.Drawing.Size(216, 18)
        Me.NewLabel8.TabIndex = 10
        Me.NewLabel8.Text = CStr(GetLookupValue(952824))
        '
        'NewLabel5
        '
        Me.NewLabel5.AutoSize = True
        Me.NewLabel5.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel5.Location = New System.Drawing.Point(351, 112)
        Me.NewLabel5.Name = StringTable.StringTable.GetMessageText(636308)
        Me.NewLabel5.Size = New System.Drawing.Size(65, 18)
        Me.NewLabel5.TabIndex = 9
        Me.NewLabel5.Text = StringTable.StringTable.GetMessageText(218504)
        '
        'NewLabel6
        '
        Me.NewLabel6.AutoSize = True
        Me.NewLabel6.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel6.Location = New System.Drawing.Point(56, 112)
        Me.NewLabel6.Name = StringTable.StringTable.GetMessageText(636206)
        Me.NewLabel6.Size = New System.Drawing.Size(227, 18)
        Me.NewLabel6.TabIndex = 8
        Me.NewLabel6.Text = CStr(GetLookupValue(952886))
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(351, 69)
        Me.NewLabel4.Name = CStr(GetLookupValue(636398))
        Me.NewLabel4.Size = New System.Drawing.Size(65, 18)
        Me.NewLabel4.TabIndex = 7
        Me.NewLabel4.Text = CStr(GetLookupValue(218504))
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(56, 69)
        Me.NewLabel3.Name = CStr(GetLookupValue(631554))
        Me.NewLabel3.Size = New System.Drawing.Size(208, 18)
        Me.NewLabel3.TabIndex = 6
        Me.NewLabel3.Text = CStr(GetLookupValue(952950))
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(31, 38)
        Me.NewLabel2.Name = CStr(GetLookupValue(221648))
        Me.NewLabel2.Size = New System.Drawing.Size(201, 18)
        Me.NewLabel2.TabIndex = 5
        Me.NewLabel2.Text = StringTable.StringTable.GetMessageText(953010)
        '
        'nraPayByClock
        '
        Me.nraPayByClock.Checked = False
        Me.nraPayByClock.Controls.Add(Me.NewLabel17)
        Me.nraPayByClock.Controls.Add(Me.NewLabel18)
        Me.nraPayByClock.Controls.Add(Me.NewLabel19)
        Me.nraPayByClock.Controls.Add(Me.NewLabel16)
        Me.nraPayByClock.Controls.Add(Me.NewLabel15)
        Me.nraPayByClock.Controls.Add(Me.nudInLeeway)
        Me.nraPayByClock.Controls.Add(Me.nudBreakLeeway)
        Me.nraPayByClock.Controls.Add(Me.nudOutLeeway)
        Me.nraPayByClock.Controls.Add(Me.NewLabel14)
        Me.nraPayByClock.Controls.Add(Me.NewLabel13)
        Me.nraPayByClock.HideContainer = False
        Me.nraPayByClock.Location = New System.Drawing.Point(470, 15)
        Me.nraPayByClock.Name = CStr(GetLookupValue(953064))
        Me.nraPayByClock.Size = New System.Drawing.Size(451, 200)
        Me.nraPayByClock.TabIndex = 173
        Me.nraPayByClock.Text = CStr(GetLookupValue(406002))
        '
        'NewLabel17
        '
        Me.NewLabel17.AutoSize = True
        Me.NewLabel17.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel17.Location = New System.Drawing.Point(262, 155)
        Me.NewLabel17.Name = CStr(GetLookupValue(663110))
        Me.NewLabel17.Size = New System.Drawing.Size(65, 18)
        Me.NewLabel17.TabIndex = 24
        Me.NewLabel17.Text = CStr(GetLookupValue(218504))
        '
        'NewLabel18
        '
        Me.NewLabel18.AutoSize = True
        Me.NewLabel18.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel18.Location = New System.Drawing.Point(262, 113)
        Me.NewLabel18.Name = StringTable.StringTable.GetMessageText(953094)
        Me.NewLabel18.Size = New System.Drawing.Size(65, 18)
        Me.NewLabel18.TabIndex = 23
        Me.NewLabel18.Text = CStr(GetLookupValue(218504))
        '
        'NewLabel19
        '
        Me.NewLabel19.AutoSize = True
        Me.NewLabel19.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel19.Location = New System.Drawing.Point(262, 69)
        Me.NewLabel19.Name = StringTable.StringTable.GetMessageText(953118)
        Me.NewLabel19.Size = New System.Drawing.Size(65, 18)
        Me.NewLabel19.TabIndex = 22
        Me.NewLabel19.Text = CStr(GetLookupValue(218504))
        '
        'NewLabel16
        '
        Me.NewLabel16.AutoSize = True
        Me.NewLabel16.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel16.Location = New System.Drawing.Point(58, 155)
        Me.NewLabel16.Name = StringTable.StringTable.GetMessageText(661954)
        Me.NewLabel16.Size = New System.Drawing.Size(132, 18)
        Me.NewLabel16.TabIndex = 21
        Me.NewLabel16.Text = StringTable.StringTable.GetMessageText(953142)
        '
        'NewLabel15
        '
        Me.NewLabel15.AutoSize = True
        Me.NewLabel15.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel15.Location = New System.Drawing.Point(58, 112)
        Me.NewLabel15.Name = CStr(GetLookupValue(663260))
        Me.NewLabel15.Size = New System.Drawing.Size(114, 18)
        Me.NewLabel15.TabIndex = 20
        Me.NewLabel15.Text = StringTable.StringTable.GetMessageText(953180)
        '
        'nudInLeeway
        '
        Me.nudInLeeway.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudInLeeway.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudInLeeway.Location = New System.Drawing.Point(201, 62)
        Me.nudInLeeway.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudInLeeway.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudInLeeway.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudInLeeway.Name = CStr(GetLookupValue(953214))
        Me.nudInLeeway.Size = New System.Drawing.Size(54, 33)
        Me.nudInLeeway.TabIndex = 19
        '
        'nudBreakLeeway
        '
        Me.nudBreakLeeway.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudBreakLeeway.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudBreakLeeway.Location = New System.Drawing.Point(201, 148)
        Me.nudBreakLeeway.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudBreakLeeway.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudBreakLeeway.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudBreakLeeway.Name = CStr(GetLookupValue(953240))
        Me.nudBreakLeeway.Size = New System.Drawing.Size(54, 33)
        Me.nudBreakLeeway.TabIndex = 18
        '
        'nudOutLeeway
        '
        Me.nudOutLeeway.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudOutLeeway.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudOutLeeway.Location = New System.Drawing.Point(201, 105)
        Me.nudOutLeeway.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudOutLeeway.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudOutLeeway.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudOutLeeway.Name = StringTable.StringTable.GetMessageText(953272)
        Me.nudOutLeeway.Size = New System.Drawing.Size(54, 33)
        Me.nudOutLeeway.TabIndex = 17
        '
        'NewLabel14
        '
        Me.NewLabel14.AutoSize = True
        Me.NewLabel14.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel14.Location = New System.Drawing.Point(60, 69)
        Me.NewLabel14.Name = CStr(GetLookupValue(668200))
        Me.NewLabel14.Size = New System.Drawing.Size(103, 18)
        Me.NewLabel14.TabIndex = 9
        Me.NewLabel14.Text = CStr(GetLookupValue(953300))
        '
        'NewLabel13
        '
        Me.NewLabel13.AutoSize = True
        Me.NewLabel13.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel13.Location = New System.Drawing.Point(32, 38)
        Me.NewLabel13.Name = StringTable.StringTable.GetMessageText(664312)
        Me.NewLabel13.Size = New System.Drawing.Size(141, 18)
        Me.NewLabel13.TabIndex = 8
        Me.NewLabel13.Text = CStr(GetLookupValue(953332))
        '
        'nckInsertBreaks
        '
        Me.nckInsertBreaks.Controls.Add(Me.nudBreakLonger)
        Me.nckInsertBreaks.Controls.Add(Me.nudBreakMins)
        Me.nckInsertBreaks.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckInsertBreaks.HideContainer = False
        Me.nckInsertBreaks.Location = New System.Drawing.Point(13, 332)
        Me.nckInsertBreaks.Margin = New System.Windows.Forms.Padding(4)
        Me.nckInsertBreaks.Name = CStr(GetLookupValue(660902))
        Me.nckInsertBreaks.Size = New System.Drawing.Size(617, 33)
        Me.nckInsertBreaks.TabIndex = 191
        Me.nckInsertBreaks.Text = StringTable.StringTable.GetMessageText(660936)
        '
        'nudBreakLonger
        '
        Me.nudBreakLonger.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudBreakLonger.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudBreakLonger.Location = New System.Drawing.Point(472, 0)
        Me.nudBreakLonger.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudBreakLonger.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.nudBreakLonger.Minimum = New Decimal(New Integer() {119, 0, 0, 0})
        Me.nudBreakLonger.Name = CStr(GetLookupValue(661136))
        Me.nudBreakLonger.Size = New System.Drawing.Size(58, 33)
        Me.nudBreakLonger.TabIndex = 193
        Me.nudBreakLonger.Value = New Decimal(New Integer() {119, 0, 0, 0})
        '
        'nudBreakMins
        '
        Me.nudBreakMins.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudBreakMins.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudBreakMins.Location = New System.Drawing.Point(160, 0)
        Me.nudBreakMins.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudBreakMins.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudBreakMins.Minimum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudBreakMins.Name = StringTable.StringTable.GetMessageText(661168)
        Me.nudBreakMins.Size = New System.Drawing.Size(54, 33)
        Me.nudBreakMins.TabIndex = 192
        Me.nudBreakMins.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'nckUseClockDept
        '
        Me.nckUseClockDept.Controls.Add(Me.nckSplitDept)
        Me.nckUseClockDept.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckUseClockDept.HideContainer = False
        Me.nckUseClockDept.Location = New System.Drawing.Point(13, 380)
        Me.nckUseClockDept.Margin = New System.Windows.Forms.Padding(4)
        Me.nckUseClockDept.Name = CStr(GetLookupValue(953370))
        Me.nckUseClockDept.Size = New System.Drawing.Size(432, 76)
        Me.nckUseClockDept.TabIndex = 190
        Me.nckUseClockDept.Text = CStr(GetLookupValue(953404))
        '
        'nckSplitDept
        '
        Me.nckSplitDept.AutoSize = True
        Me.nckSplitDept.BackColor = System.Drawing.Color.Transparent
        Me.nckSplitDept.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckSplitDept.ForeColor = System.Drawing.Color.Transparent
        Me.nckSplitDept.Highlight = False
        Me.nckSplitDept.Location = New System.Drawing.Point(30, 35)
        Me.nckSplitDept.Name = CStr(GetLookupValue(953514))
        Me.nckSplitDept.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckSplitDept.Size = New System.Drawing.Size(299, 33)
        Me.nckSplitDept.TabIndex = 8
        Me.nckSplitDept.Text = StringTable.StringTable.GetMessageText(953542)
        Me.nckSplitDept.UseVisualStyleBackColor = False
        '
        'nssMain
        '
        Me.nssMain.AutoScroll = False
        Me.nssMain.BackColor = System.Drawing.Color.White
        Me.nssMain.SetGapSize(3)
        Me.nssMain.SetButtonWidthValue(130)
        Me.nssMain.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nssMain.SetSearchText(Nothing)
        Me.nssMain.Items = CType(resources.GetObject(CStr(GetLookupValue(856690))), System.Collections.Generic.List(Of String))
        Me.nssMain.Location = New System.Drawing.Point(16, 95)
        Me.nssMain.Margin = New System.Windows.Forms.Padding(4)
        Me.nssMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.nssMain.Name = CStr(GetLookupValue(856720))
        Me.nssMain.SetFontSize(9.749999!)
        Me.nssMain.SetButtonWidth(130)
        Me.nssMain.SelectedIndex = 0
        Me.nssMain.Size = New System.Drawing.Size(1001, 40)
        Me.nssMain.TabIndex = 198
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(882, 671)
        Me.nbtDone.Name = CStr(GetLookupValue(634210))
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 194
        Me.nbtDone.Text = CStr(GetLookupValue(228930))
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(CStr(GetLookupValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(752, 671)
        Me.nbtCancel.Name = CStr(GetLookupValue(634660))
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 193
        Me.nbtCancel.Text = CStr(GetLookupValue(35348))
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = GetFormBackColour()
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = GetHighlightColour()
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = GetHighlightColour()
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(CStr(GetLookupValue(443266))), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = StringTable.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1018, 96)
        Me.NewTitleBar1.TabIndex = 65
        Me.NewTitleBar1.Text = StringTable.StringTable.GetMessageText(953624)
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'frmNewLookSettingsTimesheets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = GetFormBackColour()
        Me.ClientSize = New System.Drawing.Size(1024, 728)
        Me.Controls.Add(Me.nssMain)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlpGeneral)
        Me.Controls.Add(Me.nlpAutomaticPays)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1600, 860)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1024, 728)
        Me.Name = "frmNewLookSettingsTimesheets"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Timesheets/Clock-On/Export settings"
        Me.nlpGeneral.ResumeLayout(False)
        Me.nlpGeneral.PerformLayout()
        Me.nraEmail.ResumeLayout(False)
        Me.nraEmail.PerformLayout()
        Me.nraFile.ResumeLayout(False)
        Me.nraFile.PerformLayout()
        Me.nlpAutomaticPays.ResumeLayout(False)
        Me.pnlAdjust.ResumeLayout(False)
        Me.pnlAdjust.PerformLayout()
        Me.nraPayByRoster.ResumeLayout(False)
        Me.nraPayByRoster.PerformLayout()
        CType(Me.nudInLate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudInEarly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudOutEarly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudOutLate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nraPayByClock.ResumeLayout(False)
        Me.nraPayByClock.PerformLayout()
        CType(Me.nudInLeeway, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBreakLeeway, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudOutLeeway, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nckInsertBreaks.ResumeLayout(False)
        Me.nckInsertBreaks.PerformLayout()
        CType(Me.nudBreakLonger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBreakMins, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nckUseClockDept.ResumeLayout(False)
        Me.nckUseClockDept.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents nlpGeneral As System.Windows.Forms.Panel
    Friend WithEvents nchkNotesPerDept As NewCheckBox
    Friend WithEvents nchkAllowMultiDepartmentEOD As NewCheckBox
    Friend WithEvents nchkOnlyShowWorkedHours As NewCheckBox
    Friend WithEvents nraEmail As NewGroupOption
    Friend WithEvents nckReadReceipt As NewCheckBox
    Friend WithEvents nraFile As NewGroupOption
    Friend WithEvents ntbFilePath As NewTextBox
    Friend WithEvents nckShowDollarFigures As NewCheckBox
    Friend WithEvents nckListPaidTimes As NewCheckBox
    Friend WithEvents nlbFile As NewLabel
    Friend WithEvents nbtFile As NewButton
    Friend WithEvents nraEndOfDayOnly As NewGroupOption
    Friend WithEvents nraNoSubmit As NewGroupOption
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents ndtFirstTimesheet As NewDateTimePicker
    Friend WithEvents nckSnapPaid As NewCheckBox
    Friend WithEvents DbOption As NewGroupOption
    Friend WithEvents nraHeadOffice As NewGroupOption
    Friend WithEvents nlpAutomaticPays As System.Windows.Forms.Panel
    Friend WithEvents pnlAdjust As System.Windows.Forms.Panel
    Friend WithEvents NewLabel11 As NewLabel
    Friend WithEvents ncoAdjust As NewCombo
    Friend WithEvents NewLabel12 As NewLabel
    Friend WithEvents nraPayByRoster As NewGroupOption
    Friend WithEvents nckIncludeClockNoRoster As NewCheckBox
    Friend WithEvents nckClearNoClock As NewCheckBox
    Friend WithEvents nudInLate As NewNumericUpDown
    Friend WithEvents nudInEarly As NewNumericUpDown
    Friend WithEvents nudOutEarly As NewNumericUpDown
    Friend WithEvents nudOutLate As NewNumericUpDown
    Friend WithEvents NewLabel9 As NewLabel
    Friend WithEvents NewLabel10 As NewLabel
    Friend WithEvents NewLabel7 As NewLabel
    Friend WithEvents NewLabel8 As NewLabel
    Friend WithEvents NewLabel5 As NewLabel
    Friend WithEvents NewLabel6 As NewLabel
    Friend WithEvents NewLabel4 As NewLabel
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents nraPayByClock As NewGroupOption
    Friend WithEvents NewLabel17 As NewLabel
    Friend WithEvents NewLabel18 As NewLabel
    Friend WithEvents NewLabel19 As NewLabel
    Friend WithEvents NewLabel16 As NewLabel
    Friend WithEvents NewLabel15 As NewLabel
    Friend WithEvents nudInLeeway As NewNumericUpDown
    Friend WithEvents nudBreakLeeway As NewNumericUpDown
    Friend WithEvents nudOutLeeway As NewNumericUpDown
    Friend WithEvents NewLabel14 As NewLabel
    Friend WithEvents NewLabel13 As NewLabel
    Friend WithEvents nckInsertBreaks As NewGroupCheck
    Friend WithEvents nudBreakLonger As NewNumericUpDown
    Friend WithEvents nudBreakMins As NewNumericUpDown
    Friend WithEvents nckUseClockDept As NewGroupCheck
    Friend WithEvents nckSplitDept As NewCheckBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents NewTitleBar1 As NewTitleBar
End Class
End Namespace
