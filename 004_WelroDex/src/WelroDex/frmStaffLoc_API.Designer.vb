Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStaffLoc_API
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStaffLoc_API))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkRestrict = New uctGroupCheck()
        Me.chkAllowInterSiteClocks = New System.Windows.Forms.CheckBox()
        Me.chkAbbrev = New uctGroupCheck()
        Me.grdAbbrev = New uctGrid()
        Me.grdLocations = New uctGrid()
        Me.chkRestrict.SuspendLayout()
        Me.chkAbbrev.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(524, 432)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(605, 432)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkRestrict
        '
        Me.chkRestrict.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRestrict.Controls.Add(Me.chkAllowInterSiteClocks)
        Me.chkRestrict.Controls.Add(Me.chkAbbrev)
        Me.chkRestrict.Controls.Add(Me.grdLocations)
        Me.chkRestrict.HideContainer = False
        Me.chkRestrict.Location = New System.Drawing.Point(12, 12)
        Me.chkRestrict.Name = "chkRestrict"
        Me.chkRestrict.Size = New System.Drawing.Size(667, 408)
        Me.chkRestrict.TabIndex = 0
        Me.chkRestrict.Text = "Restrict Staff to Selected Location/s"
        '
        'chkAllowInterSiteClocks
        '
        Me.chkAllowInterSiteClocks.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAllowInterSiteClocks.AutoSize = True
        Me.chkAllowInterSiteClocks.Location = New System.Drawing.Point(369, 375)
        Me.chkAllowInterSiteClocks.Name = "chkAllowInterSiteClocks"
        Me.chkAllowInterSiteClocks.Size = New System.Drawing.Size(289, 17)
        Me.chkAllowInterSiteClocks.TabIndex = 69
        Me.chkAllowInterSiteClocks.Text = "Allow staff to clock in and out with other sites"
        Me.chkAllowInterSiteClocks.UseVisualStyleBackColor = True
        '
        'chkAbbrev
        '
        Me.chkAbbrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAbbrev.Controls.Add(Me.grdAbbrev)
        Me.chkAbbrev.HideContainer = False
        Me.chkAbbrev.Location = New System.Drawing.Point(10, 263)
        Me.chkAbbrev.Name = "chkAbbrev"
        Me.chkAbbrev.Size = New System.Drawing.Size(298, 142)
        Me.chkAbbrev.TabIndex = 68
        Me.chkAbbrev.Text = "Location Abbreviations for Locations"
        '
        'grdAbbrev
        '
        Me.grdAbbrev.Location = New System.Drawing.Point(10, 23)
        Me.grdAbbrev.Name = "grdAbbrev"
        Me.grdAbbrev.Size = New System.Drawing.Size(276, 116)
        Me.grdAbbrev.TabIndex = 66
        Me.grdAbbrev.usrAdvanced = Nothing
        Me.grdAbbrev.usrAllowColumnSort = False
        Me.grdAbbrev.usrAllowMultiSelect = False
        Me.grdAbbrev.usrAllowRowDrag = False
        Me.grdAbbrev.usrColHeaderHeight = 25
        Me.grdAbbrev.usrColWidthIsPercentage = False
        Me.grdAbbrev.usrFrozenColumnCount = 0
        Me.grdAbbrev.usrIncludeCommasInNumericValues = False
        Me.grdAbbrev.usrRowHeaderWidth = 0
        Me.grdAbbrev.usrRowHeight = 22
        Me.grdAbbrev.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        '
        'grdLocations
        '
        Me.grdLocations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdLocations.Location = New System.Drawing.Point(10, 23)
        Me.grdLocations.Name = "grdLocations"
        Me.grdLocations.Size = New System.Drawing.Size(648, 234)
        Me.grdLocations.TabIndex = 65
        Me.grdLocations.usrAdvanced = Nothing
        Me.grdLocations.usrAllowColumnSort = False
        Me.grdLocations.usrAllowMultiSelect = False
        Me.grdLocations.usrAllowRowDrag = False
        Me.grdLocations.usrColHeaderHeight = 25
        Me.grdLocations.usrColWidthIsPercentage = False
        Me.grdLocations.usrFrozenColumnCount = 1
        Me.grdLocations.usrIncludeCommasInNumericValues = False
        Me.grdLocations.usrRowHeaderWidth = 0
        Me.grdLocations.usrRowHeight = 22
        Me.grdLocations.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        '
        'frmStaffLoc_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(692, 467)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkRestrict)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(708, 506)
        Me.Name = "frmStaffLoc_API"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Restrict Staff - By Location"
        Me.chkRestrict.ResumeLayout(False)
        Me.chkRestrict.PerformLayout()
        Me.chkAbbrev.ResumeLayout(False)
        Me.chkAbbrev.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents chkRestrict As uctGroupCheck
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents grdLocations As uctGrid
    Protected WithEvents chkAbbrev As uctGroupCheck
    Protected WithEvents grdAbbrev As uctGrid
    Protected WithEvents chkAllowInterSiteClocks As System.Windows.Forms.CheckBox
End Class
End Namespace
