Namespace DepartmentSetup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DepartmentSetupForm
    Inherits Global.DepartmentSetup2.DepartmentSetupForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DepartmentSetupForm))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nckControlFromHere = New WelroDex.NewGroupCheck()
        Me.nbtDown = New WelroDex.NewButton()
        Me.nbtUp = New WelroDex.NewButton()
        Me.nbtCreate = New WelroDex.NewButton()
        Me.nbtEdit = New WelroDex.NewButton()
        Me.nbtDelete = New WelroDex.NewButton()
        Me.nlvMain = New WelroDex.NewListView()
        Me.nlbtImport = New WelroDex.NewButton()
        Me.chkControl.SuspendLayout()
        Me.nckControlFromHere.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'chkControl
        '
        Me.chkControl.Location = New System.Drawing.Point(100, 100)
        Me.chkControl.Size = New System.Drawing.Size(10, 10)
        Me.chkControl.Visible = False
        Me.chkControl.Controls.SetChildIndex(Me.btnDepartmentCreate, 0)
        Me.chkControl.Controls.SetChildIndex(Me.btnDepartmentDelete, 0)
        Me.chkControl.Controls.SetChildIndex(Me.lvwDepartments, 0)
        Me.chkControl.Controls.SetChildIndex(Me.btnDepartmentEdit, 0)
        Me.chkControl.Controls.SetChildIndex(Me.btnMoveDeptUp, 0)
        Me.chkControl.Controls.SetChildIndex(Me.btnMoveDeptDown, 0)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(604, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Select Payroll Department(s)"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font(Global.Microsoft.VisualBasic.ChrW(0), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(472, 547)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "OK"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(Global.Microsoft.VisualBasic.ChrW(0), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(342, 547)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nckControlFromHere
        '
        Me.nckControlFromHere.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nckControlFromHere.Controls.Add(Me.nlbtImport)
        Me.nckControlFromHere.Controls.Add(Me.nbtDown)
        Me.nckControlFromHere.Controls.Add(Me.nbtUp)
        Me.nckControlFromHere.Controls.Add(Me.nbtCreate)
        Me.nckControlFromHere.Controls.Add(Me.nbtEdit)
        Me.nckControlFromHere.Controls.Add(Me.nbtDelete)
        Me.nckControlFromHere.Controls.Add(Me.nlvMain)
        Me.nckControlFromHere.Font = New System.Drawing.Font(Global.Microsoft.VisualBasic.ChrW(0), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckControlFromHere.HideContainer = False
        Me.nckControlFromHere.Location = New System.Drawing.Point(23, 92)
        Me.nckControlFromHere.Margin = New System.Windows.Forms.Padding(4)
        Me.nckControlFromHere.Name = "nckControlFromHere"
        Me.nckControlFromHere.Size = New System.Drawing.Size(564, 427)
        Me.nckControlFromHere.TabIndex = 95
        Me.nckControlFromHere.Text = "Departments"
        '
        'nbtDown
        '
        Me.nbtDown.FlatAppearance.BorderSize = 0
        Me.nbtDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDown.Font = New System.Drawing.Font(Global.Microsoft.VisualBasic.ChrW(0), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDown.Highlight = False
        Me.nbtDown.InvertBorder = True
        Me.nbtDown.Location = New System.Drawing.Point(528, 216)
        Me.nbtDown.Name = "nbtDown"
        Me.nbtDown.OverrideButtonColours = False
        Me.nbtDown.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDown.Size = New System.Drawing.Size(33, 33)
        Me.nbtDown.Style = WelroDex.NewButton.NewButtonStyle.DOWN
        Me.nbtDown.TabIndex = 173
        Me.nbtDown.UseVisualStyleBackColor = False
        Me.nbtDown.VeryRound = False
        '
        'nbtUp
        '
        Me.nbtUp.FlatAppearance.BorderSize = 0
        Me.nbtUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtUp.Font = New System.Drawing.Font(Global.Microsoft.VisualBasic.ChrW(0), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtUp.Highlight = False
        Me.nbtUp.InvertBorder = True
        Me.nbtUp.Location = New System.Drawing.Point(528, 166)
        Me.nbtUp.Name = "nbtUp"
        Me.nbtUp.OverrideButtonColours = False
        Me.nbtUp.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtUp.Size = New System.Drawing.Size(33, 33)
        Me.nbtUp.Style = WelroDex.NewButton.NewButtonStyle.UP
        Me.nbtUp.TabIndex = 172
        Me.nbtUp.UseVisualStyleBackColor = False
        Me.nbtUp.VeryRound = False
        '
        'nbtCreate
        '
        Me.nbtCreate.FlatAppearance.BorderSize = 0
        Me.nbtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreate.Font = New System.Drawing.Font(Global.Microsoft.VisualBasic.ChrW(0), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreate.Highlight = False
        Me.nbtCreate.InvertBorder = False
        Me.nbtCreate.Location = New System.Drawing.Point(407, 391)
        Me.nbtCreate.Name = "nbtCreate"
        Me.nbtCreate.OverrideButtonColours = False
        Me.nbtCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreate.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreate.TabIndex = 165
        Me.nbtCreate.Text = ""
        Me.nbtCreate.UseVisualStyleBackColor = False
        Me.nbtCreate.VeryRound = False
        '
        'nbtEdit
        '
        Me.nbtEdit.FlatAppearance.BorderSize = 0
        Me.nbtEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtEdit.Font = New System.Drawing.Font(Global.Microsoft.VisualBasic.ChrW(0), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtEdit.Highlight = True
        Me.nbtEdit.InvertBorder = False
        Me.nbtEdit.Location = New System.Drawing.Point(286, 391)
        Me.nbtEdit.Name = "nbtEdit"
        Me.nbtEdit.OverrideButtonColours = False
        Me.nbtEdit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtEdit.Size = New System.Drawing.Size(115, 33)
        Me.nbtEdit.Style = WelroDex.NewButton.NewButtonStyle.EDIT
        Me.nbtEdit.TabIndex = 164
        Me.nbtEdit.Text = ""
        Me.nbtEdit.UseVisualStyleBackColor = False
        Me.nbtEdit.VeryRound = False
        '
        'nbtDelete
        '
        Me.nbtDelete.FlatAppearance.BorderSize = 0
        Me.nbtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDelete.Font = New System.Drawing.Font(Global.Microsoft.VisualBasic.ChrW(0), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDelete.Highlight = False
        Me.nbtDelete.InvertBorder = True
        Me.nbtDelete.Location = New System.Drawing.Point(165, 391)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.OverrideButtonColours = False
        Me.nbtDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDelete.TabIndex = 163
        Me.nbtDelete.Text = ""
        Me.nbtDelete.UseVisualStyleBackColor = False
        Me.nbtDelete.VeryRound = False
        '
        'nlvMain
        '
        Me.nlvMain.AutoSizeColumns = True
        Me.nlvMain.BackColor = System.Drawing.Color.White
        Me.nlvMain.BackgroundImage = CType(resources.GetObject("nlvMain.BackgroundImage"), System.Drawing.Image)
        Me.nlvMain.BackgroundImageTiled = True
        Me.nlvMain.BorderColor = Nothing
        Me.nlvMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvMain.Font = New System.Drawing.Font(Global.Microsoft.VisualBasic.ChrW(0), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvMain.FontPaddingPoints = 8.0!
        Me.nlvMain.ForceLeftAlign = False
        Me.nlvMain.HideHeaders = False
        Me.nlvMain.HideSelection = False
        Me.nlvMain.Location = New System.Drawing.Point(29, 40)
        Me.nlvMain.MultiSelect = False
        Me.nlvMain.Name = "nlvMain"
        Me.nlvMain.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.nlvMain.Size = New System.Drawing.Size(493, 345)
        Me.nlvMain.TabIndex = 8
        Me.nlvMain.TopBorderColor = Nothing
        Me.nlvMain.UseCompatibleStateImageBehavior = False
        Me.nlvMain.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvMain.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nlbtImport
        '
        Me.nlbtImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtImport.FlatAppearance.BorderSize = 0
        Me.nlbtImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtImport.Font = New System.Drawing.Font(Global.Microsoft.VisualBasic.ChrW(0), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtImport.Highlight = True
        Me.nlbtImport.InvertBorder = True
        Me.nlbtImport.Location = New System.Drawing.Point(29, 391)
        Me.nlbtImport.Name = "nlbtImport"
        Me.nlbtImport.OverrideButtonColours = False
        Me.nlbtImport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtImport.Size = New System.Drawing.Size(115, 33)
        Me.nlbtImport.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtImport.TabIndex = 178
        Me.nlbtImport.Text = ""
        Me.nlbtImport.UseVisualStyleBackColor = False
        Me.nlbtImport.VeryRound = False
        Me.nlbtImport.Visible = False
        '
        'DepartmentSetupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(610, 600)
        Me.Controls.Add(Me.nckControlFromHere)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(100, 100)
        Me.Name = "DepartmentSetupForm"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "DepartmentSetupForm"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.chkControl, 0)
        Me.Controls.SetChildIndex(Me.nckControlFromHere, 0)
        Me.chkControl.ResumeLayout(False)
        Me.chkControl.PerformLayout()
        Me.nckControlFromHere.ResumeLayout(False)
        Me.nckControlFromHere.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nckControlFromHere As WelroDex.NewGroupCheck
    Friend WithEvents nlvMain As WelroDex.NewListView
    Friend WithEvents nbtCreate As WelroDex.NewButton
    Friend WithEvents nbtEdit As WelroDex.NewButton
    Friend WithEvents nbtDelete As WelroDex.NewButton
    Friend WithEvents nbtDown As WelroDex.NewButton
    Friend WithEvents nbtUp As WelroDex.NewButton
    Friend WithEvents nlbtImport As WelroDex.NewButton

End Class
End Namespace
