Namespace WelroDex
Partial Class frmBulkImport_API
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblStaff = New System.Windows.Forms.Label
        Me.lblSites = New System.Windows.Forms.Label
        Me.lblEmployees = New System.Windows.Forms.Label
        Me.lblStores = New System.Windows.Forms.Label
        Me.pbStores = New System.Windows.Forms.ProgressBar
        Me.pbEmployees = New System.Windows.Forms.ProgressBar
        Me.btnSelectRed = New System.Windows.Forms.Button
        Me.btnSelectOrange = New System.Windows.Forms.Button
        Me.btnSelectGreen = New System.Windows.Forms.Button
        Me.colAutoPay = New System.Windows.Forms.ColumnHeader
        Me.colBaseRate = New System.Windows.Forms.ColumnHeader
        Me.colPayGroup = New System.Windows.Forms.ColumnHeader
        Me.btnSelectBlue = New System.Windows.Forms.Button
        Me.btnUntick = New System.Windows.Forms.Button
        Me.colFirstName = New System.Windows.Forms.ColumnHeader
        Me.colCode = New System.Windows.Forms.ColumnHeader
        Me.btnTick = New System.Windows.Forms.Button
        Me.lblInvalid = New System.Windows.Forms.Label
        Me.lblDelete = New System.Windows.Forms.Label
        Me.lblUpdate = New System.Windows.Forms.Label
        Me.colSurname = New System.Windows.Forms.ColumnHeader
        Me.lblCreate = New System.Windows.Forms.Label
        Me.ofdMain = New System.Windows.Forms.OpenFileDialog
        Me.Label4 = New System.Windows.Forms.Label
        Me.colAction = New System.Windows.Forms.ColumnHeader
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.colStore = New System.Windows.Forms.ColumnHeader
        Me.lvwStaff = New System.Windows.Forms.ListView
        Me.lblStaffCount = New System.Windows.Forms.Label
        Me.lblSiteCount = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblStaff
        '
        Me.lblStaff.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStaff.AutoSize = True
        Me.lblStaff.Location = New System.Drawing.Point(274, 510)
        Me.lblStaff.Name = "lblStaff"
        Me.lblStaff.Size = New System.Drawing.Size(29, 13)
        Me.lblStaff.TabIndex = 78
        Me.lblStaff.Text = "Staff"
        Me.lblStaff.Visible = False
        '
        'lblSites
        '
        Me.lblSites.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSites.AutoSize = True
        Me.lblSites.Location = New System.Drawing.Point(26, 510)
        Me.lblSites.Name = "lblSites"
        Me.lblSites.Size = New System.Drawing.Size(30, 13)
        Me.lblSites.TabIndex = 77
        Me.lblSites.Text = "Sites"
        Me.lblSites.Visible = False
        '
        'lblEmployees
        '
        Me.lblEmployees.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEmployees.AutoSize = True
        Me.lblEmployees.Location = New System.Drawing.Point(303, 515)
        Me.lblEmployees.Name = "lblEmployees"
        Me.lblEmployees.Size = New System.Drawing.Size(0, 13)
        Me.lblEmployees.TabIndex = 76
        Me.lblEmployees.Visible = False
        '
        'lblStores
        '
        Me.lblStores.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStores.AutoSize = True
        Me.lblStores.Location = New System.Drawing.Point(55, 466)
        Me.lblStores.Name = StringResources2.StringTable.GetMessageText(319604)
        Me.lblStores.Size = New System.Drawing.Size(0, 13)
        Me.lblStores.TabIndex = 75
        Me.lblStores.Visible = False
        '
        'pbStores
        '
        Me.pbStores.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbStores.Location = New System.Drawing.Point(61, 505)
        Me.pbStores.Name = StringResources2.StringTable.GetMessageText(319626)
        Me.pbStores.Size = New System.Drawing.Size(198, 23)
        Me.pbStores.TabIndex = 74
        Me.pbStores.Visible = False
        '
        'pbEmployees
        '
        Me.pbEmployees.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbEmployees.Location = New System.Drawing.Point(309, 505)
        Me.pbEmployees.Name = StringResources2.StringTable.GetMessageText(319646)
        Me.pbEmployees.Size = New System.Drawing.Size(198, 23)
        Me.pbEmployees.TabIndex = 73
        Me.pbEmployees.Visible = False
        '
        'btnSelectRed
        '
        Me.btnSelectRed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectRed.Location = New System.Drawing.Point(542, 420)
        Me.btnSelectRed.Name = "btnSelectRed"
        Me.btnSelectRed.Size = New System.Drawing.Size(100, 23)
        Me.btnSelectRed.TabIndex = 72
        Me.btnSelectRed.Text = "Select Red"
        Me.btnSelectRed.UseVisualStyleBackColor = True
        '
        'btnSelectOrange
        '
        Me.btnSelectOrange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectOrange.Location = New System.Drawing.Point(330, 420)
        Me.btnSelectOrange.Name = "btnSelectOrange"
        Me.btnSelectOrange.Size = New System.Drawing.Size(100, 23)
        Me.btnSelectOrange.TabIndex = 71
        Me.btnSelectOrange.Text = "Select Orange"
        Me.btnSelectOrange.UseVisualStyleBackColor = True
        '
        'btnSelectGreen
        '
        Me.btnSelectGreen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectGreen.Location = New System.Drawing.Point(436, 420)
        Me.btnSelectGreen.Name = "btnSelectGreen"
        Me.btnSelectGreen.Size = New System.Drawing.Size(100, 23)
        Me.btnSelectGreen.TabIndex = 70
        Me.btnSelectGreen.Text = "Select Green"
        Me.btnSelectGreen.UseVisualStyleBackColor = True
        '
        'colAutoPay
        '
        Me.colAutoPay.Text = "AutoPay"
        Me.colAutoPay.Width = 54
        '
        'colBaseRate
        '
        Me.colBaseRate.Text = "Base Rate"
        Me.colBaseRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colBaseRate.Width = 62
        '
        'colPayGroup
        '
        Me.colPayGroup.Text = "PayGroup"
        Me.colPayGroup.Width = 92
        '
        'btnSelectBlue
        '
        Me.btnSelectBlue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectBlue.Location = New System.Drawing.Point(224, 420)
        Me.btnSelectBlue.Name = "btnSelectBlue"
        Me.btnSelectBlue.Size = New System.Drawing.Size(100, 23)
        Me.btnSelectBlue.TabIndex = 69
        Me.btnSelectBlue.Text = "Select Blue"
        Me.btnSelectBlue.UseVisualStyleBackColor = True
        '
        'btnUntick
        '
        Me.btnUntick.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUntick.Location = New System.Drawing.Point(118, 420)
        Me.btnUntick.Name = "btnUntick"
        Me.btnUntick.Size = New System.Drawing.Size(100, 23)
        Me.btnUntick.TabIndex = 67
        Me.btnUntick.Text = "UnTick"
        Me.btnUntick.UseVisualStyleBackColor = True
        '
        'colFirstName
        '
        Me.colFirstName.Text = "First Name"
        Me.colFirstName.Width = 99
        '
        'colCode
        '
        Me.colCode.Text = "Code"
        Me.colCode.Width = 61
        '
        'btnTick
        '
        Me.btnTick.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTick.Location = New System.Drawing.Point(12, 420)
        Me.btnTick.Name = "btnTick"
        Me.btnTick.Size = New System.Drawing.Size(100, 23)
        Me.btnTick.TabIndex = 66
        Me.btnTick.Text = "Tick"
        Me.btnTick.UseVisualStyleBackColor = True
        '
        'lblInvalid
        '
        Me.lblInvalid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblInvalid.AutoSize = True
        Me.lblInvalid.Location = New System.Drawing.Point(444, 455)
        Me.lblInvalid.Name = "lblInvalid"
        Me.lblInvalid.Size = New System.Drawing.Size(13, 13)
        Me.lblInvalid.TabIndex = 65
        Me.lblInvalid.Text = StringResources2.StringTable.GetMessageText(33450)
        '
        'lblDelete
        '
        Me.lblDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDelete.AutoSize = True
        Me.lblDelete.Location = New System.Drawing.Point(306, 455)
        Me.lblDelete.Name = "lblDelete"
        Me.lblDelete.Size = New System.Drawing.Size(13, 13)
        Me.lblDelete.TabIndex = 64
        Me.lblDelete.Text = StringResources2.StringTable.GetMessageText(33450)
        '
        'lblUpdate
        '
        Me.lblUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblUpdate.AutoSize = True
        Me.lblUpdate.Location = New System.Drawing.Point(183, 455)
        Me.lblUpdate.Name = "lblUpdate"
        Me.lblUpdate.Size = New System.Drawing.Size(13, 13)
        Me.lblUpdate.TabIndex = 63
        Me.lblUpdate.Text = StringResources2.StringTable.GetMessageText(33450)
        '
        'colSurname
        '
        Me.colSurname.Text = "Surname"
        Me.colSurname.Width = 101
        '
        'lblCreate
        '
        Me.lblCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCreate.AutoSize = True
        Me.lblCreate.Location = New System.Drawing.Point(66, 455)
        Me.lblCreate.Name = "lblCreate"
        Me.lblCreate.Size = New System.Drawing.Size(13, 13)
        Me.lblCreate.TabIndex = 62
        Me.lblCreate.Text = StringResources2.StringTable.GetMessageText(33450)
        '
        'ofdMain
        '
        Me.ofdMain.DefaultExt = StringResources2.StringTable.GetMessageText(305938)
        Me.ofdMain.Filter = StringResources2.StringTable.GetMessageText(320104)
        Me.ofdMain.Title = StringResources2.StringTable.GetMessageText(320228)
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Orange
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(262, 455)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 61
        Me.Label4.Text = ""
        '
        'colAction
        '
        Me.colAction.Text = ""
        Me.colAction.Width = 80
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Green
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(135, 455)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 60
        Me.Label3.Text = ""
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Blue
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(22, 455)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = ""
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Red
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(389, 455)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = ""
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(624, 505)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 57
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(543, 505)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 56
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'colStore
        '
        Me.colStore.Text = "Store"
        Me.colStore.Width = 70
        '
        'lvwStaff
        '
        Me.lvwStaff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwStaff.CheckBoxes = True
        Me.lvwStaff.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colAction, Me.colStore, Me.colCode, Me.colSurname, Me.colFirstName, Me.colPayGroup, Me.colBaseRate, Me.colAutoPay})
        Me.lvwStaff.FullRowSelect = True
        Me.lvwStaff.HideSelection = False
        Me.lvwStaff.Location = New System.Drawing.Point(12, 12)
        Me.lvwStaff.Name = "lvwStaff"
        Me.lvwStaff.Size = New System.Drawing.Size(699, 402)
        Me.lvwStaff.TabIndex = 55
        Me.lvwStaff.UseCompatibleStateImageBehavior = False
        Me.lvwStaff.View = System.Windows.Forms.View.Details
        '
        'lblStaffCount
        '
        Me.lblStaffCount.AutoSize = True
        Me.lblStaffCount.Location = New System.Drawing.Point(389, 489)
        Me.lblStaffCount.Name = "lblStaffCount"
        Me.lblStaffCount.Size = New System.Drawing.Size(0, 13)
        Me.lblStaffCount.TabIndex = 105
        Me.lblStaffCount.Visible = False
        '
        'lblSiteCount
        '
        Me.lblSiteCount.AutoSize = True
        Me.lblSiteCount.Location = New System.Drawing.Point(149, 489)
        Me.lblSiteCount.Name = "lblSiteCount"
        Me.lblSiteCount.Size = New System.Drawing.Size(0, 13)
        Me.lblSiteCount.TabIndex = 104
        Me.lblSiteCount.Visible = False
        '
        'frmBulkImport_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(719, 537)
        Me.Controls.Add(Me.lblStaffCount)
        Me.Controls.Add(Me.lblSiteCount)
        Me.Controls.Add(Me.lblStaff)
        Me.Controls.Add(Me.lblSites)
        Me.Controls.Add(Me.lblEmployees)
        Me.Controls.Add(Me.lblStores)
        Me.Controls.Add(Me.pbStores)
        Me.Controls.Add(Me.pbEmployees)
        Me.Controls.Add(Me.btnSelectRed)
        Me.Controls.Add(Me.btnSelectOrange)
        Me.Controls.Add(Me.btnSelectGreen)
        Me.Controls.Add(Me.btnSelectBlue)
        Me.Controls.Add(Me.btnUntick)
        Me.Controls.Add(Me.btnTick)
        Me.Controls.Add(Me.lblInvalid)
        Me.Controls.Add(Me.lblDelete)
        Me.Controls.Add(Me.lblUpdate)
        Me.Controls.Add(Me.lblCreate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lvwStaff)
        Me.MinimizeBox = False
        Me.Name = "frmBulkImport_API"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bulk Import (using cloud roster api)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
