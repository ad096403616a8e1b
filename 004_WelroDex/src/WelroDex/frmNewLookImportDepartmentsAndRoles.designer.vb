Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookImportDepartmentsAndRoles
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookImportDepartmentsAndRoles))
        Me.nlchkSortByName = New WelroDex.NewCheckBox()
        Me.nlchkCheckUncheckAll = New WelroDex.NewCheckBox()
        Me.uctGridImport = New WelroDex.NewuctGrid()
        Me.nbtImport = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.SuspendLayout()
        '
        'nlchkSortByName
        '
        Me.nlchkSortByName.AutoSize = True
        Me.nlchkSortByName.BackColor = System.Drawing.Color.Transparent
        Me.nlchkSortByName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkSortByName.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkSortByName.Highlight = False
        Me.nlchkSortByName.Location = New System.Drawing.Point(234, 105)
        Me.nlchkSortByName.Name = "nlchkSortByName"
        Me.nlchkSortByName.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkSortByName.Size = New System.Drawing.Size(137, 33)
        Me.nlchkSortByName.TabIndex = 77
        Me.nlchkSortByName.Text = "Sort by Name"
        Me.nlchkSortByName.UseVisualStyleBackColor = False
        '
        'nlchkCheckUncheckAll
        '
        Me.nlchkCheckUncheckAll.AutoSize = True
        Me.nlchkCheckUncheckAll.BackColor = System.Drawing.Color.Transparent
        Me.nlchkCheckUncheckAll.Checked = True
        Me.nlchkCheckUncheckAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkCheckUncheckAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkCheckUncheckAll.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkCheckUncheckAll.Highlight = False
        Me.nlchkCheckUncheckAll.Location = New System.Drawing.Point(21, 105)
        Me.nlchkCheckUncheckAll.Name = "nlchkCheckUncheckAll"
        Me.nlchkCheckUncheckAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkCheckUncheckAll.Size = New System.Drawing.Size(207, 33)
        Me.nlchkCheckUncheckAll.TabIndex = 76
        Me.nlchkCheckUncheckAll.Text = "Check All"
        Me.nlchkCheckUncheckAll.UseVisualStyleBackColor = False
        '
        'uctGridImport
        '
        Me.uctGridImport.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.uctGridImport.AutoSize = False
        Me.uctGridImport.BackColor = System.Drawing.Color.White
        Me.uctGridImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.uctGridImport.ForeColor = System.Drawing.Color.Black
        Me.uctGridImport.Location = New System.Drawing.Point(18, 144)
        Me.uctGridImport.Name = "uctGridImport"
        Me.uctGridImport.Size = New System.Drawing.Size(767, 393)
        Me.uctGridImport.TabIndex = 75
        Me.uctGridImport.usrAdvanced = ""
        Me.uctGridImport.usrAllowColumnSort = False
        Me.uctGridImport.usrAllowMultiSelect = False
        Me.uctGridImport.usrAllowRowDrag = False
        Me.uctGridImport.usrColHeaderHeight = 35
        Me.uctGridImport.usrColWidthIsPercentage = True
        Me.uctGridImport.usrFrozenColumnCount = 0
        Me.uctGridImport.usrIncludeCommasInNumericValues = False
        Me.uctGridImport.usrRowHeaderWidth = 0
        Me.uctGridImport.usrRowHeight = 35
        Me.uctGridImport.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.uctGridImport.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nbtImport
        '
        Me.nbtImport.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.nbtImport.FlatAppearance.BorderSize = 0
        Me.nbtImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtImport.Highlight = True
        Me.nbtImport.InvertBorder = False
        Me.nbtImport.Location = New System.Drawing.Point(656, 543)
        Me.nbtImport.Name = "nbtImport"
        Me.nbtImport.OverrideButtonColours = False
        Me.nbtImport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtImport.Size = New System.Drawing.Size(115, 33)
        Me.nbtImport.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtImport.TabIndex = 74
        Me.nbtImport.Text = "Import"
        Me.nbtImport.UseVisualStyleBackColor = False
        Me.nbtImport.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = False
        Me.nbtCancel.Location = New System.Drawing.Point(535, 543)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtCancel.TabIndex = 73
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = StringResources2.StringTable.GetMessageText(871472)
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'frmNewLookImportDepartmentsAndRoles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.nlchkSortByName)
        Me.Controls.Add(Me.nlchkCheckUncheckAll)
        Me.Controls.Add(Me.uctGridImport)
        Me.Controls.Add(Me.nbtImport)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookImportDepartmentsAndRoles"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import Departments and Roles from Payroll"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nbtImport As NewButton
    Friend WithEvents uctGridImport As NewuctGrid
    Friend WithEvents nlchkCheckUncheckAll As NewCheckBox
    Friend WithEvents nlchkSortByName As NewCheckBox

    Private _userSettings As ObsaTo.Core.UserSettings
    Private _centralUserSettings As ObsaTo.Core.UserSettings
    Private AppSettings As clGarviDexSettings
    Private _myobSettings As clGlobalSettings.MyobSettings
End Class
End Namespace
