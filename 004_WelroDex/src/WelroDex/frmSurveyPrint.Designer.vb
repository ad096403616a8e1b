Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSurveyPrint
    Inherits System.Windows.Forms.Form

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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbsurveys = New System.Windows.Forms.ComboBox()
        Me.dtToDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtFromDate = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnltop = New System.Windows.Forms.Panel()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.pnlbuttons = New System.Windows.Forms.Panel()
        Me.btnEmailResponses = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grdAnswers = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.chkGroupBySRDate = New System.Windows.Forms.CheckBox()
        Me.pnltop.SuspendLayout()
        Me.pnlbuttons.SuspendLayout()
        CType(Me.grdAnswers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Survey:"
        '
        'cmbsurveys
        '
        Me.cmbsurveys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbsurveys.FormattingEnabled = True
        Me.cmbsurveys.Location = New System.Drawing.Point(17, 29)
        Me.cmbsurveys.Name = "cmbsurveys"
        Me.cmbsurveys.Size = New System.Drawing.Size(356, 21)
        Me.cmbsurveys.TabIndex = 1
        '
        'dtToDate
        '
        Me.dtToDate.Location = New System.Drawing.Point(243, 81)
        Me.dtToDate.Name = "dtToDate"
        Me.dtToDate.Size = New System.Drawing.Size(200, 20)
        Me.dtToDate.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(240, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "To Date"
        '
        'dtFromDate
        '
        Me.dtFromDate.Location = New System.Drawing.Point(21, 81)
        Me.dtFromDate.Name = "dtFromDate"
        Me.dtFromDate.Size = New System.Drawing.Size(200, 20)
        Me.dtFromDate.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "From Date"
        '
        'pnltop
        '
        Me.pnltop.Controls.Add(Me.chkGroupBySRDate)
        Me.pnltop.Controls.Add(Me.btnRefresh)
        Me.pnltop.Controls.Add(Me.Label1)
        Me.pnltop.Controls.Add(Me.dtToDate)
        Me.pnltop.Controls.Add(Me.cmbsurveys)
        Me.pnltop.Controls.Add(Me.Label2)
        Me.pnltop.Controls.Add(Me.Label3)
        Me.pnltop.Controls.Add(Me.dtFromDate)
        Me.pnltop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltop.Location = New System.Drawing.Point(0, 0)
        Me.pnltop.Name = "pnltop"
        Me.pnltop.Size = New System.Drawing.Size(800, 139)
        Me.pnltop.TabIndex = 10
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(492, 81)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 10
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'pnlbuttons
        '
        Me.pnlbuttons.Controls.Add(Me.btnEmailResponses)
        Me.pnlbuttons.Controls.Add(Me.btnExport)
        Me.pnlbuttons.Controls.Add(Me.btnPrint)
        Me.pnlbuttons.Controls.Add(Me.btnClose)
        Me.pnlbuttons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlbuttons.Location = New System.Drawing.Point(0, 401)
        Me.pnlbuttons.Name = "pnlbuttons"
        Me.pnlbuttons.Size = New System.Drawing.Size(800, 49)
        Me.pnlbuttons.TabIndex = 11
        '
        'btnEmailResponses
        '
        Me.btnEmailResponses.Location = New System.Drawing.Point(386, 14)
        Me.btnEmailResponses.Name = "btnEmailResponses"
        Me.btnEmailResponses.Size = New System.Drawing.Size(113, 23)
        Me.btnEmailResponses.TabIndex = 3
        Me.btnEmailResponses.Text = "Email"
        Me.btnEmailResponses.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(531, 14)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 2
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(622, 14)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 1
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(713, 14)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grdAnswers
        '
        Me.grdAnswers.AllowEditing = False
        Me.grdAnswers.ColumnInfo = ""
        Me.grdAnswers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdAnswers.Location = New System.Drawing.Point(0, 139)
        Me.grdAnswers.Name = "grdAnswers"
        Me.grdAnswers.Rows.DefaultSize = 19
        Me.grdAnswers.Size = New System.Drawing.Size(800, 262)
        Me.grdAnswers.TabIndex = 12
        Me.grdAnswers.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'chkGroupBySRDate
        '
        Me.chkGroupBySRDate.AutoSize = True
        Me.chkGroupBySRDate.Location = New System.Drawing.Point(21, 108)
        Me.chkGroupBySRDate.Name = "chkGroupBySRDate"
        Me.chkGroupBySRDate.Size = New System.Drawing.Size(200, 17)
        Me.chkGroupBySRDate.TabIndex = 11
        Me.chkGroupBySRDate.Text = "Group Answers by Submitted Date"
        Me.chkGroupBySRDate.UseVisualStyleBackColor = True
        '
        'frmSurveyPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.grdAnswers)
        Me.Controls.Add(Me.pnlbuttons)
        Me.Controls.Add(Me.pnltop)
        Me.Name = "frmSurveyPrint"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Survey Reporting"
        Me.pnltop.ResumeLayout(False)
        Me.pnltop.PerformLayout()
        Me.pnlbuttons.ResumeLayout(False)
        CType(Me.grdAnswers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents cmbsurveys As System.Windows.Forms.ComboBox
    Protected WithEvents dtToDate As System.Windows.Forms.DateTimePicker
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents dtFromDate As System.Windows.Forms.DateTimePicker
    Protected WithEvents Label3 As System.Windows.Forms.Label
    Protected WithEvents pnltop As System.Windows.Forms.Panel
    Protected WithEvents btnRefresh As System.Windows.Forms.Button
    Protected WithEvents pnlbuttons As System.Windows.Forms.Panel
    Protected WithEvents btnExport As System.Windows.Forms.Button
    Protected WithEvents btnPrint As System.Windows.Forms.Button
    Protected WithEvents btnClose As System.Windows.Forms.Button
    Protected WithEvents grdAnswers As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnEmailResponses As System.Windows.Forms.Button
    Friend WithEvents chkGroupBySRDate As System.Windows.Forms.CheckBox
End Class
End Namespace
