Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGLSL
    Inherits WelroDex.frmRGBaseReport

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tpDisplay As C1.Win.C1Command.C1DockingTabPage
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tpDisplay = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkIncludePayrollStaff = New System.Windows.Forms.CheckBox()
        Me.chkNonPayrollStaff = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        Me.chkShowBaseRate = New System.Windows.Forms.CheckBox()
        Me.tpDates = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkincludenostartdate = New System.Windows.Forms.CheckBox()
        Me.lblinfo = New System.Windows.Forms.Label()
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtpStart = New System.Windows.Forms.DateTimePicker()
        Me.lblenddate = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpDisplay.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tpDates.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpDates)
        Me.C1TabControl.Controls.Add(Me.tpDisplay)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpDisplay, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpDates, 0)
        '
        'tpDisplay
        '
        Me.tpDisplay.Controls.Add(Me.chkIncludePayrollStaff)
        Me.tpDisplay.Controls.Add(Me.chkNonPayrollStaff)
        Me.tpDisplay.Controls.Add(Me.GroupBox1)
        Me.tpDisplay.Controls.Add(Me.chkShowBaseRate)
        Me.tpDisplay.Location = New System.Drawing.Point(0, 24)
        Me.tpDisplay.Name = "tpDisplay"
        Me.tpDisplay.Size = New System.Drawing.Size(875, 340)
        Me.tpDisplay.TabIndex = 2
        Me.tpDisplay.Text = "Display Options"
        '
        'chkIncludePayrollStaff
        '
        Me.chkIncludePayrollStaff.AutoSize = True
        Me.chkIncludePayrollStaff.Checked = True
        Me.chkIncludePayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludePayrollStaff.Location = New System.Drawing.Point(28, 47)
        Me.chkIncludePayrollStaff.Name = "chkIncludePayrollStaff"
        Me.chkIncludePayrollStaff.Size = New System.Drawing.Size(122, 19)
        Me.chkIncludePayrollStaff.TabIndex = 9
        Me.chkIncludePayrollStaff.Text = "Include Payroll Staff"
        Me.chkIncludePayrollStaff.UseVisualStyleBackColor = True
        '
        'chkNonPayrollStaff
        '
        Me.chkNonPayrollStaff.AutoSize = True
        Me.chkNonPayrollStaff.Checked = True
        Me.chkNonPayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNonPayrollStaff.Location = New System.Drawing.Point(221, 47)
        Me.chkNonPayrollStaff.Name = "chkNonPayrollStaff"
        Me.chkNonPayrollStaff.Size = New System.Drawing.Size(148, 19)
        Me.chkNonPayrollStaff.TabIndex = 8
        Me.chkNonPayrollStaff.Text = "Include Non Payroll Staff"
        Me.chkNonPayrollStaff.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox1.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 131)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 78)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display Name As"
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(137, 19)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = "Surname,FirstName"
        Me.rdSurnameFirstName.UseVisualStyleBackColor = True
        '
        'rdFirstSurname
        '
        Me.rdFirstSurname.AutoSize = True
        Me.rdFirstSurname.Checked = True
        Me.rdFirstSurname.Location = New System.Drawing.Point(7, 20)
        Me.rdFirstSurname.Name = "rdFirstSurname"
        Me.rdFirstSurname.Size = New System.Drawing.Size(134, 19)
        Me.rdFirstSurname.TabIndex = 0
        Me.rdFirstSurname.TabStop = True
        Me.rdFirstSurname.Text = "FirstName Surname"
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'chkShowBaseRate
        '
        Me.chkShowBaseRate.AutoSize = True
        Me.chkShowBaseRate.Location = New System.Drawing.Point(28, 93)
        Me.chkShowBaseRate.Name = "chkShowBaseRate"
        Me.chkShowBaseRate.Size = New System.Drawing.Size(117, 19)
        Me.chkShowBaseRate.TabIndex = 6
        Me.chkShowBaseRate.Text = "Show Base Rate"
        Me.chkShowBaseRate.UseVisualStyleBackColor = True
        '
        'tpDates
        '
        Me.tpDates.Controls.Add(Me.chkincludenostartdate)
        Me.tpDates.Controls.Add(Me.lblinfo)
        Me.tpDates.Controls.Add(Me.dtpEnd)
        Me.tpDates.Controls.Add(Me.dtpStart)
        Me.tpDates.Controls.Add(Me.lblenddate)
        Me.tpDates.Controls.Add(Me.Label3)
        Me.tpDates.Location = New System.Drawing.Point(0, 24)
        Me.tpDates.Name = "tpDates"
        Me.tpDates.Size = New System.Drawing.Size(875, 340)
        Me.tpDates.TabIndex = 3
        Me.tpDates.Text = "Dates"
        '
        'chkincludenostartdate
        '
        Me.chkincludenostartdate.AutoSize = True
        Me.chkincludenostartdate.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkincludenostartdate.Location = New System.Drawing.Point(31, 204)
        Me.chkincludenostartdate.Name = "chkincludenostartdate"
        Me.chkincludenostartdate.Size = New System.Drawing.Size(629, 21)
        Me.chkincludenostartdate.TabIndex = 20
        Me.chkincludenostartdate.Text = "Include Employee with no Start Date (e.g.- if the employee was not given a Start " & _
            "Date then include them as being present from the beginning of time)"
        Me.chkincludenostartdate.UseVisualStyleBackColor = True
        '
        'lblinfo
        '
        Me.lblinfo.AutoSize = True
        Me.lblinfo.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblinfo.Location = New System.Drawing.Point(25, 25)
        Me.lblinfo.Name = "lblinfo"
        Me.lblinfo.Size = New System.Drawing.Size(528, 51)
        Me.lblinfo.TabIndex = 19
        Me.lblinfo.Text = "Employees are listed when a service milestone falls within the dates below."
        '
        'dtpEnd
        '
        Me.dtpEnd.Location = New System.Drawing.Point(31, 159)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(200, 20)
        Me.dtpEnd.TabIndex = 18
        '
        'dtpStart
        '
        Me.dtpStart.Location = New System.Drawing.Point(31, 114)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(200, 20)
        Me.dtpStart.TabIndex = 17
        '
        'lblenddate
        '
        Me.lblenddate.AutoSize = True
        Me.lblenddate.Location = New System.Drawing.Point(28, 137)
        Me.lblenddate.Name = "lblenddate"
        Me.lblenddate.Size = New System.Drawing.Size(28, 15)
        Me.lblenddate.TabIndex = 16
        Me.lblenddate.Text = "Include Employees Employed up to"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(25, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(237, 17)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Employees Present From"
        '
        'frmRGLSL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(875, 498)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Name = "frmRGLSL"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpDisplay.ResumeLayout(False)
        Me.tpDisplay.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tpDates.ResumeLayout(False)
        Me.tpDates.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkIncludePayrollStaff As System.Windows.Forms.CheckBox
    Friend WithEvents chkNonPayrollStaff As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowBaseRate As System.Windows.Forms.CheckBox
    Friend WithEvents tpDates As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkincludenostartdate As System.Windows.Forms.CheckBox
    Friend WithEvents lblinfo As System.Windows.Forms.Label
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblenddate As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace
