' Lays out the exception report window: date pickers and action buttons across the top, a
' variance-options group below them, and a split container with the site grid on the left and the
' exceptions grid on the right. InitializeComponent suspends layout and begins grid initialization
' before setting properties, then reverses both so controls are laid out once.
Namespace WelroDex
Partial Public Class frmExceptionReport
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.grdExceptions = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.butRefresh = New System.Windows.Forms.Button
        Me.butPrint = New System.Windows.Forms.Button
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.grdsites = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkSelSites = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmbStaffList = New System.Windows.Forms.ComboBox
        Me.chkexpstaff = New System.Windows.Forms.CheckBox
        Me.chkExpSite = New System.Windows.Forms.CheckBox
        Me.butClose = New System.Windows.Forms.Button
        Me.uchkShowVariances = New WelroDex.uctGroupCheck
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtthreshold = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkRVP = New System.Windows.Forms.CheckBox
        Me.chkrvc = New System.Windows.Forms.CheckBox
        Me.chkcvp = New System.Windows.Forms.CheckBox
        Me.butSaveToXL = New System.Windows.Forms.Button
        CType(Me.grdExceptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdsites, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.uchkShowVariances.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtpStartDate
        '
        Me.dtpStartDate.Location = New System.Drawing.Point(20, 52)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpStartDate.TabIndex = 0
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(237, 52)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpEndDate.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "From"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(229, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "To date:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(252, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Select Sites from here"
        '
        'grdExceptions
        '
        Me.grdExceptions.AllowEditing = False
        Me.grdExceptions.AllowFiltering = True
        Me.grdExceptions.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdExceptions.ColumnInfo = ""
        Me.grdExceptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdExceptions.Location = New System.Drawing.Point(0, 38)
        Me.grdExceptions.Name = "grdExceptions"
        Me.grdExceptions.Rows.DefaultSize = 19
        Me.grdExceptions.Size = New System.Drawing.Size(596, 370)
        Me.grdExceptions.TabIndex = 8
        Me.grdExceptions.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'butRefresh
        '
        Me.butRefresh.Location = New System.Drawing.Point(452, 50)
        Me.butRefresh.Name = "butRefresh"
        Me.butRefresh.Size = New System.Drawing.Size(75, 23)
        Me.butRefresh.TabIndex = 9
        Me.butRefresh.Text = ""
        Me.butRefresh.UseVisualStyleBackColor = True
        '
        'butPrint
        '
        Me.butPrint.Location = New System.Drawing.Point(545, 50)
        Me.butPrint.Name = "butPrint"
        Me.butPrint.Size = New System.Drawing.Size(75, 23)
        Me.butPrint.TabIndex = 10
        Me.butPrint.Text = ""
        Me.butPrint.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(18, 142)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdsites)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdExceptions)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(851, 408)
        Me.SplitContainer1.SplitterDistance = 251
        Me.SplitContainer1.TabIndex = 13
        '
        'grdsites
        '
        Me.grdsites.AllowEditing = False
        Me.grdsites.AllowFiltering = True
        Me.grdsites.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdsites.ColumnInfo = ""
        Me.grdsites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdsites.Location = New System.Drawing.Point(0, 38)
        Me.grdsites.Name = "grdsites"
        Me.grdsites.Rows.DefaultSize = 19
        Me.grdsites.Size = New System.Drawing.Size(251, 370)
        Me.grdsites.TabIndex = 9
        Me.grdsites.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkSelSites)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(251, 38)
        Me.Panel1.TabIndex = 10
        '
        'chkSelSites
        '
        Me.chkSelSites.AutoSize = True
        Me.chkSelSites.Checked = True
        Me.chkSelSites.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelSites.Location = New System.Drawing.Point(3, 10)
        Me.chkSelSites.Name = "chkSelSites"
        Me.chkSelSites.Size = New System.Drawing.Size(85, 17)
        Me.chkSelSites.TabIndex = 6
        Me.chkSelSites.Text = "Selected Sites"
        Me.chkSelSites.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.cmbStaffList)
        Me.Panel2.Controls.Add(Me.chkexpstaff)
        Me.Panel2.Controls.Add(Me.chkExpSite)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(596, 38)
        Me.Panel2.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(269, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Period"
        '
        'cmbStaffList
        '
        Me.cmbStaffList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStaffList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbStaffList.FormattingEnabled = True
        Me.cmbStaffList.Location = New System.Drawing.Point(384, 8)
        Me.cmbStaffList.Name = "cmbStaffList"
        Me.cmbStaffList.Size = New System.Drawing.Size(190, 21)
        Me.cmbStaffList.TabIndex = 10
        '
        'chkexpstaff
        '
        Me.chkexpstaff.AutoSize = True
        Me.chkexpstaff.Location = New System.Drawing.Point(134, 10)
        Me.chkexpstaff.Name = "chkexpstaff"
        Me.chkexpstaff.Size = New System.Drawing.Size(123, 17)
        Me.chkexpstaff.TabIndex = 7
        Me.chkexpstaff.Text = "Expand Staff"
        Me.chkexpstaff.UseVisualStyleBackColor = True
        '
        'chkExpSite
        '
        Me.chkExpSite.AutoSize = True
        Me.chkExpSite.Checked = True
        Me.chkExpSite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExpSite.Location = New System.Drawing.Point(7, 10)
        Me.chkExpSite.Name = "chkExpSite"
        Me.chkExpSite.Size = New System.Drawing.Size(124, 17)
        Me.chkExpSite.TabIndex = 6
        Me.chkExpSite.Text = "Expand Site"
        Me.chkExpSite.UseVisualStyleBackColor = True
        '
        'butClose
        '
        Me.butClose.Location = New System.Drawing.Point(737, 49)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 23)
        Me.butClose.TabIndex = 14
        Me.butClose.Text = ""
        Me.butClose.UseVisualStyleBackColor = True
        '
        'uchkShowVariances
        '
        Me.uchkShowVariances.Controls.Add(Me.Label5)
        Me.uchkShowVariances.Controls.Add(Me.txtthreshold)
        Me.uchkShowVariances.Controls.Add(Me.Label4)
        Me.uchkShowVariances.Controls.Add(Me.chkRVP)
        Me.uchkShowVariances.Controls.Add(Me.chkrvc)
        Me.uchkShowVariances.Controls.Add(Me.chkcvp)
        Me.uchkShowVariances.HideContainer = False
        Me.uchkShowVariances.Location = New System.Drawing.Point(18, 79)
        Me.uchkShowVariances.Name = "uchkShowVariances"
        Me.uchkShowVariances.Size = New System.Drawing.Size(754, 57)
        Me.uchkShowVariances.TabIndex = 12
        Me.uchkShowVariances.Text = ""
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(703, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(28, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "% Threshold:"
        '
        'txtthreshold
        '
        Me.txtthreshold.Location = New System.Drawing.Point(663, 23)
        Me.txtthreshold.Name = "txtthreshold"
        Me.txtthreshold.Size = New System.Drawing.Size(34, 20)
        Me.txtthreshold.TabIndex = 9
        Me.txtthreshold.Text = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(585, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Selected Sites"
        '
        'chkRVP
        '
        Me.chkRVP.AutoSize = True
        Me.chkRVP.Checked = True
        Me.chkRVP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRVP.Location = New System.Drawing.Point(10, 24)
        Me.chkRVP.Name = "chkRVP"
        Me.chkRVP.Size = New System.Drawing.Size(180, 17)
        Me.chkRVP.TabIndex = 5
        Me.chkRVP.Text = "Recalculated Variance Percentage"
        Me.chkRVP.UseVisualStyleBackColor = True
        '
        'chkrvc
        '
        Me.chkrvc.AutoSize = True
        Me.chkrvc.Checked = True
        Me.chkrvc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkrvc.Location = New System.Drawing.Point(379, 24)
        Me.chkrvc.Name = "chkrvc"
        Me.chkrvc.Size = New System.Drawing.Size(179, 17)
        Me.chkrvc.TabIndex = 6
        Me.chkrvc.Text = "Cal. Var. Date"
        Me.chkrvc.UseVisualStyleBackColor = True
        '
        'chkcvp
        '
        Me.chkcvp.AutoSize = True
        Me.chkcvp.Checked = True
        Me.chkcvp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkcvp.Location = New System.Drawing.Point(199, 24)
        Me.chkcvp.Name = "chkcvp"
        Me.chkcvp.Size = New System.Drawing.Size(176, 17)
        Me.chkcvp.TabIndex = 7
        Me.chkcvp.Text = "Comp. Variance"
        Me.chkcvp.UseVisualStyleBackColor = True
        '
        'butSaveToXL
        '
        Me.butSaveToXL.Location = New System.Drawing.Point(638, 50)
        Me.butSaveToXL.Name = "butSaveToXL"
        Me.butSaveToXL.Size = New System.Drawing.Size(75, 23)
        Me.butSaveToXL.TabIndex = 15
        Me.butSaveToXL.Text = ""
        Me.butSaveToXL.UseVisualStyleBackColor = True
        '
        'frmExceptionReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(881, 562)
        Me.Controls.Add(Me.butSaveToXL)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.uchkShowVariances)
        Me.Controls.Add(Me.butPrint)
        Me.Controls.Add(Me.butRefresh)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpEndDate)
        Me.Controls.Add(Me.dtpStartDate)
        Me.DoubleBuffered = True
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmExceptionReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ""
        CType(Me.grdExceptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdsites, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.uchkShowVariances.ResumeLayout(False)
        Me.uchkShowVariances.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents grdExceptions As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents butRefresh As System.Windows.Forms.Button
    Friend WithEvents butPrint As System.Windows.Forms.Button
    ''' <summary>
    ''' Panel1 with the site grid is fixed, so resizing the form widens only the exceptions side.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grdsites As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmbStaffList As System.Windows.Forms.ComboBox
    Friend WithEvents chkexpstaff As System.Windows.Forms.CheckBox
    Friend WithEvents chkExpSite As System.Windows.Forms.CheckBox
    Friend WithEvents butClose As System.Windows.Forms.Button
    ''' <summary>
    ''' Holds the three variance check boxes, all checked by default, and the threshold box, which
    ''' starts empty.
    ''' </summary>
    Friend WithEvents uchkShowVariances As WelroDex.uctGroupCheck
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtthreshold As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkRVP As System.Windows.Forms.CheckBox
    Friend WithEvents chkrvc As System.Windows.Forms.CheckBox
    Friend WithEvents chkcvp As System.Windows.Forms.CheckBox
    Friend WithEvents butSaveToXL As System.Windows.Forms.Button

End Class
End Namespace
