Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportGenSampleCollector
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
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
        Me.pnlDates = New System.Windows.Forms.Panel
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker
        Me.dtpStart = New System.Windows.Forms.DateTimePicker
        Me.lblenddate = New System.Windows.Forms.Label
        Me.lblstartdate = New System.Windows.Forms.Label
        Me.pnlVariance = New System.Windows.Forms.Panel
        Me.uchkShowVariances = New WelroDex.uctGroupCheck
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtthreshold = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkRVP = New System.Windows.Forms.CheckBox
        Me.chkrvc = New System.Windows.Forms.CheckBox
        Me.chkcvp = New System.Windows.Forms.CheckBox
        Me.pnlSites = New System.Windows.Forms.Panel
        Me.grdSiteList = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.chkToggle = New System.Windows.Forms.CheckBox
        Me.pnlWelcome = New System.Windows.Forms.Panel
        Me.lblwelcome = New System.Windows.Forms.Label
        Me.pnlDates.SuspendLayout()
        Me.pnlVariance.SuspendLayout()
        Me.uchkShowVariances.SuspendLayout()
        Me.pnlSites.SuspendLayout()
        CType(Me.grdSiteList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlWelcome.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDates
        '
        Me.pnlDates.Controls.Add(Me.dtpEnd)
        Me.pnlDates.Controls.Add(Me.dtpStart)
        Me.pnlDates.Controls.Add(Me.lblenddate)
        Me.pnlDates.Controls.Add(Me.lblstartdate)
        Me.pnlDates.Location = New System.Drawing.Point(13, 13)
        Me.pnlDates.Name = "pnlDates"
        Me.pnlDates.Size = New System.Drawing.Size(272, 135)
        Me.pnlDates.TabIndex = 0
        '
        'dtpEnd
        '
        Me.dtpEnd.Location = New System.Drawing.Point(9, 84)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(200, 20)
        Me.dtpEnd.TabIndex = 7
        '
        'dtpStart
        '
        Me.dtpStart.Location = New System.Drawing.Point(6, 26)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(200, 20)
        Me.dtpStart.TabIndex = 6
        '
        'lblenddate
        '
        Me.lblenddate.AutoSize = True
        Me.lblenddate.Location = New System.Drawing.Point(6, 68)
        Me.lblenddate.Name = "lblenddate"
        Me.lblenddate.Size = New System.Drawing.Size(80, 13)
        Me.lblenddate.TabIndex = 5
        Me.lblenddate.Text = "End date:"
        '
        'lblstartdate
        '
        Me.lblstartdate.AutoSize = True
        Me.lblstartdate.Location = New System.Drawing.Point(3, 9)
        Me.lblstartdate.Name = "lblstartdate"
        Me.lblstartdate.Size = New System.Drawing.Size(83, 13)
        Me.lblstartdate.TabIndex = 4
        Me.lblstartdate.Text = "Start date:"
        '
        'pnlVariance
        '
        Me.pnlVariance.Controls.Add(Me.uchkShowVariances)
        Me.pnlVariance.Location = New System.Drawing.Point(13, 154)
        Me.pnlVariance.Name = "pnlVariance"
        Me.pnlVariance.Size = New System.Drawing.Size(448, 106)
        Me.pnlVariance.TabIndex = 1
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
        Me.uchkShowVariances.Location = New System.Drawing.Point(6, 3)
        Me.uchkShowVariances.Name = "uchkShowVariances"
        Me.uchkShowVariances.Size = New System.Drawing.Size(404, 89)
        Me.uchkShowVariances.TabIndex = 28
        Me.uchkShowVariances.Text = "Show Variances"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(311, 51)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(28, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "mins"
        '
        'txtthreshold
        '
        Me.txtthreshold.Location = New System.Drawing.Point(271, 47)
        Me.txtthreshold.Name = "txtthreshold"
        Me.txtthreshold.Size = New System.Drawing.Size(34, 20)
        Me.txtthreshold.TabIndex = 9
        Me.txtthreshold.Text = "10"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(193, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Show variances greater than: "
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
        Me.chkRVP.Text = "Show clock-in variances between"
        Me.chkRVP.UseVisualStyleBackColor = True
        '
        'chkrvc
        '
        Me.chkrvc.AutoSize = True
        Me.chkrvc.Checked = True
        Me.chkrvc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkrvc.Location = New System.Drawing.Point(196, 23)
        Me.chkrvc.Name = "chkrvc"
        Me.chkrvc.Size = New System.Drawing.Size(179, 17)
        Me.chkrvc.TabIndex = 6
        Me.chkrvc.Text = "Show Roster vs Clock-In Variances"
        Me.chkrvc.UseVisualStyleBackColor = True
        '
        'chkcvp
        '
        Me.chkcvp.AutoSize = True
        Me.chkcvp.Checked = True
        Me.chkcvp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkcvp.Location = New System.Drawing.Point(10, 47)
        Me.chkcvp.Name = "chkcvp"
        Me.chkcvp.Size = New System.Drawing.Size(176, 17)
        Me.chkcvp.TabIndex = 7
        Me.chkcvp.Text = "Show Clock-In vs Clock-Out Variances"
        Me.chkcvp.UseVisualStyleBackColor = True
        '
        'pnlSites
        '
        Me.pnlSites.Controls.Add(Me.grdSiteList)
        Me.pnlSites.Controls.Add(Me.chkToggle)
        Me.pnlSites.Location = New System.Drawing.Point(13, 266)
        Me.pnlSites.Name = "pnlSites"
        Me.pnlSites.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlSites.Size = New System.Drawing.Size(278, 233)
        Me.pnlSites.TabIndex = 2
        '
        'grdSiteList
        '
        Me.grdSiteList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdSiteList.ColumnInfo = ""
        Me.grdSiteList.Location = New System.Drawing.Point(5, 28)
        Me.grdSiteList.Name = "grdSiteList"
        Me.grdSiteList.Rows.DefaultSize = 19
        Me.grdSiteList.Size = New System.Drawing.Size(268, 199)
        Me.grdSiteList.TabIndex = 0
        Me.grdSiteList.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'chkToggle
        '
        Me.chkToggle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkToggle.AutoSize = True
        Me.chkToggle.Checked = True
        Me.chkToggle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkToggle.Location = New System.Drawing.Point(5, 5)
        Me.chkToggle.Name = "chkToggle"
        Me.chkToggle.Size = New System.Drawing.Size(106, 17)
        Me.chkToggle.TabIndex = 1
        Me.chkToggle.Text = "Select all"
        Me.chkToggle.UseVisualStyleBackColor = True
        '
        'pnlWelcome
        '
        Me.pnlWelcome.Controls.Add(Me.lblwelcome)
        Me.pnlWelcome.Location = New System.Drawing.Point(292, 13)
        Me.pnlWelcome.Name = "pnlWelcome"
        Me.pnlWelcome.Size = New System.Drawing.Size(131, 135)
        Me.pnlWelcome.TabIndex = 3
        '
        'lblwelcome
        '
        Me.lblwelcome.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblwelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblwelcome.Location = New System.Drawing.Point(0, 0)
        Me.lblwelcome.Name = "lblwelcome"
        Me.lblwelcome.Size = New System.Drawing.Size(131, 135)
        Me.lblwelcome.TabIndex = 0
        Me.lblwelcome.Text = ""
        '
        'ReportGenSampleCollector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(477, 511)
        Me.Controls.Add(Me.pnlWelcome)
        Me.Controls.Add(Me.pnlSites)
        Me.Controls.Add(Me.pnlDates)
        Me.Controls.Add(Me.pnlVariance)
        Me.Name = "ReportGenSampleCollector"
        Me.Text = "ReportGenSampleCollector"
        Me.pnlDates.ResumeLayout(False)
        Me.pnlDates.PerformLayout()
        Me.pnlVariance.ResumeLayout(False)
        Me.uchkShowVariances.ResumeLayout(False)
        Me.uchkShowVariances.PerformLayout()
        Me.pnlSites.ResumeLayout(False)
        Me.pnlSites.PerformLayout()
        CType(Me.grdSiteList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlWelcome.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlDates As System.Windows.Forms.Panel
    Friend WithEvents pnlVariance As System.Windows.Forms.Panel
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblenddate As System.Windows.Forms.Label
    Friend WithEvents lblstartdate As System.Windows.Forms.Label
    Friend WithEvents uchkShowVariances As WelroDex.uctGroupCheck
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtthreshold As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkRVP As System.Windows.Forms.CheckBox
    Friend WithEvents chkrvc As System.Windows.Forms.CheckBox
    Friend WithEvents chkcvp As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSites As System.Windows.Forms.Panel
    Friend WithEvents grdSiteList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlWelcome As System.Windows.Forms.Panel
    Friend WithEvents lblwelcome As System.Windows.Forms.Label
    Friend WithEvents chkToggle As System.Windows.Forms.CheckBox
End Class
End Namespace
