Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookRosterList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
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
        Me.pnlPreviousContainer = New System.Windows.Forms.Panel()
        Me.pnlPreviousRosters = New System.Windows.Forms.Panel()
        Me.pnlPreviousItemHeading = New System.Windows.Forms.Panel()
        Me.lblFinalisedRostersPrevious = New WelroDex.NewLabel()
        Me.lblPublishedRostersPrevious = New WelroDex.NewLabel()
        Me.lblStartDatePrevious = New WelroDex.NewLabel()
        Me.lblEndDatePrevious = New WelroDex.NewLabel()
        Me.NewLabel6 = New WelroDex.NewLabel()
        Me.pnlPreviousMainHeading = New System.Windows.Forms.Panel()
        Me.nlchkshowallDates = New WelroDex.NewCheckBox()
        Me.NewLabel8 = New WelroDex.NewLabel()
        Me.pnlFutureContainer = New System.Windows.Forms.Panel()
        Me.pnlFutureRosters = New System.Windows.Forms.Panel()
        Me.pnlFutureItemHeading = New System.Windows.Forms.Panel()
        Me.lblFinalisedRostersFuture = New WelroDex.NewLabel()
        Me.lblPublishedRostersFuture = New WelroDex.NewLabel()
        Me.lblStartDateFuture = New WelroDex.NewLabel()
        Me.lblEndDateFuture = New WelroDex.NewLabel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.pnlFutureMainHeading = New System.Windows.Forms.Panel()
        Me.ncoCreateNew = New WelroDex.NewCombo()
        Me.btnPublish = New WelroDex.NewButton()
        Me.NewLabel7 = New WelroDex.NewLabel()
        Me.pnlPreviousContainer.SuspendLayout()
        Me.pnlPreviousItemHeading.SuspendLayout()
        Me.pnlPreviousMainHeading.SuspendLayout()
        Me.pnlFutureContainer.SuspendLayout()
        Me.pnlFutureItemHeading.SuspendLayout()
        Me.pnlFutureMainHeading.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPreviousContainer
        '
        Me.pnlPreviousContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPreviousContainer.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.pnlPreviousContainer.Controls.Add(Me.pnlPreviousRosters)
        Me.pnlPreviousContainer.Controls.Add(Me.pnlPreviousItemHeading)
        Me.pnlPreviousContainer.Controls.Add(Me.pnlPreviousMainHeading)
        Me.pnlPreviousContainer.Location = New System.Drawing.Point(16, 290)
        Me.pnlPreviousContainer.Name = "pnlPreviousContainer"
        Me.pnlPreviousContainer.Padding = New System.Windows.Forms.Padding(1, 1, 1, 4)
        Me.pnlPreviousContainer.Size = New System.Drawing.Size(1028, 295)
        Me.pnlPreviousContainer.TabIndex = 10
        '
        'pnlPreviousRosters
        '
        Me.pnlPreviousRosters.AutoScroll = True
        Me.pnlPreviousRosters.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.pnlPreviousRosters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPreviousRosters.Location = New System.Drawing.Point(1, 119)
        Me.pnlPreviousRosters.Name = "pnlPreviousRosters"
        Me.pnlPreviousRosters.Size = New System.Drawing.Size(1026, 172)
        Me.pnlPreviousRosters.TabIndex = 9
        '
        'pnlPreviousItemHeading
        '
        Me.pnlPreviousItemHeading.BackColor = System.Drawing.Color.White
        Me.pnlPreviousItemHeading.Controls.Add(Me.lblFinalisedRostersPrevious)
        Me.pnlPreviousItemHeading.Controls.Add(Me.lblPublishedRostersPrevious)
        Me.pnlPreviousItemHeading.Controls.Add(Me.lblStartDatePrevious)
        Me.pnlPreviousItemHeading.Controls.Add(Me.lblEndDatePrevious)
        Me.pnlPreviousItemHeading.Controls.Add(Me.NewLabel6)
        Me.pnlPreviousItemHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPreviousItemHeading.Location = New System.Drawing.Point(1, 72)
        Me.pnlPreviousItemHeading.Name = "pnlPreviousItemHeading"
        Me.pnlPreviousItemHeading.Size = New System.Drawing.Size(1026, 47)
        Me.pnlPreviousItemHeading.TabIndex = 8
        '
        'lblFinalisedRostersPrevious
        '
        Me.lblFinalisedRostersPrevious.AutoSize = True
        Me.lblFinalisedRostersPrevious.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblFinalisedRostersPrevious.Location = New System.Drawing.Point(3, 13)
        Me.lblFinalisedRostersPrevious.Name = "lblFinalisedRostersPrevious"
        Me.lblFinalisedRostersPrevious.Size = New System.Drawing.Size(86, 22)
        Me.lblFinalisedRostersPrevious.TabIndex = 10
        Me.lblFinalisedRostersPrevious.Text = "Finalised?"
        '
        'lblPublishedRostersPrevious
        '
        Me.lblPublishedRostersPrevious.AutoSize = True
        Me.lblPublishedRostersPrevious.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblPublishedRostersPrevious.Location = New System.Drawing.Point(95, 13)
        Me.lblPublishedRostersPrevious.Name = "lblPublishedRostersPrevious"
        Me.lblPublishedRostersPrevious.Size = New System.Drawing.Size(95, 22)
        Me.lblPublishedRostersPrevious.TabIndex = 9
        Me.lblPublishedRostersPrevious.Text = "Publish?"
        '
        'lblStartDatePrevious
        '
        Me.lblStartDatePrevious.AutoSize = True
        Me.lblStartDatePrevious.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblStartDatePrevious.Location = New System.Drawing.Point(240, 13)
        Me.lblStartDatePrevious.Name = "lblStartDatePrevious"
        Me.lblStartDatePrevious.Size = New System.Drawing.Size(96, 22)
        Me.lblStartDatePrevious.TabIndex = 6
        Me.lblStartDatePrevious.Text = "Start Date"
        '
        'lblEndDatePrevious
        '
        Me.lblEndDatePrevious.AutoSize = True
        Me.lblEndDatePrevious.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblEndDatePrevious.Location = New System.Drawing.Point(450, 13)
        Me.lblEndDatePrevious.Name = "lblEndDatePrevious"
        Me.lblEndDatePrevious.Size = New System.Drawing.Size(88, 22)
        Me.lblEndDatePrevious.TabIndex = 7
        Me.lblEndDatePrevious.Text = "End Date"
        '
        'NewLabel6
        '
        Me.NewLabel6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewLabel6.AutoSize = True
        Me.NewLabel6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel6.Location = New System.Drawing.Point(922, 13)
        Me.NewLabel6.Name = "NewLabel6"
        Me.NewLabel6.Size = New System.Drawing.Size(69, 22)
        Me.NewLabel6.TabIndex = 8
        Me.NewLabel6.Text = "Detail"
        '
        'pnlPreviousMainHeading
        '
        Me.pnlPreviousMainHeading.BackColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.pnlPreviousMainHeading.Controls.Add(Me.nlchkshowallDates)
        Me.pnlPreviousMainHeading.Controls.Add(Me.NewLabel8)
        Me.pnlPreviousMainHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPreviousMainHeading.Location = New System.Drawing.Point(1, 1)
        Me.pnlPreviousMainHeading.Name = "pnlPreviousMainHeading"
        Me.pnlPreviousMainHeading.Size = New System.Drawing.Size(1026, 71)
        Me.pnlPreviousMainHeading.TabIndex = 7
        '
        'nlchkshowallDates
        '
        Me.nlchkshowallDates.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlchkshowallDates.AutoSize = True
        Me.nlchkshowallDates.BackColor = System.Drawing.Color.Transparent
        Me.nlchkshowallDates.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkshowallDates.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkshowallDates.Highlight = False
        Me.nlchkshowallDates.Location = New System.Drawing.Point(343, 23)
        Me.nlchkshowallDates.Name = "nlchkshowallDates"
        Me.nlchkshowallDates.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkshowallDates.Size = New System.Drawing.Size(170, 33)
        Me.nlchkshowallDates.TabIndex = 11
        Me.nlchkshowallDates.Text = "Show Max 75 Dates"
        Me.nlchkshowallDates.UseVisualStyleBackColor = False
        Me.nlchkshowallDates.Visible = False
        '
        'NewLabel8
        '
        Me.NewLabel8.AutoSize = True
        Me.NewLabel8.Font = New System.Drawing.Font("Segoe UI", 15.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel8.ForeColor = System.Drawing.Color.White
        Me.NewLabel8.Location = New System.Drawing.Point(25, 23)
        Me.NewLabel8.Name = "NewLabel8"
        Me.NewLabel8.Size = New System.Drawing.Size(283, 27)
        Me.NewLabel8.TabIndex = 10
        Me.NewLabel8.Text = "Existing Previous Rosters"
        '
        'pnlFutureContainer
        '
        Me.pnlFutureContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFutureContainer.Controls.Add(Me.pnlFutureRosters)
        Me.pnlFutureContainer.Controls.Add(Me.pnlFutureItemHeading)
        Me.pnlFutureContainer.Controls.Add(Me.pnlFutureMainHeading)
        Me.pnlFutureContainer.Location = New System.Drawing.Point(16, 16)
        Me.pnlFutureContainer.Name = "pnlFutureContainer"
        Me.pnlFutureContainer.Padding = New System.Windows.Forms.Padding(1, 1, 1, 3)
        Me.pnlFutureContainer.Size = New System.Drawing.Size(1028, 235)
        Me.pnlFutureContainer.TabIndex = 9
        '
        'pnlFutureRosters
        '
        Me.pnlFutureRosters.AutoScroll = True
        Me.pnlFutureRosters.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.pnlFutureRosters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFutureRosters.Location = New System.Drawing.Point(1, 119)
        Me.pnlFutureRosters.Name = "pnlFutureRosters"
        Me.pnlFutureRosters.Size = New System.Drawing.Size(1026, 113)
        Me.pnlFutureRosters.TabIndex = 9
        '
        'pnlFutureItemHeading
        '
        Me.pnlFutureItemHeading.BackColor = System.Drawing.Color.White
        Me.pnlFutureItemHeading.Controls.Add(Me.lblFinalisedRostersFuture)
        Me.pnlFutureItemHeading.Controls.Add(Me.lblPublishedRostersFuture)
        Me.pnlFutureItemHeading.Controls.Add(Me.lblStartDateFuture)
        Me.pnlFutureItemHeading.Controls.Add(Me.lblEndDateFuture)
        Me.pnlFutureItemHeading.Controls.Add(Me.NewLabel3)
        Me.pnlFutureItemHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFutureItemHeading.Location = New System.Drawing.Point(1, 72)
        Me.pnlFutureItemHeading.Name = "pnlFutureItemHeading"
        Me.pnlFutureItemHeading.Size = New System.Drawing.Size(1026, 47)
        Me.pnlFutureItemHeading.TabIndex = 8
        '
        'lblFinalisedRostersFuture
        '
        Me.lblFinalisedRostersFuture.AutoSize = True
        Me.lblFinalisedRostersFuture.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblFinalisedRostersFuture.Location = New System.Drawing.Point(3, 13)
        Me.lblFinalisedRostersFuture.Name = "lblFinalisedRostersFuture"
        Me.lblFinalisedRostersFuture.Size = New System.Drawing.Size(86, 22)
        Me.lblFinalisedRostersFuture.TabIndex = 6
        Me.lblFinalisedRostersFuture.Text = "Finalised?"
        '
        'lblPublishedRostersFuture
        '
        Me.lblPublishedRostersFuture.AutoSize = True
        Me.lblPublishedRostersFuture.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblPublishedRostersFuture.Location = New System.Drawing.Point(95, 13)
        Me.lblPublishedRostersFuture.Name = "lblPublishedRostersFuture"
        Me.lblPublishedRostersFuture.Size = New System.Drawing.Size(95, 22)
        Me.lblPublishedRostersFuture.TabIndex = 5
        Me.lblPublishedRostersFuture.Text = "Publish?"
        '
        'lblStartDateFuture
        '
        Me.lblStartDateFuture.AutoSize = True
        Me.lblStartDateFuture.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblStartDateFuture.Location = New System.Drawing.Point(240, 13)
        Me.lblStartDateFuture.Name = "lblStartDateFuture"
        Me.lblStartDateFuture.Size = New System.Drawing.Size(96, 22)
        Me.lblStartDateFuture.TabIndex = 0
        Me.lblStartDateFuture.Text = "Start Date"
        '
        'lblEndDateFuture
        '
        Me.lblEndDateFuture.AutoSize = True
        Me.lblEndDateFuture.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblEndDateFuture.Location = New System.Drawing.Point(450, 13)
        Me.lblEndDateFuture.Name = "lblEndDateFuture"
        Me.lblEndDateFuture.Size = New System.Drawing.Size(88, 22)
        Me.lblEndDateFuture.TabIndex = 3
        Me.lblEndDateFuture.Text = "End Date"
        '
        'NewLabel3
        '
        Me.NewLabel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(922, 13)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(69, 22)
        Me.NewLabel3.TabIndex = 4
        Me.NewLabel3.Text = "Detail"
        '
        'pnlFutureMainHeading
        '
        Me.pnlFutureMainHeading.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.pnlFutureMainHeading.Controls.Add(Me.ncoCreateNew)
        Me.pnlFutureMainHeading.Controls.Add(Me.btnPublish)
        Me.pnlFutureMainHeading.Controls.Add(Me.NewLabel7)
        Me.pnlFutureMainHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFutureMainHeading.Location = New System.Drawing.Point(1, 1)
        Me.pnlFutureMainHeading.Name = "pnlFutureMainHeading"
        Me.pnlFutureMainHeading.Size = New System.Drawing.Size(1026, 71)
        Me.pnlFutureMainHeading.TabIndex = 7
        '
        'ncoCreateNew
        '
        Me.ncoCreateNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ncoCreateNew.CheckBoxes = False
        Me.ncoCreateNew.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoCreateNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoCreateNew.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoCreateNew.ForceAtLeastOneCheck = False
        Me.ncoCreateNew.ForceRounded = False
        Me.ncoCreateNew.FormattingEnabled = True
        Me.ncoCreateNew.Highlight = False
        Me.ncoCreateNew.InvertBorder = False
        Me.ncoCreateNew.Location = New System.Drawing.Point(860, 23)
        Me.ncoCreateNew.Name = "ncoCreateNew"
        Me.ncoCreateNew.PopupThreshold = 0
        Me.ncoCreateNew.Size = New System.Drawing.Size(152, 33)
        Me.ncoCreateNew.Style = WelroDex.NewCombo.NewComboStyle.ADD
        Me.ncoCreateNew.TabIndex = 11
        Me.ncoCreateNew.TextDisplayPrefix = "Start / Create New"
        '
        'btnPublish
        '
        Me.btnPublish.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPublish.FlatAppearance.BorderSize = 0
        Me.btnPublish.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPublish.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnPublish.Highlight = False
        Me.btnPublish.InvertBorder = True
        Me.btnPublish.Location = New System.Drawing.Point(676, 23)
        Me.btnPublish.Name = "btnPublish"
        Me.btnPublish.OverrideButtonColours = False
        Me.btnPublish.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnPublish.Size = New System.Drawing.Size(178, 33)
        Me.btnPublish.Style = WelroDex.NewButton.NewButtonStyle.CALENDAR
        Me.btnPublish.TabIndex = 3
        Me.btnPublish.Text = "Publish Future Rosters"
        Me.btnPublish.UseVisualStyleBackColor = False
        Me.btnPublish.VeryRound = False
        Me.btnPublish.Visible = False
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font("Segoe UI", 15.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.ForeColor = System.Drawing.Color.White
        Me.NewLabel7.Location = New System.Drawing.Point(25, 23)
        Me.NewLabel7.Name = "NewLabel7"
        Me.NewLabel7.Size = New System.Drawing.Size(171, 27)
        Me.NewLabel7.TabIndex = 9
        Me.NewLabel7.Text = "Start / Create New"
        '
        'frmNewLookRosterList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1060, 601)
        Me.Controls.Add(Me.pnlFutureContainer)
        Me.Controls.Add(Me.pnlPreviousContainer)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(1018, 594)
        Me.Name = "frmNewLookRosterList"
        Me.Text = "frmNewLookRosterList"
        Me.pnlPreviousContainer.ResumeLayout(False)
        Me.pnlPreviousItemHeading.ResumeLayout(False)
        Me.pnlPreviousItemHeading.PerformLayout()
        Me.pnlPreviousMainHeading.ResumeLayout(False)
        Me.pnlPreviousMainHeading.PerformLayout()
        Me.pnlFutureContainer.ResumeLayout(False)
        Me.pnlFutureItemHeading.ResumeLayout(False)
        Me.pnlFutureItemHeading.PerformLayout()
        Me.pnlFutureMainHeading.ResumeLayout(False)
        Me.pnlFutureMainHeading.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPreviousContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviousRosters As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviousItemHeading As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviousMainHeading As System.Windows.Forms.Panel
    Friend WithEvents pnlFutureContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlFutureRosters As System.Windows.Forms.Panel
    Friend WithEvents pnlFutureItemHeading As System.Windows.Forms.Panel
    Friend WithEvents pnlFutureMainHeading As System.Windows.Forms.Panel
    Friend WithEvents btnPublish As WelroDex.NewButton
    Friend WithEvents lblStartDatePrevious As WelroDex.NewLabel
    Friend WithEvents lblEndDatePrevious As WelroDex.NewLabel
    Friend WithEvents NewLabel6 As WelroDex.NewLabel
    Friend WithEvents lblStartDateFuture As WelroDex.NewLabel
    Friend WithEvents lblEndDateFuture As WelroDex.NewLabel
    Friend WithEvents NewLabel3 As WelroDex.NewLabel
    Friend WithEvents NewLabel7 As WelroDex.NewLabel
    Friend WithEvents NewLabel8 As WelroDex.NewLabel
    Friend WithEvents ncoCreateNew As WelroDex.NewCombo
    Friend WithEvents lblPublishedRostersFuture As WelroDex.NewLabel
    Friend WithEvents lblPublishedRostersPrevious As WelroDex.NewLabel
    Friend WithEvents lblFinalisedRostersFuture As WelroDex.NewLabel
    Friend WithEvents lblFinalisedRostersPrevious As WelroDex.NewLabel
    Friend WithEvents nlchkshowallDates As WelroDex.NewCheckBox
End Class
End Namespace
