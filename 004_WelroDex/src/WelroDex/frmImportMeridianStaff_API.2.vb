Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports SolriNia
Imports ObsaTo
Imports WelroDex
Imports System.Math
Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pbStores = New System.Windows.Forms.ProgressBar()
        Me.pbEmployees = New System.Windows.Forms.ProgressBar()
        Me.btnSelectRed = New System.Windows.Forms.Button()
        Me.btnSelectOrange = New System.Windows.Forms.Button()
        Me.btnSelectGreen = New System.Windows.Forms.Button()
        Me.btnSelectBlue = New System.Windows.Forms.Button()
        Me.chkBranchToAccrualImport = New System.Windows.Forms.CheckBox()
        Me.btnUntick = New System.Windows.Forms.Button()
        Me.btnTick = New System.Windows.Forms.Button()
        Me.lblInvalid = New System.Windows.Forms.Label()
        Me.lblDelete = New System.Windows.Forms.Label()
        Me.lblUpdate = New System.Windows.Forms.Label()
        Me.lblCreate = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.colAutoPay = New System.Windows.Forms.ColumnHeader()
        Me.colBaseRate = New System.Windows.Forms.ColumnHeader()
        Me.colDepartment = New System.Windows.Forms.ColumnHeader()
        Me.colFirstName = New System.Windows.Forms.ColumnHeader()
        Me.colSurname = New System.Windows.Forms.ColumnHeader()
        Me.colCode = New System.Windows.Forms.ColumnHeader()
        Me.colStores = New System.Windows.Forms.ColumnHeader()
        Me.colAction = New System.Windows.Forms.ColumnHeader()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvwStaff = New System.Windows.Forms.ListView()
        Me.ofdMain = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'pbStores
        '
        Me.pbStores.Location = New System.Drawing.Point(321, 455)
        Me.pbStores.Name = "pbstores"
        Me.pbStores.Size = New System.Drawing.Size(198, 23)
        Me.pbStores.TabIndex = 50
        Me.pbStores.Visible = False
        '
        'pbEmployees
        '
        Me.pbEmployees.Location = New System.Drawing.Point(321, 501)
        Me.pbEmployees.Name = "pbEmployees"
        Me.pbEmployees.Size = New System.Drawing.Size(198, 23)
        Me.pbEmployees.TabIndex = 49
        Me.pbEmployees.Visible = False
        '
        'btnSelectRed
        '
        Me.btnSelectRed.Location = New System.Drawing.Point(467, 421)
        Me.btnSelectRed.Name = StringTable.StringTable.GetMessageText(319672)
        Me.btnSelectRed.Size = New System.Drawing.Size(86, 23)
        Me.btnSelectRed.TabIndex = 48
        Me.btnSelectRed.Text = StringTable.StringTable.GetMessageText(319700)
        Me.btnSelectRed.UseVisualStyleBackColor = True
        '
        'btnSelectOrange
        '
        Me.btnSelectOrange.Location = New System.Drawing.Point(283, 421)
        Me.btnSelectOrange.Name = "btnSelectOrange"
        Me.btnSelectOrange.Size = New System.Drawing.Size(86, 23)
        Me.btnSelectOrange.TabIndex = 47
        Me.btnSelectOrange.Text = StringTable.StringTable.GetMessageText(319758)
        Me.btnSelectOrange.UseVisualStyleBackColor = True
        '
        'btnSelectGreen
        '
        Me.btnSelectGreen.Location = New System.Drawing.Point(375, 421)
        Me.btnSelectGreen.Name = "btnSelectGreen"
        Me.btnSelectGreen.Size = New System.Drawing.Size(86, 23)
        Me.btnSelectGreen.TabIndex = 46
        Me.btnSelectGreen.Text = StringTable.StringTable.GetMessageText(319820)
        Me.btnSelectGreen.UseVisualStyleBackColor = True
        '
        'btnSelectBlue
        '
        Me.btnSelectBlue.Location = New System.Drawing.Point(191, 421)
        Me.btnSelectBlue.Name = "btnSelectBlue"
        Me.btnSelectBlue.Size = New System.Drawing.Size(86, 23)
        Me.btnSelectBlue.TabIndex = 45
        Me.btnSelectBlue.Text = StringTable.StringTable.GetMessageText(319896)
        Me.btnSelectBlue.UseVisualStyleBackColor = True
        '
        'chkBranchToAccrualImport
        '
        Me.chkBranchToAccrualImport.AutoSize = True
        Me.chkBranchToAccrualImport.Location = New System.Drawing.Point(559, 425)
        Me.chkBranchToAccrualImport.Name = "chkBranchToAccrualImport"
        Me.chkBranchToAccrualImport.Size = New System.Drawing.Size(157, 17)
        Me.chkBranchToAccrualImport.TabIndex = 44
        Me.chkBranchToAccrualImport.Text = "Branch to accrual import filter"
        Me.chkBranchToAccrualImport.UseVisualStyleBackColor = True
        '
        'btnUntick
        '
        Me.btnUntick.Location = New System.Drawing.Point(99, 421)
        Me.btnUntick.Name = StringTable.StringTable.GetMessageText(319922)
        Me.btnUntick.Size = New System.Drawing.Size(86, 23)
        Me.btnUntick.TabIndex = 43
        Me.btnUntick.Text = StringTable.StringTable.GetMessageText(319944)
        Me.btnUntick.UseVisualStyleBackColor = True
        '
        'btnTick
        '
        Me.btnTick.Location = New System.Drawing.Point(7, 421)
        Me.btnTick.Name = "btnTick"
        Me.btnTick.Size = New System.Drawing.Size(86, 23)
        Me.btnTick.TabIndex = 42
        Me.btnTick.Text = StringTable.StringTable.GetMessageText(319990)
        Me.btnTick.UseVisualStyleBackColor = True
        '
        'lblInvalid
        '
        Me.lblInvalid.AutoSize = True
        Me.lblInvalid.Location = New System.Drawing.Point(233, 496)
        Me.lblInvalid.Name = "lblInvalid"
        Me.lblInvalid.Size = New System.Drawing.Size(13, 13)
        Me.lblInvalid.TabIndex = 41
        Me.lblInvalid.Text = "0"
        '
        'lblDelete
        '
        Me.lblDelete.AutoSize = True
        Me.lblDelete.Location = New System.Drawing.Point(233, 465)
        Me.lblDelete.Name = "lblDelete"
        Me.lblDelete.Size = New System.Drawing.Size(13, 13)
        Me.lblDelete.TabIndex = 40
        Me.lblDelete.Text = "0"
        '
        'lblUpdate
        '
        Me.lblUpdate.AutoSize = True
        Me.lblUpdate.Location = New System.Drawing.Point(81, 496)
        Me.lblUpdate.Name = "lblUpdate"
        Me.lblUpdate.Size = New System.Drawing.Size(13, 13)
        Me.lblUpdate.TabIndex = 39
        Me.lblUpdate.Text = "0"
        '
        'lblCreate
        '
        Me.lblCreate.AutoSize = True
        Me.lblCreate.Location = New System.Drawing.Point(81, 465)
        Me.lblCreate.Name = "lblCreate"
        Me.lblCreate.Size = New System.Drawing.Size(13, 13)
        Me.lblCreate.TabIndex = 38
        Me.lblCreate.Text = "0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Orange
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(178, 465)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(3)
        Me.Label4.Size = New System.Drawing.Size(44, 19)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = StringTable.StringTable.GetMessageText(88870)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Green
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(33, 496)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(3)
        Me.Label3.Size = New System.Drawing.Size(48, 19)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = StringTable.StringTable.GetMessageText(320362)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Red
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(178, 496)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(3)
        Me.Label1.Size = New System.Drawing.Size(55, 19)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = StringTable.StringTable.GetMessageText(320414)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(630, 499)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 33
        Me.btnCancel.Text = StringTable.StringTable.GetMessageText(35228)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(549, 499)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 32
        Me.btnOK.Text = StringTable.StringTable.GetMessageText(16086)
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'colAutoPay
        '
        Me.colAutoPay.Text = "Auto pay"
        Me.colAutoPay.Width = 54
        '
        'colBaseRate
        '
        Me.colBaseRate.Text = "Base rate"
        Me.colBaseRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colBaseRate.Width = 62
        '
        'colDepartment
        '
        Me.colDepartment.Text = "Department"
        Me.colDepartment.Width = 92
        '
        'colFirstName
        '
        Me.colFirstName.Text = "First-name"
        Me.colFirstName.Width = 99
        '
        'colSurname
        '
        Me.colSurname.Text = "Surname"
        Me.colSurname.Width = 101
        '
        'colCode
        '
        Me.colCode.Text = "Code"
        Me.colCode.Width = 61
        '
        'colStores
        '
        Me.colStores.Text = "Branch"
        Me.colStores.Width = 70
        '
        'colAction
        '
        Me.colAction.Text = "Action"
        Me.colAction.Width = 80
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Blue
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(33, 465)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(3)
        Me.Label2.Size = New System.Drawing.Size(44, 19)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = StringTable.StringTable.GetMessageText(309928)
        '
        'lvwStaff
        '
        Me.lvwStaff.CheckBoxes = True
        Me.lvwStaff.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colAction, Me.colStores, Me.colCode, Me.colSurname, Me.colFirstName, Me.colDepartment, Me.colBaseRate, Me.colAutoPay})
        Me.lvwStaff.FullRowSelect = True
        Me.lvwStaff.HideSelection = False
        Me.lvwStaff.Location = New System.Drawing.Point(7, 11)
        Me.lvwStaff.Name = "lvwStaff"
        Me.lvwStaff.Size = New System.Drawing.Size(699, 403)
        Me.lvwStaff.TabIndex = 31
        Me.lvwStaff.UseCompatibleStateImageBehavior = False
        Me.lvwStaff.View = System.Windows.Forms.View.Details
        '
        'ofdMain
        '
        Me.ofdMain.DefaultExt = StringTable.StringTable.GetMessageText(305938)
        Me.ofdMain.Filter = StringTable.StringTable.GetMessageText(320104)
        Me.ofdMain.Title = StringTable.StringTable.GetMessageText(320228)
        '
        'frmImportMeridianStaff_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(723, 535)
        Me.ControlBox = False
        Me.Controls.Add(Me.pbStores)
        Me.Controls.Add(Me.pbEmployees)
        Me.Controls.Add(Me.btnSelectRed)
        Me.Controls.Add(Me.btnSelectOrange)
        Me.Controls.Add(Me.btnSelectGreen)
        Me.Controls.Add(Me.btnSelectBlue)
        Me.Controls.Add(Me.chkBranchToAccrualImport)
        Me.Controls.Add(Me.btnUntick)
        Me.Controls.Add(Me.btnTick)
        Me.Controls.Add(Me.lblInvalid)
        Me.Controls.Add(Me.lblDelete)
        Me.Controls.Add(Me.lblUpdate)
        Me.Controls.Add(Me.lblCreate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lvwStaff)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportMeridianStaff_API"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BridaTo Cloud Roster01 - Meridian update"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
