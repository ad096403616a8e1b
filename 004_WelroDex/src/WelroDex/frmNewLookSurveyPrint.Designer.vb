Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSurveyPrint
    Inherits WelroDex.frmSurveyPrint

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSurveyPrint))
        Me.nlPnlTop = New System.Windows.Forms.Panel()
        Me.nlbtnRefresh = New WelroDex.NewButton()
        Me.nlDtToDate = New WelroDex.NewDateTimePicker()
        Me.nlDTFromDate = New WelroDex.NewDateTimePicker()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.nlcmbsurveys = New WelroDex.NewCombo()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nlpnlGrid = New System.Windows.Forms.Panel()
        Me.nlgrdAnswers = New WelroDex.NewFlexGrid()
        Me.nlPnlButtons = New System.Windows.Forms.Panel()
        Me.nlbtnEmailResponses = New WelroDex.NewButton()
        Me.nlbtnExport = New WelroDex.NewButton()
        Me.nlbtnPrint = New WelroDex.NewButton()
        Me.nlBtnClose = New WelroDex.NewButton()
        Me.nlchkGroupBySname = New WelroDex.NewCheckBox()
        Me.pnltop.SuspendLayout()
        Me.pnlbuttons.SuspendLayout()
        CType(Me.grdAnswers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlPnlTop.SuspendLayout()
        Me.nlpnlGrid.SuspendLayout()
        CType(Me.nlgrdAnswers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlPnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnltop
        '
        Me.pnltop.Dock = System.Windows.Forms.DockStyle.None
        Me.pnltop.Location = New System.Drawing.Point(820, 236)
        Me.pnltop.Visible = False
        '
        'pnlbuttons
        '
        Me.pnlbuttons.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlbuttons.Location = New System.Drawing.Point(905, 395)
        Me.pnlbuttons.Size = New System.Drawing.Size(323, 49)
        Me.pnlbuttons.Visible = False
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(54, 14)
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(145, 14)
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(236, 14)
        '
        'grdAnswers
        '
        Me.grdAnswers.Dock = System.Windows.Forms.DockStyle.None
        Me.grdAnswers.Location = New System.Drawing.Point(676, 248)
        Me.grdAnswers.Rows.DefaultSize = 19
        Me.grdAnswers.Size = New System.Drawing.Size(92, 117)
        '
        'nlPnlTop
        '
        Me.nlPnlTop.Controls.Add(Me.nlchkGroupBySname)
        Me.nlPnlTop.Controls.Add(Me.nlbtnRefresh)
        Me.nlPnlTop.Controls.Add(Me.nlDtToDate)
        Me.nlPnlTop.Controls.Add(Me.nlDTFromDate)
        Me.nlPnlTop.Controls.Add(Me.NewLabel3)
        Me.nlPnlTop.Controls.Add(Me.NewLabel2)
        Me.nlPnlTop.Controls.Add(Me.nlcmbsurveys)
        Me.nlPnlTop.Controls.Add(Me.NewLabel1)
        Me.nlPnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlPnlTop.Location = New System.Drawing.Point(3, 99)
        Me.nlPnlTop.Name = "nlPnlTop"
        Me.nlPnlTop.Size = New System.Drawing.Size(1018, 114)
        Me.nlPnlTop.TabIndex = 13
        '
        'nlbtnRefresh
        '
        Me.nlbtnRefresh.FlatAppearance.BorderSize = 0
        Me.nlbtnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnRefresh.Highlight = False
        Me.nlbtnRefresh.InvertBorder = False
        Me.nlbtnRefresh.Location = New System.Drawing.Point(11, 63)
        Me.nlbtnRefresh.Name = "nlbtnRefresh"
        Me.nlbtnRefresh.OverrideButtonColours = False
        Me.nlbtnRefresh.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnRefresh.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnRefresh.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnRefresh.TabIndex = 6
        Me.nlbtnRefresh.Text = "Refresh"
        Me.nlbtnRefresh.UseVisualStyleBackColor = False
        Me.nlbtnRefresh.VeryRound = False
        '
        'nlDtToDate
        '
        Me.nlDtToDate.AllowBlank = False
        Me.nlDtToDate.AutoSize = True
        Me.nlDtToDate.FirstDayOfWeek = 7
        Me.nlDtToDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlDtToDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.nlDtToDate.Location = New System.Drawing.Point(559, 25)
        Me.nlDtToDate.MaximumSize = New System.Drawing.Size(145, 33)
        Me.nlDtToDate.MinimumSize = New System.Drawing.Size(145, 33)
        Me.nlDtToDate.Name = "nlDtToDate"
        Me.nlDtToDate.Size = New System.Drawing.Size(145, 33)
        Me.nlDtToDate.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.nlDtToDate.TabIndex = 5
        Me.nlDtToDate.TabStop = False
        '
        'nlDTFromDate
        '
        Me.nlDTFromDate.AllowBlank = False
        Me.nlDTFromDate.AutoSize = True
        Me.nlDTFromDate.FirstDayOfWeek = 7
        Me.nlDTFromDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlDTFromDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.nlDTFromDate.Location = New System.Drawing.Point(392, 26)
        Me.nlDTFromDate.MaximumSize = New System.Drawing.Size(145, 33)
        Me.nlDTFromDate.MinimumSize = New System.Drawing.Size(145, 33)
        Me.nlDTFromDate.Name = "nlDTFromDate"
        Me.nlDTFromDate.Size = New System.Drawing.Size(145, 33)
        Me.nlDTFromDate.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.nlDTFromDate.TabIndex = 4
        Me.nlDTFromDate.TabStop = False
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(556, 4)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(61, 18)
        Me.NewLabel3.TabIndex = 3
        Me.NewLabel3.Text = "To Date"
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(389, 4)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(82, 18)
        Me.NewLabel2.TabIndex = 2
        Me.NewLabel2.Text = "From Date"
        '
        'nlcmbsurveys
        '
        Me.nlcmbsurveys.CheckBoxes = False
        Me.nlcmbsurveys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcmbsurveys.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcmbsurveys.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcmbsurveys.ForceRounded = False
        Me.nlcmbsurveys.FormattingEnabled = True
        Me.nlcmbsurveys.Highlight = False
        Me.nlcmbsurveys.InvertBorder = False
        Me.nlcmbsurveys.Location = New System.Drawing.Point(11, 26)
        Me.nlcmbsurveys.Name = "nlcmbsurveys"
        Me.nlcmbsurveys.Size = New System.Drawing.Size(349, 30)
        Me.nlcmbsurveys.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcmbsurveys.TabIndex = 1
        Me.nlcmbsurveys.TextDisplayPrefix = ""
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(8, 4)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(171, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = "Select Surveys to print"
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = False
        Me.NewTitleBar1.Size = New System.Drawing.Size(1018, 96)
        Me.NewTitleBar1.TabIndex = 14
        Me.NewTitleBar1.Text = "New Look Survey Summary"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlpnlGrid
        '
        Me.nlpnlGrid.Controls.Add(Me.nlgrdAnswers)
        Me.nlpnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpnlGrid.Location = New System.Drawing.Point(3, 213)
        Me.nlpnlGrid.Name = "nlpnlGrid"
        Me.nlpnlGrid.Size = New System.Drawing.Size(1018, 516)
        Me.nlpnlGrid.TabIndex = 15
        '
        'nlgrdAnswers
        '
        Me.nlgrdAnswers.BackColor = System.Drawing.Color.White
        Me.nlgrdAnswers.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.nlgrdAnswers.ColumnInfo = ""
        Me.nlgrdAnswers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlgrdAnswers.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlgrdAnswers.Location = New System.Drawing.Point(0, 0)
        Me.nlgrdAnswers.Name = "nlgrdAnswers"
        Me.nlgrdAnswers.Rows.DefaultSize = 22
        Me.nlgrdAnswers.Rows.MinSize = 35
        Me.nlgrdAnswers.Size = New System.Drawing.Size(1018, 516)
        Me.nlgrdAnswers.StyleInfo = resources.GetString("nlgrdAnswers.StyleInfo")
        Me.nlgrdAnswers.TabIndex = 0
        Me.nlgrdAnswers.Tree.LineColor = System.Drawing.Color.Empty
        Me.nlgrdAnswers.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'nlPnlButtons
        '
        Me.nlPnlButtons.Controls.Add(Me.nlbtnEmailResponses)
        Me.nlPnlButtons.Controls.Add(Me.nlbtnExport)
        Me.nlPnlButtons.Controls.Add(Me.nlbtnPrint)
        Me.nlPnlButtons.Controls.Add(Me.nlBtnClose)
        Me.nlPnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.nlPnlButtons.Location = New System.Drawing.Point(3, 729)
        Me.nlPnlButtons.Name = "nlPnlButtons"
        Me.nlPnlButtons.Size = New System.Drawing.Size(1018, 36)
        Me.nlPnlButtons.TabIndex = 16
        '
        'nlbtnEmailResponses
        '
        Me.nlbtnEmailResponses.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnEmailResponses.FlatAppearance.BorderSize = 0
        Me.nlbtnEmailResponses.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnEmailResponses.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnEmailResponses.Highlight = False
        Me.nlbtnEmailResponses.InvertBorder = False
        Me.nlbtnEmailResponses.Location = New System.Drawing.Point(452, 2)
        Me.nlbtnEmailResponses.Name = "nlbtnEmailResponses"
        Me.nlbtnEmailResponses.OverrideButtonColours = False
        Me.nlbtnEmailResponses.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnEmailResponses.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnEmailResponses.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnEmailResponses.TabIndex = 3
        Me.nlbtnEmailResponses.Text = "Email"
        Me.nlbtnEmailResponses.UseVisualStyleBackColor = False
        Me.nlbtnEmailResponses.VeryRound = False
        '
        'nlbtnExport
        '
        Me.nlbtnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnExport.FlatAppearance.BorderSize = 0
        Me.nlbtnExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnExport.Highlight = False
        Me.nlbtnExport.InvertBorder = False
        Me.nlbtnExport.Location = New System.Drawing.Point(633, 0)
        Me.nlbtnExport.Name = "nlbtnExport"
        Me.nlbtnExport.OverrideButtonColours = False
        Me.nlbtnExport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnExport.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnExport.Style = WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nlbtnExport.TabIndex = 2
        Me.nlbtnExport.Text = "Export"
        Me.nlbtnExport.UseVisualStyleBackColor = False
        Me.nlbtnExport.VeryRound = False
        '
        'nlbtnPrint
        '
        Me.nlbtnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnPrint.FlatAppearance.BorderSize = 0
        Me.nlbtnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPrint.Highlight = False
        Me.nlbtnPrint.InvertBorder = False
        Me.nlbtnPrint.Location = New System.Drawing.Point(768, 0)
        Me.nlbtnPrint.Name = "nlbtnPrint"
        Me.nlbtnPrint.OverrideButtonColours = False
        Me.nlbtnPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnPrint.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnPrint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nlbtnPrint.TabIndex = 1
        Me.nlbtnPrint.Text = "Print"
        Me.nlbtnPrint.UseVisualStyleBackColor = False
        Me.nlbtnPrint.VeryRound = False
        '
        'nlBtnClose
        '
        Me.nlBtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlBtnClose.FlatAppearance.BorderSize = 0
        Me.nlBtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlBtnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlBtnClose.Highlight = False
        Me.nlBtnClose.InvertBorder = False
        Me.nlBtnClose.Location = New System.Drawing.Point(903, 0)
        Me.nlBtnClose.Name = "nlBtnClose"
        Me.nlBtnClose.OverrideButtonColours = False
        Me.nlBtnClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlBtnClose.Size = New System.Drawing.Size(115, 33)
        Me.nlBtnClose.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlBtnClose.TabIndex = 0
        Me.nlBtnClose.Text = "Close"
        Me.nlBtnClose.UseVisualStyleBackColor = False
        Me.nlBtnClose.VeryRound = False
        '
        'nlchkGroupBySname
        '
        Me.nlchkGroupBySname.AutoSize = True
        Me.nlchkGroupBySname.BackColor = System.Drawing.Color.Transparent
        Me.nlchkGroupBySname.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkGroupBySname.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkGroupBySname.Highlight = False
        Me.nlchkGroupBySname.Location = New System.Drawing.Point(392, 73)
        Me.nlchkGroupBySname.Name = "nlchkGroupBySname"
        Me.nlchkGroupBySname.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkGroupBySname.Size = New System.Drawing.Size(341, 33)
        Me.nlchkGroupBySname.TabIndex = 7
        Me.nlchkGroupBySname.Text = "Group Rows By Surname - Autosort"
        Me.nlchkGroupBySname.UseVisualStyleBackColor = False
        '
        'frmNewLookSurveyPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1024, 768)
        Me.Controls.Add(Me.nlpnlGrid)
        Me.Controls.Add(Me.nlPnlTop)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlPnlButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookSurveyPrint"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Controls.SetChildIndex(Me.nlPnlButtons, 0)
        Me.Controls.SetChildIndex(Me.pnltop, 0)
        Me.Controls.SetChildIndex(Me.pnlbuttons, 0)
        Me.Controls.SetChildIndex(Me.grdAnswers, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nlPnlTop, 0)
        Me.Controls.SetChildIndex(Me.nlpnlGrid, 0)
        Me.pnltop.ResumeLayout(False)
        Me.pnltop.PerformLayout()
        Me.pnlbuttons.ResumeLayout(False)
        CType(Me.grdAnswers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlPnlTop.ResumeLayout(False)
        Me.nlPnlTop.PerformLayout()
        Me.nlpnlGrid.ResumeLayout(False)
        CType(Me.nlgrdAnswers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlPnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents nlPnlTop As System.Windows.Forms.Panel
    Public WithEvents nlbtnRefresh As WelroDex.NewButton
    Public WithEvents nlDtToDate As WelroDex.NewDateTimePicker
    Public WithEvents nlDTFromDate As WelroDex.NewDateTimePicker
    Public WithEvents NewLabel3 As WelroDex.NewLabel
    Public WithEvents NewLabel2 As WelroDex.NewLabel
    Public WithEvents nlcmbsurveys As WelroDex.NewCombo
    Public WithEvents NewLabel1 As WelroDex.NewLabel
    Public WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Public WithEvents nlpnlGrid As System.Windows.Forms.Panel
    Public WithEvents nlgrdAnswers As WelroDex.NewFlexGrid
    Public WithEvents nlPnlButtons As System.Windows.Forms.Panel
    Public WithEvents nlbtnExport As WelroDex.NewButton
    Public WithEvents nlbtnPrint As WelroDex.NewButton
    Public WithEvents nlBtnClose As WelroDex.NewButton
    Public WithEvents nlbtnEmailResponses As WelroDex.NewButton
    Friend WithEvents nlchkGroupBySname As WelroDex.NewCheckBox
End Class
End Namespace
