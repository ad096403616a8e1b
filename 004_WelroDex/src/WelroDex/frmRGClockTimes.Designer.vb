Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGClockTimes
    Inherits WelroDex.frmRGBaseReport

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRGClockTimes))
        Me.tpSelection = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkMobileDeviceID = New System.Windows.Forms.CheckBox()
        Me.chkShowDailyNotes = New System.Windows.Forms.CheckBox()
        Me.chkDecodeGPS = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkMobileClockinout = New System.Windows.Forms.CheckBox()
        Me.chkNormalClockinout = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpSelection.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpSelection)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.SelectedIndex = 1
        Me.C1TabControl.Size = New System.Drawing.Size(869, 289)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = CType(3, C1.Win.C1Command.VisualStyle)
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpSelection, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(869, 265)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(869, 50)
        '
        'tpSelection
        '
        Me.tpSelection.Controls.Add(Me.chkMobileDeviceID)
        Me.tpSelection.Controls.Add(Me.chkShowDailyNotes)
        Me.tpSelection.Controls.Add(Me.chkDecodeGPS)
        Me.tpSelection.Controls.Add(Me.GroupBox1)
        Me.tpSelection.Controls.Add(Me.GroupBox2)
        Me.tpSelection.Location = New System.Drawing.Point(0, 24)
        Me.tpSelection.Name = "tpSelection"
        Me.tpSelection.Size = New System.Drawing.Size(869, 265)
        Me.tpSelection.TabIndex = 2
        Me.tpSelection.Text = StringTable.StringTable.GetMessageText(548092)
        '
        'chkMobileDeviceID
        '
        Me.chkMobileDeviceID.AutoSize = True
        Me.chkMobileDeviceID.Location = New System.Drawing.Point(365, 22)
        Me.chkMobileDeviceID.Name = "chkMobileDeviceID"
        Me.chkMobileDeviceID.Size = New System.Drawing.Size(395, 121)
        Me.chkMobileDeviceID.TabIndex = 20
        Me.chkMobileDeviceID.Text = resources.GetString(StringTable.StringTable.GetMessageText(554986))
        Me.chkMobileDeviceID.UseVisualStyleBackColor = True
        '
        'chkShowDailyNotes
        '
        Me.chkShowDailyNotes.AutoSize = True
        Me.chkShowDailyNotes.Location = New System.Drawing.Point(29, 280)
        Me.chkShowDailyNotes.Name = "chkShowDailyNotes"
        Me.chkShowDailyNotes.Size = New System.Drawing.Size(344, 17)
        Me.chkShowDailyNotes.TabIndex = 19
        Me.chkShowDailyNotes.Text = StringTable.StringTable.GetMessageText(555072)
        Me.chkShowDailyNotes.UseVisualStyleBackColor = True
        '
        'chkDecodeGPS
        '
        Me.chkDecodeGPS.AutoSize = True
        Me.chkDecodeGPS.Checked = True
        Me.chkDecodeGPS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDecodeGPS.Location = New System.Drawing.Point(29, 236)
        Me.chkDecodeGPS.Name = "chkDecodeGPS"
        Me.chkDecodeGPS.Size = New System.Drawing.Size(217, 17)
        Me.chkDecodeGPS.TabIndex = 18
        Me.chkDecodeGPS.Text = StringTable.StringTable.GetMessageText(555238)
        Me.chkDecodeGPS.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkMobileClockinout)
        Me.GroupBox1.Controls.Add(Me.chkNormalClockinout)
        Me.GroupBox1.Location = New System.Drawing.Point(29, 22)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 87)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = StringTable.StringTable.GetMessageText(555316)
        '
        'chkMobileClockinout
        '
        Me.chkMobileClockinout.AutoSize = True
        Me.chkMobileClockinout.Checked = True
        Me.chkMobileClockinout.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMobileClockinout.Location = New System.Drawing.Point(17, 52)
        Me.chkMobileClockinout.Name = "chkMobileClockinout"
        Me.chkMobileClockinout.Size = New System.Drawing.Size(121, 17)
        Me.chkMobileClockinout.TabIndex = 1
        Me.chkMobileClockinout.Text = StringTable.StringTable.GetMessageText(555402)
        Me.chkMobileClockinout.UseVisualStyleBackColor = True
        '
        'chkNormalClockinout
        '
        Me.chkNormalClockinout.AutoSize = True
        Me.chkNormalClockinout.Checked = True
        Me.chkNormalClockinout.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNormalClockinout.Location = New System.Drawing.Point(17, 27)
        Me.chkNormalClockinout.Name = "chkNormalClockinout"
        Me.chkNormalClockinout.Size = New System.Drawing.Size(123, 17)
        Me.chkNormalClockinout.TabIndex = 0
        Me.chkNormalClockinout.Text = StringTable.StringTable.GetMessageText(555486)
        Me.chkNormalClockinout.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox2.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox2.Location = New System.Drawing.Point(29, 125)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 78)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Staff Name"
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = "Surname, First Name"
        Me.rdSurnameFirstName.UseVisualStyleBackColor = True
        '
        'rdFirstSurname
        '
        Me.rdFirstSurname.AutoSize = True
        Me.rdFirstSurname.Checked = True
        Me.rdFirstSurname.Location = New System.Drawing.Point(7, 20)
        Me.rdFirstSurname.Name = "rdFirstSurname"
        Me.rdFirstSurname.Size = New System.Drawing.Size(115, 17)
        Me.rdFirstSurname.TabIndex = 0
        Me.rdFirstSurname.TabStop = True
        Me.rdFirstSurname.Text = "First Name Surname"
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'frmRGClockTimes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(869, 491)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmRGClockTimes"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpSelection.ResumeLayout(False)
        Me.tpSelection.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tpSelection As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkMobileClockinout As System.Windows.Forms.CheckBox
    Friend WithEvents chkNormalClockinout As System.Windows.Forms.CheckBox
    Friend WithEvents chkDecodeGPS As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowDailyNotes As System.Windows.Forms.CheckBox
    Friend WithEvents chkMobileDeviceID As System.Windows.Forms.CheckBox
End Class
End Namespace
