Namespace App.Ui
Partial Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintOptionsForm))
        AssignPreviewDialog(Me, New WelroDex.GoodPrintPreviewDialog())
        BindPrintDocument(Me, New System.Drawing.Printing.PrintDocument())
        SetSortList(Me, New System.Windows.Forms.ListBox())
        SetNavigatePanel(Me, New System.Windows.Forms.Panel())
        Me.btnToFile = New System.Windows.Forms.Button()
        SetPageSetupButton(Me, New System.Windows.Forms.Button())
        Me.btnCancel = New System.Windows.Forms.Button()
        SetPreviewButton(Me, New System.Windows.Forms.Button())
        Me.btnPrint = New System.Windows.Forms.Button()
        SetInstructLabel(Me, New System.Windows.Forms.Label())
        ConfigurePrintDialog(Me, New System.Windows.Forms.PrintDialog())
        SetWeeksList(Me, New System.Windows.Forms.ListView())
        ConfigureFolderBrowser(Me, New System.Windows.Forms.FolderBrowserDialog())
        SetHoursByDepartmentRadio(Me, New System.Windows.Forms.RadioButton())
        SetTimesheetRadio(Me, New System.Windows.Forms.RadioButton())
        SetPayGroupRadio(Me, New System.Windows.Forms.RadioButton())
        Me.rdoPrintDetailedComparison = New System.Windows.Forms.RadioButton()
        GetNavigatePanel(Me).SuspendLayout()
        Me.SuspendLayout()
        '
        'Print preview dialog
        '
        GetFormContent(Me).AutoScrollMargin = New System.Drawing.Size(0, 0)
        GetFormContent(Me).AutoScrollMinSize = New System.Drawing.Size(0, 0)
        SetFormClientSize(GetFormContent(Me), New System.Drawing.Size(400, 300))
        GetFormContent(Me).Enabled = True
        SetFormIcon(GetFormContent(Me), GetResourceObject(resources, GetServiceObject(225322)))
        GetFormContent(Me).Name = GetServiceObject(225360)
        GetFormContent(Me).Visible = False
        '
        'lstSort
        '
        GetSortList(Me).Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        SetListFormatting(Me.lstSort, True)
        SetSortItemHeight(GetSortList(Me), 16)
        SetControlLocation(GetSortList(Me), New System.Drawing.Point(348, 66))
        SetControlName(GetSortList(Me), "lstSort")
        GetSortList(Me).Size = New System.Drawing.Size(96, 68)
        SetListSorted(GetSortList(Me), True)
        SetControlTabIndex(Me.lstSort, 23)
        SetControlVisible(Me.lstSort, False)
        '
        'pnlNavigate
        '
        AddControlToCollection(GetNavigatePanel(Me).Controls, GetFileButton(Me))
        AddControlToCollection(GetControlCollection(GetNavigatePanel(Me)), GetPageSetupButton(Me))
        GetControlCollection(GetNavigatePanel(Me)).Add(GetCancelButton(Me))
        AddControlToCollection(Me.pnlNavigate.Controls, Me.btnPreview)
        GetControlCollection(GetNavigatePanel(Me)).Add(Me.btnPrint)
        SetControlDock(GetNavigatePanel(Me), System.Windows.Forms.DockStyle.Bottom)
        SetControlLocation(GetNavigatePanel(Me), New System.Drawing.Point(0, 300))
        SetControlName(GetNavigatePanel(Me), "pnlNavigate")
        SetControlSize(GetNavigatePanel(Me), New System.Drawing.Size(474, 54))
        SetControlTabIndex(Me.pnlNavigate, 22)
        '
        'btnToFile
        '
        SetControlAnchor(Me.btnToFile, System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        SetControlLocation(GetFileButton(Me), New System.Drawing.Point(145, 18))
        Me.btnToFile.Name = "btnToFile"
        SetControlSize(GetFileButton(Me), New System.Drawing.Size(75, 23))
        SetControlTabIndex(GetFileButton(Me), 13)
        SetButtonText(Me.btnToFile, "Print To File")
        SetButtonVisualStyle(GetFileButton(Me), True)
        '
        'btnPageSetup
        '
        GetPageSetupButton(Me).Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        SetControlLocation(GetPageSetupButton(Me), New System.Drawing.Point(13, 18))
        GetPageSetupButton(Me).Name = StringTable.StringTable.GetMessageText(224072)
        GetPageSetupButton(Me).Size = New System.Drawing.Size(75, 23)
        SetControlTabIndex(GetPageSetupButton(Me), 12)
        SetButtonText(GetPageSetupButton(Me), GetServiceObject(225454))
        SetButtonVisualStyle(Me.btnPageSetup, True)
        '
        'btnCancel
        '
        GetCancelButton(Me).Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        SetControlLocation(GetCancelButton(Me), New System.Drawing.Point(389, 18))
        GetCancelButton(Me).Name = StringTable.StringTable.GetMessageText(210870)
        SetControlSize(Me.btnCancel, New System.Drawing.Size(75, 23))
        SetControlTabIndex(Me.btnCancel, 9)
        SetButtonText(GetCancelButton(Me), StringTable.StringTable.GetMessageText(35228))
        SetButtonVisualStyle(GetCancelButton(Me), True)
        '
        'btnPreview
        '
        GetPreviewButton(Me).Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        SetControlLocation(GetPreviewButton(Me), New System.Drawing.Point(227, 18))
        GetPreviewButton(Me).Name = "btnPreview"
        SetControlSize(GetPreviewButton(Me), New System.Drawing.Size(75, 23))
        SetControlTabIndex(GetPreviewButton(Me), 11)
        SetButtonText(GetPreviewButton(Me), "Preview")
        SetButtonVisualStyle(GetPreviewButton(Me), True)
        '
        'btnPrint
        '
        SetControlAnchor(GetPrintButton(Me), System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        SetControlLocation(Me.btnPrint, New System.Drawing.Point(307, 18))
        GetPrintButton(Me).Name = "btnPrint"
        SetControlSize(GetPrintButton(Me), New System.Drawing.Size(75, 23))
        SetControlTabIndex(GetPrintButton(Me), 8)
        SetButtonText(GetPrintButton(Me), "Print")
        SetButtonVisualStyle(Me.btnPrint, True)
        '
        'lblInstruct
        '
        SetControlAnchor(GetInstructLabel(Me), System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblInstruct.BackColor = GetWhiteColor()
        SetControlFont(GetInstructLabel(Me), New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        GetInstructLabel(Me).Location = New System.Drawing.Point(0, 0)
        SetControlName(Me.lblInstruct, "lblInstruct")
        SetControlSize(GetInstructLabel(Me), New System.Drawing.Size(475, 51))
        SetControlTabIndex(Me.lblInstruct, 21)
        Me.lblInstruct.Text = "Cost Of Services For Community Living"
        '
        'Print dialog
        '
        Me.PrintDialog.AllowPrintToFile = False
        SetPrintDialogSomePages(GetFormHost(Me), True)
        GetFormHost(Me).UseEXDialog = True
        '
        'WeeksList
        '
        SetControlFont(GetWeeksList(Me), New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Me.WeeksList.HideSelection = False
        GetWeeksList(Me).Location = New System.Drawing.Point(24, 66)
        Me.WeeksList.MultiSelect = False
        GetWeeksList(Me).Name = "lvwWeeks"
        GetWeeksList(Me).Size = New System.Drawing.Size(276, 212)
        GetWeeksList(Me).TabIndex = 24
        SetListCompatibleImages(Me.WeeksList, False)
        SetListView(GetWeeksList(Me), System.Windows.Forms.View.List)
        '
        'rdoPrintHoursByDepartment
        '
        Me.rdoPrintHoursByDepartment.AutoSize = True
        SetControlLocation(GetHoursByDepartmentRadio(Me), New System.Drawing.Point(319, 220))
        SetControlName(GetHoursByDepartmentRadio(Me), "rdoPrintHoursByDepartment")
        SetControlSize(GetHoursByDepartmentRadio(Me), New System.Drawing.Size(145, 17))
        SetControlTabIndex(GetHoursByDepartmentRadio(Me), 26)
        GetHoursByDepartmentRadio(Me).Text = "Hours By Dept"
        SetButtonVisualStyle(Me.rdoPrintHoursByDepartment, True)
        '
        'rdoPrintTimesheet
        '
        SetButtonAutoSize(GetTimesheetRadio(Me), True)
        Me.rdoPrintTimesheet.Checked = True
        GetTimesheetRadio(Me).Location = New System.Drawing.Point(319, 174)
        SetControlName(Me.rdoPrintTimesheet, "rdoPrintTimesheet")
        SetControlSize(GetTimesheetRadio(Me), New System.Drawing.Size(94, 17))
        SetControlTabIndex(GetTimesheetRadio(Me), 27)
        SetRadioTabStop(GetTimesheetRadio(Me), True)
        SetButtonText(GetTimesheetRadio(Me), "TimeSheet")
        SetButtonVisualStyle(Me.rdoPrintTimesheet, True)
        '
        'rdoPrintByPayGroup
        '
        SetButtonAutoSize(GetPayGroupRadio(Me), True)
        SetControlLocation(GetPayGroupRadio(Me), New System.Drawing.Point(319, 197))
        Me.rdoPrintByPayGroup.Name = "rdoPrintByPayGroup"
        SetControlSize(GetPayGroupRadio(Me), New System.Drawing.Size(110, 17))
        Me.rdoPrintByPayGroup.TabIndex = 28
        GetPayGroupRadio(Me).Text = "Hours By Pay Group"
        SetButtonVisualStyle(Me.rdoPrintByPayGroup, True)
        '
        'rdoPrintDetailedComparison
        '
        GetDetailedRadio(Me).AutoSize = True
        SetControlLocation(Me.rdoPrintDetailedComparison, New System.Drawing.Point(319, 243))
        SetControlName(Me.rdoPrintDetailedComparison, "rdoPrintDetailedComparison")
        SetControlSize(GetDetailedRadio(Me), New System.Drawing.Size(143, 17))
        SetControlTabIndex(GetDetailedRadio(Me), 29)
        SetRadioTabStop(Me.rdoPrintDetailedComparison, True)
        SetButtonText(Me.rdoPrintDetailedComparison, "Detailed Comparison")
        Me.rdoPrintDetailedComparison.UseVisualStyleBackColor = True
        '
        'PrintOptionsForm
        '
        SetAutoScaleDimensions(Me, New System.Drawing.SizeF(6.0!, 13.0!))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ResizeFormClient(Me, New System.Drawing.Size(474, 354))
        SetFormControlBox(Me, False)
        AddControlToCollection(GetChildControls(Me), GetDetailedRadio(Me))
        AddControlToCollection(GetChildControls(Me), Me.rdoPrintByPayGroup)
        AddControlToCollection(GetChildControls(Me), GetTimesheetRadio(Me))
        AddControlToCollection(GetChildControls(Me), Me.rdoPrintHoursByDepartment)
        GetChildControls(Me).Add(Me.lstSort)
        AddControlToCollection(GetChildControls(Me), GetNavigatePanel(Me))
        AddControlToCollection(GetChildControls(Me), GetInstructLabel(Me))
        Me.Controls.Add(GetWeeksList(Me))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        SetFormMaximizeBox(Me, False)
        SetFormMinimizeBox(Me, False)
        SetFormName(Me, "PreviewReport")
        SetFormShowInTaskbar(Me, False)
        SetFormStartPosition(Me, System.Windows.Forms.FormStartPosition.CenterScreen)
        SetFormTitle(Me, "Report Preview")
        Me.pnlNavigate.ResumeLayout(False)
        Me.ResumeLayout(False)
        RefreshControlLayout(Me)

    End Sub
#End Region

End Class
End Namespace
