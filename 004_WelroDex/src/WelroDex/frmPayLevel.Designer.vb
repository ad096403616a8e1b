Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPayLevel
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPayLevel))
        Me.grpCurrent = New System.Windows.Forms.GroupBox
        Me._grdCurrent = New WelroDex.uctGrid
        Me.chkFuture = New WelroDex.uctGroupCheck
        Me.grdFuture = New WelroDex.uctGrid
        Me.dtpChangeDate = New System.Windows.Forms.DateTimePicker
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.grpOverride = New System.Windows.Forms.GroupBox
        Me.lvwOverride = New System.Windows.Forms.ListView
        Me.btnPrint = New System.Windows.Forms.Button
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.grpCurrent.SuspendLayout()
        Me._grdCurrent.SuspendLayout()
        Me.chkFuture.SuspendLayout()
        Me.grpOverride.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCurrent
        '
        Me.grpCurrent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCurrent.Controls.Add(Me._grdCurrent)
        Me.grpCurrent.Location = New System.Drawing.Point(3, 3)
        Me.grpCurrent.Name = "grpCurrent"
        Me.grpCurrent.Size = New System.Drawing.Size(548, 457)
        Me.grpCurrent.TabIndex = 65
        Me.grpCurrent.TabStop = False
        Me.grpCurrent.Text = StringTable.StringTable.GetMessageText(354310)
        '
        '_grdCurrent
        '
        Me._grdCurrent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._grdCurrent.Controls.Add(Me.chkFuture)
        Me._grdCurrent.ForeColor = System.Drawing.SystemColors.WindowText
        Me._grdCurrent.Location = New System.Drawing.Point(6, 19)
        Me._grdCurrent.Name = "_grdCurrent"
        Me._grdCurrent.Size = New System.Drawing.Size(534, 429)
        Me._grdCurrent.TabIndex = 64
        Me._grdCurrent.usrAdvanced = "True"
        Me._grdCurrent.usrAllowColumnSort = False
        Me._grdCurrent.usrAllowMultiSelect = False
        Me._grdCurrent.usrAllowRowDrag = False
        Me._grdCurrent.usrColHeaderHeight = 20
        Me._grdCurrent.usrColWidthIsPercentage = False
        Me._grdCurrent.usrFrozenColumnCount = 1
        Me._grdCurrent.usrIncludeCommasInNumericValues = False
        Me._grdCurrent.usrRowHeaderWidth = 0
        Me._grdCurrent.usrRowHeight = 22
        Me._grdCurrent.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me._grdCurrent.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'chkFuture
        '
        Me.chkFuture.Controls.Add(Me.grdFuture)
        Me.chkFuture.Controls.Add(Me.dtpChangeDate)
        Me.chkFuture.HideContainer = False
        Me.chkFuture.Location = New System.Drawing.Point(106, 220)
        Me.chkFuture.Name = "chkFuture"
        Me.chkFuture.Size = New System.Drawing.Size(548, 220)
        Me.chkFuture.TabIndex = 64
        Me.chkFuture.Text = "Future Rates"
        Me.chkFuture.Visible = False
        '
        'grdFuture
        '
        Me.grdFuture.Location = New System.Drawing.Point(6, 23)
        Me.grdFuture.Name = "grdFuture"
        Me.grdFuture.Size = New System.Drawing.Size(534, 218)
        Me.grdFuture.TabIndex = 65
        Me.grdFuture.usrAdvanced = "True"
        Me.grdFuture.usrAllowColumnSort = False
        Me.grdFuture.usrAllowMultiSelect = False
        Me.grdFuture.usrAllowRowDrag = False
        Me.grdFuture.usrColHeaderHeight = 20
        Me.grdFuture.usrColWidthIsPercentage = False
        Me.grdFuture.usrFrozenColumnCount = 1
        Me.grdFuture.usrIncludeCommasInNumericValues = False
        Me.grdFuture.usrRowHeaderWidth = 0
        Me.grdFuture.usrRowHeight = 22
        Me.grdFuture.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.grdFuture.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdFuture.Visible = False
        '
        'dtpChangeDate
        '
        Me.dtpChangeDate.Location = New System.Drawing.Point(158, 0)
        Me.dtpChangeDate.Name = "dtpChangeDate"
        Me.dtpChangeDate.Size = New System.Drawing.Size(193, 20)
        Me.dtpChangeDate.TabIndex = 53
        Me.dtpChangeDate.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(655, 501)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 67
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(574, 501)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 66
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpOverride
        '
        Me.grpOverride.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOverride.Controls.Add(Me.lvwOverride)
        Me.grpOverride.Location = New System.Drawing.Point(14, 3)
        Me.grpOverride.Name = "grpOverride"
        Me.grpOverride.Size = New System.Drawing.Size(154, 461)
        Me.grpOverride.TabIndex = 68
        Me.grpOverride.TabStop = False
        Me.grpOverride.Text = "Override"
        '
        'lvwOverride
        '
        Me.lvwOverride.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwOverride.CheckBoxes = True
        Me.lvwOverride.HideSelection = False
        Me.lvwOverride.Location = New System.Drawing.Point(6, 42)
        Me.lvwOverride.MultiSelect = False
        Me.lvwOverride.Name = "lvwOverride"
        Me.lvwOverride.Size = New System.Drawing.Size(140, 407)
        Me.lvwOverride.TabIndex = 69
        Me.lvwOverride.UseCompatibleStateImageBehavior = False
        Me.lvwOverride.View = System.Windows.Forms.View.List
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(16, 501)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 69
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(4, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grpCurrent)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grpOverride)
        Me.SplitContainer1.Size = New System.Drawing.Size(729, 481)
        Me.SplitContainer1.SplitterDistance = 554
        Me.SplitContainer1.TabIndex = 70
        '
        'frmPayLevel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(742, 536)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.MinimizeBox = False
        Me.Name = "frmPayLevel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pay Level"
        Me.grpCurrent.ResumeLayout(False)
        Me._grdCurrent.ResumeLayout(False)
        Me._grdCurrent.PerformLayout()
        Me.chkFuture.ResumeLayout(False)
        Me.chkFuture.PerformLayout()
        Me.grpOverride.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents grpCurrent As System.Windows.Forms.GroupBox
    Public WithEvents _grdCurrent As WelroDex.uctGrid
    Public WithEvents chkFuture As WelroDex.uctGroupCheck
    Public WithEvents grdFuture As WelroDex.uctGrid
    Public WithEvents dtpChangeDate As System.Windows.Forms.DateTimePicker
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents grpOverride As System.Windows.Forms.GroupBox
    Public WithEvents lvwOverride As System.Windows.Forms.ListView
    Public WithEvents btnPrint As System.Windows.Forms.Button
    Public WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
End Class
End Namespace
