Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookTimesheetList
    Inherits System.Windows.Forms.Form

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
        Me.pnlRosters = New System.Windows.Forms.Panel()
        Me.pnlCurrentContainer = New System.Windows.Forms.Panel()
        Me.pnlCurrentRosters = New System.Windows.Forms.Panel()
        Me.pnlCurrentItemHeading = New System.Windows.Forms.Panel()
        Me.lblStartDateCurrent = New WelroDex.NewLabel()
        Me.lblEndDateCurrent = New WelroDex.NewLabel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.pnlCurrentMainHeading = New System.Windows.Forms.Panel()
        Me.NewLabel7 = New WelroDex.NewLabel()
        Me.pnlPreviousContainer = New System.Windows.Forms.Panel()
        Me.pnlPreviousRosters = New System.Windows.Forms.Panel()
        Me.pnlPreviousItemHeading = New System.Windows.Forms.Panel()
        Me.lblStartDatePrevious = New WelroDex.NewLabel()
        Me.lblEndDatePrevious = New WelroDex.NewLabel()
        Me.NewLabel6 = New WelroDex.NewLabel()
        Me.pnlPreviousMainHeading = New System.Windows.Forms.Panel()
        Me.nlbtUnsubmitTimesheet = New WelroDex.NewButton()
        Me.NewLabel8 = New WelroDex.NewLabel()
        Me.pnlRosters.SuspendLayout()
        Me.pnlCurrentContainer.SuspendLayout()
        Me.pnlCurrentItemHeading.SuspendLayout()
        Me.pnlCurrentMainHeading.SuspendLayout()
        Me.pnlPreviousContainer.SuspendLayout()
        Me.pnlPreviousItemHeading.SuspendLayout()
        Me.pnlPreviousMainHeading.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlRosters
        '
        Me.pnlRosters.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.pnlRosters.Controls.Add(Me.pnlCurrentContainer)
        Me.pnlRosters.Controls.Add(Me.pnlPreviousContainer)
        Me.pnlRosters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRosters.Location = New System.Drawing.Point(0, 0)
        Me.pnlRosters.Name = "pnlRosters"
        Me.pnlRosters.Size = New System.Drawing.Size(1018, 594)
        Me.pnlRosters.TabIndex = 26
        '
        'pnlCurrentContainer
        '
        Me.pnlCurrentContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCurrentContainer.Controls.Add(Me.pnlCurrentRosters)
        Me.pnlCurrentContainer.Controls.Add(Me.pnlCurrentItemHeading)
        Me.pnlCurrentContainer.Controls.Add(Me.pnlCurrentMainHeading)
        Me.pnlCurrentContainer.Location = New System.Drawing.Point(16, 16)
        Me.pnlCurrentContainer.Name = "pnlCurrentContainer"
        Me.pnlCurrentContainer.Padding = New System.Windows.Forms.Padding(1, 1, 1, 3)
        Me.pnlCurrentContainer.Size = New System.Drawing.Size(986, 235)
        Me.pnlCurrentContainer.TabIndex = 11
        '
        'pnlCurrentRosters
        '
        Me.pnlCurrentRosters.AutoScroll = True
        Me.pnlCurrentRosters.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.pnlCurrentRosters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCurrentRosters.Location = New System.Drawing.Point(1, 119)
        Me.pnlCurrentRosters.Name = "pnlCurrentRosters"
        Me.pnlCurrentRosters.Size = New System.Drawing.Size(984, 113)
        Me.pnlCurrentRosters.TabIndex = 9
        '
        'pnlCurrentItemHeading
        '
        Me.pnlCurrentItemHeading.BackColor = System.Drawing.Color.White
        Me.pnlCurrentItemHeading.Controls.Add(Me.lblStartDateCurrent)
        Me.pnlCurrentItemHeading.Controls.Add(Me.lblEndDateCurrent)
        Me.pnlCurrentItemHeading.Controls.Add(Me.NewLabel3)
        Me.pnlCurrentItemHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCurrentItemHeading.Location = New System.Drawing.Point(1, 72)
        Me.pnlCurrentItemHeading.Name = "pnlCurrentItemHeading"
        Me.pnlCurrentItemHeading.Size = New System.Drawing.Size(984, 47)
        Me.pnlCurrentItemHeading.TabIndex = 8
        '
        'lblStartDateCurrent
        '
        Me.lblStartDateCurrent.AutoSize = True
        Me.lblStartDateCurrent.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblStartDateCurrent.Location = New System.Drawing.Point(28, 13)
        Me.lblStartDateCurrent.Name = "lblStartDateCurrent"
        Me.lblStartDateCurrent.Size = New System.Drawing.Size(96, 22)
        Me.lblStartDateCurrent.TabIndex = 5
        Me.lblStartDateCurrent.Text = ""
        '
        'lblEndDateCurrent
        '
        Me.lblEndDateCurrent.AutoSize = True
        Me.lblEndDateCurrent.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblEndDateCurrent.Location = New System.Drawing.Point(240, 13)
        Me.lblEndDateCurrent.Name = "lblEndDateCurrent"
        Me.lblEndDateCurrent.Size = New System.Drawing.Size(88, 22)
        Me.lblEndDateCurrent.TabIndex = 6
        Me.lblEndDateCurrent.Text = ""
        '
        'NewLabel3
        '
        Me.NewLabel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(880, 13)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(69, 22)
        Me.NewLabel3.TabIndex = 7
        Me.NewLabel3.Text = "Details"
        '
        'pnlCurrentMainHeading
        '
        Me.pnlCurrentMainHeading.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.pnlCurrentMainHeading.Controls.Add(Me.NewLabel7)
        Me.pnlCurrentMainHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCurrentMainHeading.Location = New System.Drawing.Point(1, 1)
        Me.pnlCurrentMainHeading.Name = "pnlCurrentMainHeading"
        Me.pnlCurrentMainHeading.Size = New System.Drawing.Size(984, 71)
        Me.pnlCurrentMainHeading.TabIndex = 7
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.ForeColor = System.Drawing.Color.White
        Me.NewLabel7.Location = New System.Drawing.Point(25, 23)
        Me.NewLabel7.Name = "NewLabel7"
        Me.NewLabel7.Size = New System.Drawing.Size(213, 27)
        Me.NewLabel7.TabIndex = 10
        Me.NewLabel7.Text = "SELECT A TIMESHEET"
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
        Me.pnlPreviousContainer.Padding = New System.Windows.Forms.Padding(1, 1, 1, 3)
        Me.pnlPreviousContainer.Size = New System.Drawing.Size(986, 288)
        Me.pnlPreviousContainer.TabIndex = 12
        '
        'pnlPreviousRosters
        '
        Me.pnlPreviousRosters.AutoScroll = True
        Me.pnlPreviousRosters.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.pnlPreviousRosters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPreviousRosters.Location = New System.Drawing.Point(1, 119)
        Me.pnlPreviousRosters.Name = "pnlPreviousRosters"
        Me.pnlPreviousRosters.Size = New System.Drawing.Size(984, 166)
        Me.pnlPreviousRosters.TabIndex = 9
        '
        'pnlPreviousItemHeading
        '
        Me.pnlPreviousItemHeading.BackColor = System.Drawing.Color.White
        Me.pnlPreviousItemHeading.Controls.Add(Me.lblStartDatePrevious)
        Me.pnlPreviousItemHeading.Controls.Add(Me.lblEndDatePrevious)
        Me.pnlPreviousItemHeading.Controls.Add(Me.NewLabel6)
        Me.pnlPreviousItemHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPreviousItemHeading.Location = New System.Drawing.Point(1, 72)
        Me.pnlPreviousItemHeading.Name = "pnlPreviousItemHeading"
        Me.pnlPreviousItemHeading.Size = New System.Drawing.Size(984, 47)
        Me.pnlPreviousItemHeading.TabIndex = 8
        '
        'lblStartDatePrevious
        '
        Me.lblStartDatePrevious.AutoSize = True
        Me.lblStartDatePrevious.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblStartDatePrevious.Location = New System.Drawing.Point(28, 13)
        Me.lblStartDatePrevious.Name = "lblStartDatePrevious"
        Me.lblStartDatePrevious.Size = New System.Drawing.Size(96, 22)
        Me.lblStartDatePrevious.TabIndex = 8
        Me.lblStartDatePrevious.Text = ""
        '
        'lblEndDatePrevious
        '
        Me.lblEndDatePrevious.AutoSize = True
        Me.lblEndDatePrevious.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblEndDatePrevious.Location = New System.Drawing.Point(240, 13)
        Me.lblEndDatePrevious.Name = "lblEndDatePrevious"
        Me.lblEndDatePrevious.Size = New System.Drawing.Size(88, 22)
        Me.lblEndDatePrevious.TabIndex = 9
        Me.lblEndDatePrevious.Text = ""
        '
        'NewLabel6
        '
        Me.NewLabel6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewLabel6.AutoSize = True
        Me.NewLabel6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel6.Location = New System.Drawing.Point(880, 13)
        Me.NewLabel6.Name = "NewLabel6"
        Me.NewLabel6.Size = New System.Drawing.Size(69, 22)
        Me.NewLabel6.TabIndex = 10
        Me.NewLabel6.Text = "Details"
        '
        'pnlPreviousMainHeading
        '
        Me.pnlPreviousMainHeading.BackColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.pnlPreviousMainHeading.Controls.Add(Me.nlbtUnsubmitTimesheet)
        Me.pnlPreviousMainHeading.Controls.Add(Me.NewLabel8)
        Me.pnlPreviousMainHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPreviousMainHeading.Location = New System.Drawing.Point(1, 1)
        Me.pnlPreviousMainHeading.Name = "pnlPreviousMainHeading"
        Me.pnlPreviousMainHeading.Size = New System.Drawing.Size(984, 71)
        Me.pnlPreviousMainHeading.TabIndex = 7
        '
        'nlbtUnsubmitTimesheet
        '
        Me.nlbtUnsubmitTimesheet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtUnsubmitTimesheet.FlatAppearance.BorderSize = 0
        Me.nlbtUnsubmitTimesheet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtUnsubmitTimesheet.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtUnsubmitTimesheet.Highlight = False
        Me.nlbtUnsubmitTimesheet.InvertBorder = True
        Me.nlbtUnsubmitTimesheet.Location = New System.Drawing.Point(773, 24)
        Me.nlbtUnsubmitTimesheet.Name = "nlbtUnsubmitTimesheet"
        Me.nlbtUnsubmitTimesheet.OverrideButtonColours = False
        Me.nlbtUnsubmitTimesheet.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtUnsubmitTimesheet.Size = New System.Drawing.Size(195, 33)
        Me.nlbtUnsubmitTimesheet.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtUnsubmitTimesheet.TabIndex = 11
        Me.nlbtUnsubmitTimesheet.Text = "Un-submit Timesheet"
        Me.nlbtUnsubmitTimesheet.UseVisualStyleBackColor = False
        Me.nlbtUnsubmitTimesheet.VeryRound = False
        Me.nlbtUnsubmitTimesheet.Visible = False
        '
        'NewLabel8
        '
        Me.NewLabel8.AutoSize = True
        Me.NewLabel8.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel8.ForeColor = System.Drawing.Color.White
        Me.NewLabel8.Location = New System.Drawing.Point(25, 23)
        Me.NewLabel8.Name = "NewLabel8"
        Me.NewLabel8.Size = New System.Drawing.Size(234, 27)
        Me.NewLabel8.TabIndex = 11
        Me.NewLabel8.Text = ""
        '
        'frmNewLookTimesheetList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1018, 594)
        Me.Controls.Add(Me.pnlRosters)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(1018, 594)
        Me.Name = "frmNewLookTimesheetList"
        Me.Text = "frmNewLookTimesheetList"
        Me.pnlRosters.ResumeLayout(False)
        Me.pnlCurrentContainer.ResumeLayout(False)
        Me.pnlCurrentItemHeading.ResumeLayout(False)
        Me.pnlCurrentItemHeading.PerformLayout()
        Me.pnlCurrentMainHeading.ResumeLayout(False)
        Me.pnlCurrentMainHeading.PerformLayout()
        Me.pnlPreviousContainer.ResumeLayout(False)
        Me.pnlPreviousItemHeading.ResumeLayout(False)
        Me.pnlPreviousItemHeading.PerformLayout()
        Me.pnlPreviousMainHeading.ResumeLayout(False)
        Me.pnlPreviousMainHeading.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlRosters As System.Windows.Forms.Panel
    Friend WithEvents pnlCurrentContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlCurrentRosters As System.Windows.Forms.Panel
    Friend WithEvents pnlCurrentItemHeading As System.Windows.Forms.Panel
    Friend WithEvents pnlCurrentMainHeading As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviousContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviousRosters As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviousItemHeading As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviousMainHeading As System.Windows.Forms.Panel
    Friend WithEvents lblStartDateCurrent As NewLabel
    Friend WithEvents lblEndDateCurrent As NewLabel
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents lblStartDatePrevious As NewLabel
    Friend WithEvents lblEndDatePrevious As NewLabel
    Friend WithEvents NewLabel6 As NewLabel
    Friend WithEvents NewLabel7 As NewLabel
    Friend WithEvents NewLabel8 As NewLabel
    Friend WithEvents nlbtUnsubmitTimesheet As NewButton
End Class
End Namespace
