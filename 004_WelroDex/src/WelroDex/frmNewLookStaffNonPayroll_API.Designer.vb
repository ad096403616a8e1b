Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookStaffNonPayroll_API
    Inherits WelroDex.frmStaffNonPayroll_API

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookStaffNonPayroll_API))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.lvwNewLookStaff = New WelroDex.NewListView()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.nlbCreate = New WelroDex.NewButton()
        Me.nlbEdit = New WelroDex.NewButton()
        Me.nlbDelete = New WelroDex.NewButton()
        Me.lblStaffCount = New System.Windows.Forms.Label()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.pnlBelowTop = New System.Windows.Forms.Panel()
        Me.btnNewLookPrint = New System.Windows.Forms.Button()
        Me.chkTerminated = New WelroDex.NewCheckBox()
        Me.pnlMain.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlBelowTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwStaff
        '
        Me.lvwStaff.Location = New System.Drawing.Point(100, 100)
        Me.lvwStaff.Size = New System.Drawing.Size(10, 10)
        Me.lvwStaff.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(100, 100)
        Me.btnClose.Size = New System.Drawing.Size(10, 10)
        Me.btnClose.Visible = False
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
        'btnSetSelected
        '
        Me.btnSetSelected.Location = New System.Drawing.Point(100, 100)
        Me.btnSetSelected.Size = New System.Drawing.Size(10, 10)
        Me.btnSetSelected.Visible = False
        '
        'lblTotalStaff
        '
        Me.lblTotalStaff.Location = New System.Drawing.Point(443, 335)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(380, 335)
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
        Me.pnlMain.Size = New System.Drawing.Size(986, 562)
        Me.pnlMain.TabIndex = 26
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
        Me.lvwNewLookStaff.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lvwNewLookStaff.FontPaddingPoints = 8.0!
        Me.lvwNewLookStaff.ForceLeftAlign = False
        Me.lvwNewLookStaff.HideHeaders = False
        Me.lvwNewLookStaff.HideSelection = False
        Me.lvwNewLookStaff.Location = New System.Drawing.Point(0, 125)
        Me.lvwNewLookStaff.MultiSelect = False
        Me.lvwNewLookStaff.Name = "lvwNewLookStaff"
        Me.lvwNewLookStaff.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.lvwNewLookStaff.Size = New System.Drawing.Size(986, 437)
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
        Me.pnlTop.Controls.Add(Me.nlbCreate)
        Me.pnlTop.Controls.Add(Me.nlbEdit)
        Me.pnlTop.Controls.Add(Me.nlbDelete)
        Me.pnlTop.Controls.Add(Me.lblStaffCount)
        Me.pnlTop.Controls.Add(Me.NewLabel1)
        Me.pnlTop.Controls.Add(Me.pnlBelowTop)
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(986, 124)
        Me.pnlTop.TabIndex = 7
        '
        'nlbCreate
        '
        Me.nlbCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbCreate.FlatAppearance.BorderSize = 0
        Me.nlbCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbCreate.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbCreate.Highlight = False
        Me.nlbCreate.InvertBorder = False
        Me.nlbCreate.Location = New System.Drawing.Point(850, 21)
        Me.nlbCreate.Name = "nlbCreate"
        Me.nlbCreate.OverrideButtonColours = False
        Me.nlbCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbCreate.Size = New System.Drawing.Size(115, 33)
        Me.nlbCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nlbCreate.TabIndex = 8
        Me.nlbCreate.Text = ""
        Me.nlbCreate.UseVisualStyleBackColor = False
        Me.nlbCreate.VeryRound = False
        '
        'nlbEdit
        '
        Me.nlbEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbEdit.FlatAppearance.BorderSize = 0
        Me.nlbEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbEdit.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbEdit.Highlight = True
        Me.nlbEdit.InvertBorder = False
        Me.nlbEdit.Location = New System.Drawing.Point(729, 21)
        Me.nlbEdit.Name = "nlbEdit"
        Me.nlbEdit.OverrideButtonColours = False
        Me.nlbEdit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbEdit.Size = New System.Drawing.Size(115, 33)
        Me.nlbEdit.Style = WelroDex.NewButton.NewButtonStyle.EDIT
        Me.nlbEdit.TabIndex = 7
        Me.nlbEdit.Text = ""
        Me.nlbEdit.UseVisualStyleBackColor = False
        Me.nlbEdit.VeryRound = False
        '
        'nlbDelete
        '
        Me.nlbDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbDelete.FlatAppearance.BorderSize = 0
        Me.nlbDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbDelete.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbDelete.Highlight = False
        Me.nlbDelete.InvertBorder = False
        Me.nlbDelete.Location = New System.Drawing.Point(608, 21)
        Me.nlbDelete.Name = "nlbDelete"
        Me.nlbDelete.OverrideButtonColours = False
        Me.nlbDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbDelete.Size = New System.Drawing.Size(115, 33)
        Me.nlbDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nlbDelete.TabIndex = 6
        Me.nlbDelete.Text = ""
        Me.nlbDelete.UseVisualStyleBackColor = False
        Me.nlbDelete.VeryRound = False
        Me.nlbDelete.Visible = False
        '
        'lblStaffCount
        '
        Me.lblStaffCount.BackColor = System.Drawing.Color.Transparent
        Me.lblStaffCount.Font = New System.Drawing.Font("Arial", 27.0!, System.Drawing.FontStyle.Bold)
        Me.lblStaffCount.ForeColor = System.Drawing.Color.White
        Me.lblStaffCount.Location = New System.Drawing.Point(19, 13)
        Me.lblStaffCount.Name = "lblStaffCount"
        Me.lblStaffCount.Size = New System.Drawing.Size(83, 40)
        Me.lblStaffCount.TabIndex = 2
        Me.lblStaffCount.Text = "Staff"
        Me.lblStaffCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.NewLabel1.Location = New System.Drawing.Point(108, 13)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(195, 22)
        Me.NewLabel1.TabIndex = 262
        Me.NewLabel1.Text = "Non-Payroll Staff"
        '
        'pnlBelowTop
        '
        Me.pnlBelowTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBelowTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.pnlBelowTop.Controls.Add(Me.chkTerminated)
        Me.pnlBelowTop.Controls.Add(Me.btnNewLookPrint)
        Me.pnlBelowTop.Location = New System.Drawing.Point(2, 70)
        Me.pnlBelowTop.Name = "pnlBelowTop"
        Me.pnlBelowTop.Size = New System.Drawing.Size(983, 51)
        Me.pnlBelowTop.TabIndex = 0
        '
        'btnNewLookPrint
        '
        Me.btnNewLookPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewLookPrint.BackgroundImage = Global.AppResources.ImageResources.Print_Black
        Me.btnNewLookPrint.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnNewLookPrint.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.btnNewLookPrint.FlatAppearance.BorderSize = 0
        Me.btnNewLookPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNewLookPrint.Location = New System.Drawing.Point(912, 9)
        Me.btnNewLookPrint.Name = "btnNewLookPrint"
        Me.btnNewLookPrint.Size = New System.Drawing.Size(36, 36)
        Me.btnNewLookPrint.TabIndex = 6
        Me.btnNewLookPrint.UseVisualStyleBackColor = True
        '
        'chkTerminated
        '
        Me.chkTerminated.AutoSize = True
        Me.chkTerminated.BackColor = System.Drawing.Color.Transparent
        Me.chkTerminated.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkTerminated.ForeColor = System.Drawing.Color.Transparent
        Me.chkTerminated.Highlight = False
        Me.chkTerminated.Location = New System.Drawing.Point(15, 9)
        Me.chkTerminated.Name = "chkTerminated"
        Me.chkTerminated.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkTerminated.Size = New System.Drawing.Size(187, 33)
        Me.chkTerminated.TabIndex = 7
        Me.chkTerminated.Text = ""
        Me.chkTerminated.UseVisualStyleBackColor = False
        '
        'frmNewLookStaffNonPayroll_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1018, 594)
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.MinimumSize = New System.Drawing.Size(1018, 594)
        Me.Name = "frmNewLookStaffNonPayroll_API"
        Me.Text = "frmNewLookStaffNonPayroll_API"
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.lblTotalStaff, 0)
        Me.Controls.SetChildIndex(Me.lvwStaff, 0)
        Me.Controls.SetChildIndex(Me.btnCreate, 0)
        Me.Controls.SetChildIndex(Me.btnEdit, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.btnSetSelected, 0)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlBelowTop.ResumeLayout(False)
        Me.pnlBelowTop.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lvwNewLookStaff As WelroDex.NewListView
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents nlbCreate As WelroDex.NewButton
    Friend WithEvents nlbEdit As WelroDex.NewButton
    Friend WithEvents nlbDelete As WelroDex.NewButton
    Friend WithEvents lblStaffCount As System.Windows.Forms.Label
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents pnlBelowTop As System.Windows.Forms.Panel
    Friend WithEvents btnNewLookPrint As System.Windows.Forms.Button
    Friend WithEvents chkTerminated As WelroDex.NewCheckBox
End Class
End Namespace
