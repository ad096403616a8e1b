Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdminPrintClock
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkShowPaid = New System.Windows.Forms.CheckBox()
        Me.chkAdjustStart = New System.Windows.Forms.CheckBox()
        Me.chkShowTerminated = New System.Windows.Forms.CheckBox()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.cboStaff = New uctSortedCombo()
        Me.optAll = New uctGroupOption()
        Me.optBetween = New uctGroupOption()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.cboLocations = New uctSortedCombo()
        Me.optBetween.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(38, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = ""
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(186, 296)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(267, 296)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkShowPaid
        '
        Me.chkShowPaid.AutoSize = True
        Me.chkShowPaid.Location = New System.Drawing.Point(34, 234)
        Me.chkShowPaid.Name = "chkShowPaid"
        Me.chkShowPaid.Size = New System.Drawing.Size(208, 17)
        Me.chkShowPaid.TabIndex = 5
        Me.chkShowPaid.Text = "Show Paid Amount"
        Me.chkShowPaid.UseVisualStyleBackColor = True
        '
        'chkAdjustStart
        '
        Me.chkAdjustStart.AutoSize = True
        Me.chkAdjustStart.Location = New System.Drawing.Point(34, 257)
        Me.chkAdjustStart.Name = "chkAdjustStart"
        Me.chkAdjustStart.Size = New System.Drawing.Size(242, 17)
        Me.chkAdjustStart.TabIndex = 6
        Me.chkAdjustStart.Text = "Adjust Start Time"
        Me.chkAdjustStart.UseVisualStyleBackColor = True
        '
        'chkShowTerminated
        '
        Me.chkShowTerminated.AutoSize = True
        Me.chkShowTerminated.Location = New System.Drawing.Point(118, 74)
        Me.chkShowTerminated.Name = "chkShowTerminated"
        Me.chkShowTerminated.Size = New System.Drawing.Size(158, 17)
        Me.chkShowTerminated.TabIndex = 35
        Me.chkShowTerminated.Text = "Show Terminated Staff"
        Me.chkShowTerminated.UseVisualStyleBackColor = True
        '
        'lblLocation
        '
        Me.lblLocation.AutoSize = True
        Me.lblLocation.Location = New System.Drawing.Point(56, 16)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(51, 13)
        Me.lblLocation.TabIndex = 37
        Me.lblLocation.Text = "Location"
        '
        'cboStaff
        '
        Me.cboStaff.Location = New System.Drawing.Point(117, 42)
        Me.cboStaff.Margin = New System.Windows.Forms.Padding(4)
        Me.cboStaff.MaximumSize = New System.Drawing.Size(500, 21)
        Me.cboStaff.MinimumSize = New System.Drawing.Size(20, 21)
        Me.cboStaff.Name = "cboStaff"
        Me.cboStaff.Size = New System.Drawing.Size(159, 21)
        Me.cboStaff.SortReverse = False
        Me.cboStaff.SortType = uctSortedCombo.SortTypes.STRING_SORT
        Me.cboStaff.TabIndex = 0
        '
        'optAll
        '
        Me.optAll.Checked = True
        Me.optAll.HideContainer = True
        Me.optAll.Location = New System.Drawing.Point(34, 97)
        Me.optAll.Margin = New System.Windows.Forms.Padding(4)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(123, 17)
        Me.optAll.TabIndex = 1
        Me.optAll.Text = "All"
        '
        'optBetween
        '
        Me.optBetween.Checked = False
        Me.optBetween.Controls.Add(Me.Label2)
        Me.optBetween.Controls.Add(Me.dtpTo)
        Me.optBetween.Controls.Add(Me.Label1)
        Me.optBetween.Controls.Add(Me.dtpFrom)
        Me.optBetween.HideContainer = False
        Me.optBetween.Location = New System.Drawing.Point(34, 131)
        Me.optBetween.Margin = New System.Windows.Forms.Padding(4)
        Me.optBetween.Name = "optBetween"
        Me.optBetween.Size = New System.Drawing.Size(287, 84)
        Me.optBetween.TabIndex = 2
        Me.optBetween.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(32, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = ""
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(61, 50)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(200, 20)
        Me.dtpTo.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = ""
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(61, 24)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(200, 20)
        Me.dtpFrom.TabIndex = 3
        '
        'cboLocations
        '
        Me.cboLocations.Location = New System.Drawing.Point(117, 13)
        Me.cboLocations.Margin = New System.Windows.Forms.Padding(4)
        Me.cboLocations.MaximumSize = New System.Drawing.Size(500, 21)
        Me.cboLocations.MinimumSize = New System.Drawing.Size(20, 21)
        Me.cboLocations.Name = "cboLocations"
        Me.cboLocations.Size = New System.Drawing.Size(159, 21)
        Me.cboLocations.SortReverse = False
        Me.cboLocations.SortType = uctSortedCombo.SortTypes.STRING_SORT
        Me.cboLocations.TabIndex = 38
        '
        'frmAdminPrintClock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 339)
        Me.ControlBox = False
        Me.Controls.Add(Me.cboLocations)
        Me.Controls.Add(Me.lblLocation)
        Me.Controls.Add(Me.chkShowTerminated)
        Me.Controls.Add(Me.chkAdjustStart)
        Me.Controls.Add(Me.chkShowPaid)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cboStaff)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.optAll)
        Me.Controls.Add(Me.optBetween)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdminPrintClock"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.optBetween.ResumeLayout(False)
        Me.optBetween.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents optBetween As uctGroupOption
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optAll As uctGroupOption
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboStaff As uctSortedCombo
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkShowPaid As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdjustStart As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowTerminated As System.Windows.Forms.CheckBox
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents cboLocations As uctSortedCombo
End Class
End Namespace
