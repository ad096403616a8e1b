Namespace RosterForms3
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewLookStaffForm
    Inherits StaffRoster.StaffListForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewLookStaffForm))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.lvwNewLookStaff = New WelroDex.NewListView()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.nbtExportForPayroll = New WelroDex.NewButton()
        Me.nlbtnSearch = New WelroDex.NewButton()
        Me.btnNewLookCreate = New WelroDex.NewButton()
        Me.btnNewLookEdit = New WelroDex.NewButton()
        Me.btnNewLookExport = New WelroDex.NewButton()
        Me.lblStaffCount = New System.Windows.Forms.Label()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.pnlBelowTop = New System.Windows.Forms.Panel()
        Me.nbtOnboard = New WelroDex.NewButton()
        Me.nlcbOnboard = New WelroDex.NewCombo()
        Me.nlbtnShowCrossStoreDetails = New WelroDex.NewButton()
        Me.nchkHideRate = New WelroDex.NewCheckBox()
        Me.btnNewLookPrint = New System.Windows.Forms.Button()
        Me.chkTerminated = New WelroDex.NewCheckBox()
        Me.pnlOnboard.SuspendLayout()
        Me.pnlStaff.SuspendLayout()
        Me.pnlStaffMain.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlBelowTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(100, 100)
        Me.btnClose.Size = New System.Drawing.Size(10, 10)
        Me.btnClose.Visible = False
        '
        'btnSetSelected
        '
        Me.btnSetSelected.Location = New System.Drawing.Point(100, 100)
        Me.btnSetSelected.Size = New System.Drawing.Size(10, 10)
        Me.btnSetSelected.Visible = False
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(100, 100)
        Me.btnEdit.Size = New System.Drawing.Size(10, 10)
        Me.btnEdit.Visible = False
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(100, 100)
        Me.btnCreate.Size = New System.Drawing.Size(10, 10)
        Me.btnCreate.Visible = False
        '
        'lvwStaff
        '
        Me.lvwStaff.Location = New System.Drawing.Point(100, 100)
        Me.lvwStaff.Size = New System.Drawing.Size(10, 10)
        Me.lvwStaff.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(100, 100)
        Me.btnPrint.Size = New System.Drawing.Size(10, 10)
        Me.btnPrint.Visible = False
        '
        'btnPrintByDept
        '
        Me.btnPrintByDept.Location = New System.Drawing.Point(100, 100)
        Me.btnPrintByDept.Size = New System.Drawing.Size(10, 10)
        Me.btnPrintByDept.Visible = False
        '
        'chkShowTerm
        '
        Me.chkShowTerm.Location = New System.Drawing.Point(100, 100)
        Me.chkShowTerm.Size = New System.Drawing.Size(114, 17)
        Me.chkShowTerm.Visible = False
        '
        'lblStore
        '
        Me.lblStore.Location = New System.Drawing.Point(100, 100)
        Me.lblStore.Size = New System.Drawing.Size(68, 13)
        '
        'cboStore
        '
        Me.cboStore.Location = New System.Drawing.Point(100, 100)
        Me.cboStore.MaximumSize = New System.Drawing.Size(0, 0)
        Me.cboStore.MinimumSize = New System.Drawing.Size(0, 0)
        Me.cboStore.Size = New System.Drawing.Size(10, 10)
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(100, 100)
        Me.btnExport.Size = New System.Drawing.Size(10, 10)
        Me.btnExport.Visible = False
        '
        'pnlOnboard
        '
        Me.pnlOnboard.Size = New System.Drawing.Size(1149, 10)
        '
        'lblFilterOnboardingStaff
        '
        Me.lblFilterOnboardingStaff.Location = New System.Drawing.Point(100, 100)
        Me.lblFilterOnboardingStaff.Size = New System.Drawing.Size(124, 13)
        '
        'pnlStaff
        '
        Me.pnlStaff.Location = New System.Drawing.Point(0, 10)
        Me.pnlStaff.Size = New System.Drawing.Size(1149, 584)
        Me.pnlStaff.Visible = False
        '
        'pnlStaffMain
        '
        Me.pnlStaffMain.Size = New System.Drawing.Size(1149, 594)
        Me.pnlStaffMain.Visible = False
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.Controls.Add(Me.lvwNewLookStaff)
        Me.pnlMain.Controls.Add(Me.pnlTop)
        Me.pnlMain.Location = New System.Drawing.Point(16, 16)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(1, 1, 1, 3)
        Me.pnlMain.Size = New System.Drawing.Size(1117, 562)
        Me.pnlMain.TabIndex = 25
        '
        'lvwNewLookStaff
        '
        Me.lvwNewLookStaff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwNewLookStaff.AutoSizeColumns = True
        Me.lvwNewLookStaff.BackColor = System.Drawing.Color.White
        Me.lvwNewLookStaff.BackgroundImage = CType(resources.GetObject("lvwNewLookStaff.BackgroundImage"), System.Drawing.Image)
        Me.lvwNewLookStaff.BackgroundImageTiled = True
        Me.lvwNewLookStaff.BorderColor = Nothing
        Me.lvwNewLookStaff.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvwNewLookStaff.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lvwNewLookStaff.FontPaddingPoints = 8.0!
        Me.lvwNewLookStaff.ForceLeftAlign = False
        Me.lvwNewLookStaff.FullRowSelect = True
        Me.lvwNewLookStaff.HideHeaders = False
        Me.lvwNewLookStaff.HideSelection = False
        Me.lvwNewLookStaff.Location = New System.Drawing.Point(1, 126)
        Me.lvwNewLookStaff.MultiSelect = False
        Me.lvwNewLookStaff.Name = "lvwNewLookStaff"
        Me.lvwNewLookStaff.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.lvwNewLookStaff.Size = New System.Drawing.Size(1115, 433)
        Me.lvwNewLookStaff.TabIndex = 0
        Me.lvwNewLookStaff.TopBorderColor = Nothing
        Me.lvwNewLookStaff.UseCompatibleStateImageBehavior = False
        Me.lvwNewLookStaff.UseLast2CharsOfSubItemAsImageIndex = False
        Me.lvwNewLookStaff.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.nbtExportForPayroll)
        Me.pnlTop.Controls.Add(Me.nlbtnSearch)
        Me.pnlTop.Controls.Add(Me.btnNewLookCreate)
        Me.pnlTop.Controls.Add(Me.btnNewLookEdit)
        Me.pnlTop.Controls.Add(Me.btnNewLookExport)
        Me.pnlTop.Controls.Add(Me.lblStaffCount)
        Me.pnlTop.Controls.Add(Me.NewLabel1)
        Me.pnlTop.Controls.Add(Me.pnlBelowTop)
        Me.pnlTop.Location = New System.Drawing.Point(1, 1)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(1115, 124)
        Me.pnlTop.TabIndex = 7
        '
        'nbtExportForPayroll
        '
        Me.nbtExportForPayroll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtExportForPayroll.FlatAppearance.BorderSize = 0
        Me.nbtExportForPayroll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtExportForPayroll.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtExportForPayroll.Highlight = False
        Me.nbtExportForPayroll.InvertBorder = False
        Me.nbtExportForPayroll.Location = New System.Drawing.Point(616, 21)
        Me.nbtExportForPayroll.Name = "nbtExportForPayroll"
        Me.nbtExportForPayroll.OverrideButtonColours = False
        Me.nbtExportForPayroll.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtExportForPayroll.Size = New System.Drawing.Size(115, 33)
        Me.nbtExportForPayroll.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtExportForPayroll.TabIndex = 265
        Me.nbtExportForPayroll.Text = "Export For Payroll"
        Me.nbtExportForPayroll.UseVisualStyleBackColor = False
        Me.nbtExportForPayroll.VeryRound = False
        '
        'nlbtnSearch
        '
        Me.nlbtnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnSearch.FlatAppearance.BorderSize = 0
        Me.nlbtnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnSearch.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnSearch.Highlight = False
        Me.nlbtnSearch.InvertBorder = False
        Me.nlbtnSearch.Location = New System.Drawing.Point(495, 21)
        Me.nlbtnSearch.Name = "nlbtnSearch"
        Me.nlbtnSearch.OverrideButtonColours = False
        Me.nlbtnSearch.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnSearch.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnSearch.Style = WelroDex.NewButton.NewButtonStyle.SEARCH
        Me.nlbtnSearch.TabIndex = 264
        Me.nlbtnSearch.Text = "Search"
        Me.nlbtnSearch.UseVisualStyleBackColor = False
        Me.nlbtnSearch.VeryRound = False
        '
        'btnNewLookCreate
        '
        Me.btnNewLookCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewLookCreate.FlatAppearance.BorderSize = 0
        Me.btnNewLookCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNewLookCreate.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnNewLookCreate.Highlight = False
        Me.btnNewLookCreate.InvertBorder = False
        Me.btnNewLookCreate.Location = New System.Drawing.Point(979, 21)
        Me.btnNewLookCreate.Name = "btnNewLookCreate"
        Me.btnNewLookCreate.OverrideButtonColours = False
        Me.btnNewLookCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnNewLookCreate.Size = New System.Drawing.Size(115, 33)
        Me.btnNewLookCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.btnNewLookCreate.TabIndex = 8
        Me.btnNewLookCreate.Text = "Create"
        Me.btnNewLookCreate.UseVisualStyleBackColor = False
        Me.btnNewLookCreate.VeryRound = False
        '
        'btnNewLookEdit
        '
        Me.btnNewLookEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewLookEdit.FlatAppearance.BorderSize = 0
        Me.btnNewLookEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNewLookEdit.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnNewLookEdit.Highlight = True
        Me.btnNewLookEdit.InvertBorder = False
        Me.btnNewLookEdit.Location = New System.Drawing.Point(858, 21)
        Me.btnNewLookEdit.Name = "btnNewLookEdit"
        Me.btnNewLookEdit.OverrideButtonColours = False
        Me.btnNewLookEdit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnNewLookEdit.Size = New System.Drawing.Size(115, 33)
        Me.btnNewLookEdit.Style = WelroDex.NewButton.NewButtonStyle.EDIT
        Me.btnNewLookEdit.TabIndex = 7
        Me.btnNewLookEdit.Text = "Edit"
        Me.btnNewLookEdit.UseVisualStyleBackColor = False
        Me.btnNewLookEdit.VeryRound = False
        '
        'btnNewLookExport
        '
        Me.btnNewLookExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewLookExport.FlatAppearance.BorderSize = 0
        Me.btnNewLookExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNewLookExport.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnNewLookExport.Highlight = False
        Me.btnNewLookExport.InvertBorder = False
        Me.btnNewLookExport.Location = New System.Drawing.Point(737, 21)
        Me.btnNewLookExport.Name = "btnNewLookExport"
        Me.btnNewLookExport.OverrideButtonColours = False
        Me.btnNewLookExport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnNewLookExport.Size = New System.Drawing.Size(115, 33)
        Me.btnNewLookExport.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.btnNewLookExport.TabIndex = 6
        Me.btnNewLookExport.Text = "Export"
        Me.btnNewLookExport.UseVisualStyleBackColor = False
        Me.btnNewLookExport.VeryRound = False
        '
        'lblStaffCount
        '
        Me.lblStaffCount.BackColor = System.Drawing.Color.Transparent
        Me.lblStaffCount.Font = New System.Drawing.Font("Tahoma", 27.0!, System.Drawing.FontStyle.Bold)
        Me.lblStaffCount.ForeColor = System.Drawing.Color.White
        Me.lblStaffCount.Location = New System.Drawing.Point(19, 13)
        Me.lblStaffCount.Name = "lblStaffCount"
        Me.lblStaffCount.Size = New System.Drawing.Size(83, 40)
        Me.lblStaffCount.TabIndex = 2
        Me.lblStaffCount.Text = "0"
        Me.lblStaffCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.NewLabel1.Location = New System.Drawing.Point(108, 13)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(94, 22)
        Me.NewLabel1.TabIndex = 262
        Me.NewLabel1.Text = "Total staff"
        '
        'pnlBelowTop
        '
        Me.pnlBelowTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBelowTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.pnlBelowTop.Controls.Add(Me.nbtOnboard)
        Me.pnlBelowTop.Controls.Add(Me.nlcbOnboard)
        Me.pnlBelowTop.Controls.Add(Me.nlbtnShowCrossStoreDetails)
        Me.pnlBelowTop.Controls.Add(Me.nchkHideRate)
        Me.pnlBelowTop.Controls.Add(Me.btnNewLookPrint)
        Me.pnlBelowTop.Controls.Add(Me.chkTerminated)
        Me.pnlBelowTop.Location = New System.Drawing.Point(2, 70)
        Me.pnlBelowTop.Name = "pnlBelowTop"
        Me.pnlBelowTop.Size = New System.Drawing.Size(1112, 51)
        Me.pnlBelowTop.TabIndex = 0
        '
        'nbtOnboard
        '
        Me.nbtOnboard.FlatAppearance.BorderSize = 0
        Me.nbtOnboard.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtOnboard.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtOnboard.Highlight = False
        Me.nbtOnboard.InvertBorder = False
        Me.nbtOnboard.Location = New System.Drawing.Point(446, 8)
        Me.nbtOnboard.Name = "nbtOnboard"
        Me.nbtOnboard.OverrideButtonColours = False
        Me.nbtOnboard.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtOnboard.Size = New System.Drawing.Size(127, 33)
        Me.nbtOnboard.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtOnboard.TabIndex = 267
        Me.nbtOnboard.Text = "Onboard Staff"
        Me.nbtOnboard.UseVisualStyleBackColor = False
        Me.nbtOnboard.VeryRound = False
        Me.nbtOnboard.Visible = False
        '
        'nlcbOnboard
        '
        Me.nlcbOnboard.CheckBoxes = False
        Me.nlcbOnboard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcbOnboard.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcbOnboard.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcbOnboard.ForceAtLeastOneCheck = False
        Me.nlcbOnboard.ForceRounded = False
        Me.nlcbOnboard.FormattingEnabled = True
        Me.nlcbOnboard.Highlight = False
        Me.nlcbOnboard.InvertBorder = False
        Me.nlcbOnboard.Items.AddRange(New Object() {"All Staff", "Onboarding", "Onboarded"})
        Me.nlcbOnboard.Location = New System.Drawing.Point(208, 10)
        Me.nlcbOnboard.Name = "nlcbOnboard"
        Me.nlcbOnboard.PopupThreshold = 0
        Me.nlcbOnboard.Size = New System.Drawing.Size(223, 30)
        Me.nlcbOnboard.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcbOnboard.TabIndex = 266
        Me.nlcbOnboard.TextDisplayPrefix = ""
        Me.nlcbOnboard.Visible = False
        '
        'nlbtnShowCrossStoreDetails
        '
        Me.nlbtnShowCrossStoreDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnShowCrossStoreDetails.FlatAppearance.BorderSize = 0
        Me.nlbtnShowCrossStoreDetails.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnShowCrossStoreDetails.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnShowCrossStoreDetails.Highlight = True
        Me.nlbtnShowCrossStoreDetails.InvertBorder = False
        Me.nlbtnShowCrossStoreDetails.Location = New System.Drawing.Point(578, 8)
        Me.nlbtnShowCrossStoreDetails.Name = "nlbtnShowCrossStoreDetails"
        Me.nlbtnShowCrossStoreDetails.OverrideButtonColours = False
        Me.nlbtnShowCrossStoreDetails.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnShowCrossStoreDetails.Size = New System.Drawing.Size(254, 33)
        Me.nlbtnShowCrossStoreDetails.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnShowCrossStoreDetails.TabIndex = 9
        Me.nlbtnShowCrossStoreDetails.Text = "Show Cross Store Details"
        Me.nlbtnShowCrossStoreDetails.UseVisualStyleBackColor = False
        Me.nlbtnShowCrossStoreDetails.VeryRound = False
        Me.nlbtnShowCrossStoreDetails.Visible = False
        '
        'nchkHideRate
        '
        Me.nchkHideRate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nchkHideRate.AutoSize = True
        Me.nchkHideRate.BackColor = System.Drawing.Color.Transparent
        Me.nchkHideRate.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkHideRate.ForeColor = System.Drawing.Color.Transparent
        Me.nchkHideRate.Highlight = False
        Me.nchkHideRate.Location = New System.Drawing.Point(856, 9)
        Me.nchkHideRate.Name = "nchkHideRate"
        Me.nchkHideRate.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkHideRate.Size = New System.Drawing.Size(162, 33)
        Me.nchkHideRate.TabIndex = 8
        Me.nchkHideRate.Text = "Show Terminated Staff"
        Me.nchkHideRate.UseVisualStyleBackColor = False
        '
        'btnNewLookPrint
        '
        Me.btnNewLookPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewLookPrint.BackgroundImage = Global.AppResources.ImageResources.Print_Black
        Me.btnNewLookPrint.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnNewLookPrint.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.btnNewLookPrint.FlatAppearance.BorderSize = 0
        Me.btnNewLookPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNewLookPrint.Location = New System.Drawing.Point(1041, 9)
        Me.btnNewLookPrint.Name = "btnNewLookPrint"
        Me.btnNewLookPrint.Size = New System.Drawing.Size(36, 36)
        Me.btnNewLookPrint.TabIndex = 6
        Me.btnNewLookPrint.UseVisualStyleBackColor = True
        '
        'chkTerminated
        '
        Me.chkTerminated.AutoSize = True
        Me.chkTerminated.BackColor = System.Drawing.Color.Transparent
        Me.chkTerminated.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkTerminated.ForeColor = System.Drawing.Color.Transparent
        Me.chkTerminated.Highlight = False
        Me.chkTerminated.Location = New System.Drawing.Point(15, 9)
        Me.chkTerminated.Name = "chkTerminated"
        Me.chkTerminated.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkTerminated.Size = New System.Drawing.Size(187, 33)
        Me.chkTerminated.TabIndex = 5
        Me.chkTerminated.Text = "Show Terminated Staff"
        Me.chkTerminated.UseVisualStyleBackColor = False
        '
        'NewLookStaffForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1149, 594)
        Me.Controls.Add(Me.pnlMain)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.MinimumSize = New System.Drawing.Size(1018, 594)
        Me.Name = "frmNewLookAbstract"
        Me.Text = "Staff Roster"
        Me.Controls.SetChildIndex(Me.pnlStaffMain, 0)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.pnlOnboard.ResumeLayout(False)
        Me.pnlOnboard.PerformLayout()
        Me.pnlStaff.ResumeLayout(False)
        Me.pnlStaff.PerformLayout()
        Me.pnlStaffMain.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlBelowTop.ResumeLayout(False)
        Me.pnlBelowTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lvwNewLookStaff As WelroDex.NewListView
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents btnNewLookCreate As WelroDex.NewButton
    Friend WithEvents btnNewLookEdit As WelroDex.NewButton
    Friend WithEvents btnNewLookExport As WelroDex.NewButton
    Friend WithEvents lblStaffCount As System.Windows.Forms.Label
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents pnlBelowTop As System.Windows.Forms.Panel
    Friend WithEvents btnNewLookPrint As System.Windows.Forms.Button
    Friend WithEvents chkTerminated As WelroDex.NewCheckBox
    Friend WithEvents nlbtnSearch As WelroDex.NewButton
    Friend WithEvents nchkHideRate As WelroDex.NewCheckBox
    Friend WithEvents nlbtnShowCrossStoreDetails As WelroDex.NewButton
    Friend WithEvents nbtOnboard As WelroDex.NewButton
    Friend WithEvents nlcbOnboard As WelroDex.NewCombo
    Friend WithEvents nbtExportForPayroll As WelroDex.NewButton
End Class
End Namespace
