Namespace WelroDex
Partial Class frmSurveySettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbSurveyName = New System.Windows.Forms.ComboBox
        Me.btnNewSurvey = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.dtFromDate = New System.Windows.Forms.DateTimePicker
        Me.dtToDate = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.scMain = New System.Windows.Forms.SplitContainer
        Me.chkShowPromptForFirstOrLast = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmbWhenToShowSurvey = New System.Windows.Forms.ComboBox
        Me.chkShowAllQuestions = New System.Windows.Forms.CheckBox
        Me.btnCopy = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtSurveyName = New System.Windows.Forms.TextBox
        Me.btnDeleteSurvey = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.tcMain = New System.Windows.Forms.TabControl
        Me.tpQuestions = New System.Windows.Forms.TabPage
        Me.scQuestions = New System.Windows.Forms.SplitContainer
        Me.grdQuestions = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.pnlQB = New System.Windows.Forms.Panel
        Me.btnNewQuestion = New System.Windows.Forms.Button
        Me.fpquestion = New System.Windows.Forms.FlowLayoutPanel
        Me.pnlqButtons = New System.Windows.Forms.Panel
        Me.btnClearQuestions = New System.Windows.Forms.Button
        Me.btnAddUpdateQuestion = New System.Windows.Forms.Button
        Me.btnRemoveQ = New System.Windows.Forms.Button
        Me.tpDeptFilter = New System.Windows.Forms.TabPage
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnPreview = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDone = New System.Windows.Forms.Button
        Me.chkForceCompletion = New System.Windows.Forms.CheckBox
        Me.chkSendEmail = New WelroDex.uctGroupCheck
        Me.txtSendTo = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.dtSendafter = New System.Windows.Forms.DateTimePicker
        Me.Label4 = New System.Windows.Forms.Label
        Me.uctChkUseDeptFilter = New WelroDex.uctGroupCheck
        Me.lvDeptFilter = New System.Windows.Forms.ListView
        CType(Me.scMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scMain.Panel1.SuspendLayout()
        Me.scMain.Panel2.SuspendLayout()
        Me.scMain.SuspendLayout()
        Me.tcMain.SuspendLayout()
        Me.tpQuestions.SuspendLayout()
        CType(Me.scQuestions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scQuestions.Panel1.SuspendLayout()
        Me.scQuestions.Panel2.SuspendLayout()
        Me.scQuestions.SuspendLayout()
        CType(Me.grdQuestions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlQB.SuspendLayout()
        Me.pnlqButtons.SuspendLayout()
        Me.tpDeptFilter.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.chkSendEmail.SuspendLayout()
        Me.uctChkUseDeptFilter.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbSurveyName
        '
        Me.cmbSurveyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSurveyName.FormattingEnabled = True
        Me.cmbSurveyName.Location = New System.Drawing.Point(24, 33)
        Me.cmbSurveyName.Name = "cmbSurveyName"
        Me.cmbSurveyName.Size = New System.Drawing.Size(314, 21)
        Me.cmbSurveyName.TabIndex = 0
        '
        'btnNewSurvey
        '
        Me.btnNewSurvey.Location = New System.Drawing.Point(24, 60)
        Me.btnNewSurvey.Name = "btnNewSurvey"
        Me.btnNewSurvey.Size = New System.Drawing.Size(75, 23)
        Me.btnNewSurvey.TabIndex = 1
        Me.btnNewSurvey.Text = ""
        Me.btnNewSurvey.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Send from"
        '
        'dtFromDate
        '
        Me.dtFromDate.Location = New System.Drawing.Point(27, 112)
        Me.dtFromDate.Name = "dtFromDate"
        Me.dtFromDate.Size = New System.Drawing.Size(200, 20)
        Me.dtFromDate.TabIndex = 3
        '
        'dtToDate
        '
        Me.dtToDate.Location = New System.Drawing.Point(24, 161)
        Me.dtToDate.Name = "dtToDate"
        Me.dtToDate.Size = New System.Drawing.Size(200, 20)
        Me.dtToDate.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Send at"
        '
        'scMain
        '
        Me.scMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scMain.Location = New System.Drawing.Point(0, 0)
        Me.scMain.Name = "scMain"
        Me.scMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scMain.Panel1
        '
        Me.scMain.Panel1.Controls.Add(Me.chkForceCompletion)
        Me.scMain.Panel1.Controls.Add(Me.chkShowPromptForFirstOrLast)
        Me.scMain.Panel1.Controls.Add(Me.Label8)
        Me.scMain.Panel1.Controls.Add(Me.cmbWhenToShowSurvey)
        Me.scMain.Panel1.Controls.Add(Me.chkShowAllQuestions)
        Me.scMain.Panel1.Controls.Add(Me.btnCopy)
        Me.scMain.Panel1.Controls.Add(Me.chkSendEmail)
        Me.scMain.Panel1.Controls.Add(Me.Label7)
        Me.scMain.Panel1.Controls.Add(Me.txtSurveyName)
        Me.scMain.Panel1.Controls.Add(Me.btnDeleteSurvey)
        Me.scMain.Panel1.Controls.Add(Me.Label3)
        Me.scMain.Panel1.Controls.Add(Me.dtToDate)
        Me.scMain.Panel1.Controls.Add(Me.cmbSurveyName)
        Me.scMain.Panel1.Controls.Add(Me.Label2)
        Me.scMain.Panel1.Controls.Add(Me.btnNewSurvey)
        Me.scMain.Panel1.Controls.Add(Me.dtFromDate)
        Me.scMain.Panel1.Controls.Add(Me.Label1)
        '
        'scMain.Panel2
        '
        Me.scMain.Panel2.Controls.Add(Me.tcMain)
        Me.scMain.Size = New System.Drawing.Size(819, 541)
        Me.scMain.SplitterDistance = 215
        Me.scMain.TabIndex = 6
        '
        'chkShowPromptForFirstOrLast
        '
        Me.chkShowPromptForFirstOrLast.Checked = True
        Me.chkShowPromptForFirstOrLast.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowPromptForFirstOrLast.Location = New System.Drawing.Point(257, 143)
        Me.chkShowPromptForFirstOrLast.Name = "chkShowPromptForFirstOrLast"
        Me.chkShowPromptForFirstOrLast.Size = New System.Drawing.Size(220, 24)
        Me.chkShowPromptForFirstOrLast.TabIndex = 15
        Me.chkShowPromptForFirstOrLast.Text = "Show Prompt For First or Last Pay Period"
        Me.chkShowPromptForFirstOrLast.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(257, 94)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(109, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = ""
        '
        'cmbWhenToShowSurvey
        '
        Me.cmbWhenToShowSurvey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWhenToShowSurvey.FormattingEnabled = True
        Me.cmbWhenToShowSurvey.Items.AddRange(New Object() {"", "", "", "", "", ""})
        Me.cmbWhenToShowSurvey.Location = New System.Drawing.Point(257, 113)
        Me.cmbWhenToShowSurvey.Name = "cmbWhenToShowSurvey"
        Me.cmbWhenToShowSurvey.Size = New System.Drawing.Size(194, 21)
        Me.cmbWhenToShowSurvey.TabIndex = 13
        '
        'chkShowAllQuestions
        '
        Me.chkShowAllQuestions.AutoSize = True
        Me.chkShowAllQuestions.Location = New System.Drawing.Point(257, 192)
        Me.chkShowAllQuestions.Name = "chkShowAllQuestions"
        Me.chkShowAllQuestions.Size = New System.Drawing.Size(185, 17)
        Me.chkShowAllQuestions.TabIndex = 12
        Me.chkShowAllQuestions.Text = "Show All Survey Questions"
        Me.chkShowAllQuestions.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(228, 60)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(75, 23)
        Me.btnCopy.TabIndex = 11
        Me.btnCopy.Text = "Copy"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(346, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Department Filter Set"
        '
        'txtSurveyName
        '
        Me.txtSurveyName.Location = New System.Drawing.Point(349, 33)
        Me.txtSurveyName.Name = "txtSurveyName"
        Me.txtSurveyName.Size = New System.Drawing.Size(430, 20)
        Me.txtSurveyName.TabIndex = 8
        '
        'btnDeleteSurvey
        '
        Me.btnDeleteSurvey.Location = New System.Drawing.Point(118, 60)
        Me.btnDeleteSurvey.Name = "btnDeleteSurvey"
        Me.btnDeleteSurvey.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteSurvey.TabIndex = 7
        Me.btnDeleteSurvey.Text = ""
        Me.btnDeleteSurvey.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(278, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "When using multiple survey, this contains the parent survey name"
        '
        'tcMain
        '
        Me.tcMain.Controls.Add(Me.tpQuestions)
        Me.tcMain.Controls.Add(Me.tpDeptFilter)
        Me.tcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMain.Location = New System.Drawing.Point(0, 0)
        Me.tcMain.Name = "tcMain"
        Me.tcMain.SelectedIndex = 0
        Me.tcMain.Size = New System.Drawing.Size(819, 322)
        Me.tcMain.TabIndex = 0
        '
        'tpQuestions
        '
        Me.tpQuestions.Controls.Add(Me.scQuestions)
        Me.tpQuestions.Location = New System.Drawing.Point(4, 22)
        Me.tpQuestions.Name = "tpQuestions"
        Me.tpQuestions.Padding = New System.Windows.Forms.Padding(3)
        Me.tpQuestions.Size = New System.Drawing.Size(811, 296)
        Me.tpQuestions.TabIndex = 0
        Me.tpQuestions.Text = ""
        Me.tpQuestions.UseVisualStyleBackColor = True
        '
        'scQuestions
        '
        Me.scQuestions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scQuestions.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scQuestions.Location = New System.Drawing.Point(3, 3)
        Me.scQuestions.Name = "scQuestions"
        '
        'scQuestions.Panel1
        '
        Me.scQuestions.Panel1.Controls.Add(Me.grdQuestions)
        Me.scQuestions.Panel1.Controls.Add(Me.pnlQB)
        '
        'scQuestions.Panel2
        '
        Me.scQuestions.Panel2.Controls.Add(Me.fpquestion)
        Me.scQuestions.Panel2.Controls.Add(Me.pnlqButtons)
        Me.scQuestions.Size = New System.Drawing.Size(805, 290)
        Me.scQuestions.SplitterDistance = 276
        Me.scQuestions.TabIndex = 0
        '
        'grdQuestions
        '
        Me.grdQuestions.AllowEditing = False
        Me.grdQuestions.ColumnInfo = ""
        Me.grdQuestions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdQuestions.Location = New System.Drawing.Point(0, 40)
        Me.grdQuestions.Name = "grdQuestions"
        Me.grdQuestions.Rows.DefaultSize = 19
        Me.grdQuestions.Size = New System.Drawing.Size(276, 250)
        Me.grdQuestions.TabIndex = 2
        Me.grdQuestions.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlQB
        '
        Me.pnlQB.Controls.Add(Me.btnNewQuestion)
        Me.pnlQB.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlQB.Location = New System.Drawing.Point(0, 0)
        Me.pnlQB.Name = "pnlQB"
        Me.pnlQB.Size = New System.Drawing.Size(276, 40)
        Me.pnlQB.TabIndex = 1
        '
        'btnNewQuestion
        '
        Me.btnNewQuestion.Location = New System.Drawing.Point(6, 8)
        Me.btnNewQuestion.Name = "btnNewQuestion"
        Me.btnNewQuestion.Size = New System.Drawing.Size(75, 23)
        Me.btnNewQuestion.TabIndex = 0
        Me.btnNewQuestion.Text = "New Question"
        Me.btnNewQuestion.UseVisualStyleBackColor = True
        '
        'fpquestion
        '
        Me.fpquestion.AutoScroll = True
        Me.fpquestion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpquestion.Location = New System.Drawing.Point(0, 0)
        Me.fpquestion.Name = "fpquestion"
        Me.fpquestion.Size = New System.Drawing.Size(525, 259)
        Me.fpquestion.TabIndex = 10
        '
        'pnlqButtons
        '
        Me.pnlqButtons.Controls.Add(Me.btnClearQuestions)
        Me.pnlqButtons.Controls.Add(Me.btnAddUpdateQuestion)
        Me.pnlqButtons.Controls.Add(Me.btnRemoveQ)
        Me.pnlqButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlqButtons.Location = New System.Drawing.Point(0, 259)
        Me.pnlqButtons.Name = "pnlqButtons"
        Me.pnlqButtons.Size = New System.Drawing.Size(525, 31)
        Me.pnlqButtons.TabIndex = 9
        '
        'btnClearQuestions
        '
        Me.btnClearQuestions.Location = New System.Drawing.Point(3, 4)
        Me.btnClearQuestions.Name = "btnClearQuestions"
        Me.btnClearQuestions.Size = New System.Drawing.Size(75, 23)
        Me.btnClearQuestions.TabIndex = 8
        Me.btnClearQuestions.Text = "Clear"
        Me.btnClearQuestions.UseVisualStyleBackColor = True
        '
        'btnAddUpdateQuestion
        '
        Me.btnAddUpdateQuestion.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnAddUpdateQuestion.Location = New System.Drawing.Point(359, 4)
        Me.btnAddUpdateQuestion.Name = "btnAddUpdateQuestion"
        Me.btnAddUpdateQuestion.Size = New System.Drawing.Size(163, 23)
        Me.btnAddUpdateQuestion.TabIndex = 7
        Me.btnAddUpdateQuestion.Text = "Add Question"
        Me.btnAddUpdateQuestion.UseVisualStyleBackColor = True
        '
        'btnRemoveQ
        '
        Me.btnRemoveQ.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnRemoveQ.Location = New System.Drawing.Point(216, 5)
        Me.btnRemoveQ.Name = "btnRemoveQ"
        Me.btnRemoveQ.Size = New System.Drawing.Size(124, 23)
        Me.btnRemoveQ.TabIndex = 1
        Me.btnRemoveQ.Text = "Remove Question"
        Me.btnRemoveQ.UseVisualStyleBackColor = True
        '
        'tpDeptFilter
        '
        Me.tpDeptFilter.Controls.Add(Me.uctChkUseDeptFilter)
        Me.tpDeptFilter.Location = New System.Drawing.Point(4, 22)
        Me.tpDeptFilter.Name = "tpDeptFilter"
        Me.tpDeptFilter.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDeptFilter.Size = New System.Drawing.Size(811, 296)
        Me.tpDeptFilter.TabIndex = 1
        Me.tpDeptFilter.Text = ""
        Me.tpDeptFilter.UseVisualStyleBackColor = True
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnPrint)
        Me.pnlButtons.Controls.Add(Me.btnPreview)
        Me.pnlButtons.Controls.Add(Me.btnClose)
        Me.pnlButtons.Controls.Add(Me.btnDone)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 541)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(819, 41)
        Me.pnlButtons.TabIndex = 7
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnPrint.Location = New System.Drawing.Point(394, 9)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 3
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnPreview.Location = New System.Drawing.Point(504, 9)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(75, 23)
        Me.btnPreview.TabIndex = 2
        Me.btnPreview.Text = "Preview"
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnClose.Location = New System.Drawing.Point(634, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDone
        '
        Me.btnDone.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnDone.Location = New System.Drawing.Point(735, 9)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.btnDone.TabIndex = 0
        Me.btnDone.Text = ""
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'chkForceCompletion
        '
        Me.chkForceCompletion.Location = New System.Drawing.Point(257, 165)
        Me.chkForceCompletion.Name = "chkForceCompletion"
        Me.chkForceCompletion.Size = New System.Drawing.Size(220, 24)
        Me.chkForceCompletion.TabIndex = 16
        Me.chkForceCompletion.Text = "Force Completion for Required Fields"
        Me.chkForceCompletion.UseVisualStyleBackColor = True
        '
        'chkSendEmail
        '
        Me.chkSendEmail.Controls.Add(Me.txtSendTo)
        Me.chkSendEmail.Controls.Add(Me.Label6)
        Me.chkSendEmail.Controls.Add(Me.Label5)
        Me.chkSendEmail.Controls.Add(Me.dtSendafter)
        Me.chkSendEmail.Controls.Add(Me.Label4)
        Me.chkSendEmail.HideContainer = False
        Me.chkSendEmail.Location = New System.Drawing.Point(483, 75)
        Me.chkSendEmail.Name = "chkSendEmail"
        Me.chkSendEmail.Size = New System.Drawing.Size(324, 87)
        Me.chkSendEmail.TabIndex = 10
        Me.chkSendEmail.Text = ""
        '
        'txtSendTo
        '
        Me.txtSendTo.Location = New System.Drawing.Point(43, 49)
        Me.txtSendTo.Name = "txtSendTo"
        Me.txtSendTo.Size = New System.Drawing.Size(251, 20)
        Me.txtSendTo.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(13, 52)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(23, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Date used is the begin date of the"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(245, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = ""
        '
        'dtSendafter
        '
        Me.dtSendafter.CustomFormat = ""
        Me.dtSendafter.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtSendafter.Location = New System.Drawing.Point(167, 24)
        Me.dtSendafter.Name = "dtSendafter"
        Me.dtSendafter.ShowUpDown = True
        Me.dtSendafter.Size = New System.Drawing.Size(72, 20)
        Me.dtSendafter.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(154, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Additional email addresses to send to"
        '
        'uctChkUseDeptFilter
        '
        Me.uctChkUseDeptFilter.Controls.Add(Me.lvDeptFilter)
        Me.uctChkUseDeptFilter.HideContainer = False
        Me.uctChkUseDeptFilter.Location = New System.Drawing.Point(20, 15)
        Me.uctChkUseDeptFilter.Name = "uctChkUseDeptFilter"
        Me.uctChkUseDeptFilter.Size = New System.Drawing.Size(774, 334)
        Me.uctChkUseDeptFilter.TabIndex = 1
        Me.uctChkUseDeptFilter.Text = ""
        '
        'lvDeptFilter
        '
        Me.lvDeptFilter.CheckBoxes = True
        Me.lvDeptFilter.HideSelection = False
        Me.lvDeptFilter.Location = New System.Drawing.Point(10, 23)
        Me.lvDeptFilter.Name = "lvDeptFilter"
        Me.lvDeptFilter.Size = New System.Drawing.Size(745, 292)
        Me.lvDeptFilter.TabIndex = 0
        Me.lvDeptFilter.UseCompatibleStateImageBehavior = False
        Me.lvDeptFilter.View = System.Windows.Forms.View.List
        '
        'frmSurveySettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(819, 582)
        Me.Controls.Add(Me.scMain)
        Me.Controls.Add(Me.pnlButtons)
        Me.Name = "frmSurveySettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Survey Settings"
        Me.scMain.Panel1.ResumeLayout(False)
        Me.scMain.Panel1.PerformLayout()
        Me.scMain.Panel2.ResumeLayout(False)
        CType(Me.scMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scMain.ResumeLayout(False)
        Me.tcMain.ResumeLayout(False)
        Me.tpQuestions.ResumeLayout(False)
        Me.scQuestions.Panel1.ResumeLayout(False)
        Me.scQuestions.Panel2.ResumeLayout(False)
        CType(Me.scQuestions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scQuestions.ResumeLayout(False)
        CType(Me.grdQuestions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlQB.ResumeLayout(False)
        Me.pnlqButtons.ResumeLayout(False)
        Me.tpDeptFilter.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.chkSendEmail.ResumeLayout(False)
        Me.chkSendEmail.PerformLayout()
        Me.uctChkUseDeptFilter.ResumeLayout(False)
        Me.uctChkUseDeptFilter.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
