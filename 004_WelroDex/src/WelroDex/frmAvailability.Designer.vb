Namespace WelroDex
Partial Class frmAvailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAvailability))
        Me.Label1 = New System.Windows.Forms.Label()
        Me._lvwAvailability = New System.Windows.Forms.ListView()
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader()
        Me.StartDateColumn = New System.Windows.Forms.ColumnHeader()
        Me.EndDateColumn = New System.Windows.Forms.ColumnHeader()
        Me.WhenAddedColumn = New System.Windows.Forms.ColumnHeader()
        Me.btnAvailEdit = New System.Windows.Forms.Button()
        Me.btnAvailDelete = New System.Windows.Forms.Button()
        Me.btnAvailCreate = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.chkReverse = New System.Windows.Forms.CheckBox()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.chkShowAll = New System.Windows.Forms.CheckBox()
        Me.butLoadSportal = New System.Windows.Forms.Button()
        Me.grdRequests = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnprintgrid = New System.Windows.Forms.Button()
        Me.chkselall = New System.Windows.Forms.CheckBox()
        Me.butRefreshRequests = New System.Windows.Forms.Button()
        Me.chkDeclined = New System.Windows.Forms.CheckBox()
        Me.chkApproved = New System.Windows.Forms.CheckBox()
        Me.chkShowPendingApproval = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.butDecline = New System.Windows.Forms.Button()
        Me.butconfirm = New System.Windows.Forms.Button()
        Me.tc = New System.Windows.Forms.TabControl()
        Me._tpavail = New System.Windows.Forms.TabPage()
        Me.tprequests = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tt = New System.Windows.Forms.ToolTip(Me._components)
        Me.chkShowDetail = New System.Windows.Forms.CheckBox()
        Me.UctComboboxChecklist1 = New WelroDex.uctComboboxChecklist()
        Me.cboFilter = New WelroDex.uctSortedCombo()
        Me.chkEntryOrder = New System.Windows.Forms.CheckBox()
        CType(Me.grdRequests, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tc.SuspendLayout()
        Me._tpavail.SuspendLayout()
        Me.tprequests.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Request Filter:"
        '
        '_lvwAvailability
        '
        Me._lvwAvailability.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.StartDateColumn, Me.EndDateColumn, Me.WhenAddedColumn})
        Me._lvwAvailability.Dock = System.Windows.Forms.DockStyle.Fill
        Me._lvwAvailability.FullRowSelect = True
        Me._lvwAvailability.GridLines = True
        Me._lvwAvailability.HideSelection = False
        Me._lvwAvailability.Location = New System.Drawing.Point(3, 3)
        Me._lvwAvailability.Name = "_lvwAvailability"
        Me._lvwAvailability.Size = New System.Drawing.Size(696, 316)
        Me._lvwAvailability.TabIndex = 22
        Me._lvwAvailability.UseCompatibleStateImageBehavior = False
        Me._lvwAvailability.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Shift Code"
        Me.ColumnHeader8.Width = 133
        '
        'StartDateColumn
        '
        Me.StartDateColumn.Text = "Description"
        Me.StartDateColumn.Width = 63
        '
        'EndDateColumn
        '
        Me.EndDateColumn.Text = "Approval status"
        Me.EndDateColumn.Width = 63
        '
        'WhenAddedColumn
        '
        Me.WhenAddedColumn.Text = "Location"
        '
        'btnAvailEdit
        '
        Me.btnAvailEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAvailEdit.Enabled = False
        Me.btnAvailEdit.Location = New System.Drawing.Point(97, 415)
        Me.btnAvailEdit.Name = "btnAvailEdit"
        Me.btnAvailEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnAvailEdit.TabIndex = 21
        Me.btnAvailEdit.Text = "Edit"
        Me.btnAvailEdit.UseVisualStyleBackColor = True
        '
        'btnAvailDelete
        '
        Me.btnAvailDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAvailDelete.Enabled = False
        Me.btnAvailDelete.Location = New System.Drawing.Point(178, 415)
        Me.btnAvailDelete.Name = "btnAvailDelete"
        Me.btnAvailDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnAvailDelete.TabIndex = 20
        Me.btnAvailDelete.Text = "Delete"
        Me.btnAvailDelete.UseVisualStyleBackColor = True
        '
        'btnAvailCreate
        '
        Me.btnAvailCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAvailCreate.Location = New System.Drawing.Point(16, 415)
        Me.btnAvailCreate.Name = "btnAvailCreate"
        Me.btnAvailCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnAvailCreate.TabIndex = 19
        Me.btnAvailCreate.Text = "Create"
        Me.btnAvailCreate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(627, 415)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(101, 23)
        Me.btnClose.TabIndex = 25
        Me.btnClose.Text = ""
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'chkReverse
        '
        Me.chkReverse.AutoSize = True
        Me.chkReverse.Location = New System.Drawing.Point(382, 12)
        Me.chkReverse.Name = "chkReverse"
        Me.chkReverse.Size = New System.Drawing.Size(93, 17)
        Me.chkReverse.TabIndex = 26
        Me.chkReverse.Text = ""
        Me.chkReverse.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(259, 415)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 27
        Me.btnPrint.Text = "Print Available"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'chkShowAll
        '
        Me.chkShowAll.AutoSize = True
        Me.chkShowAll.Location = New System.Drawing.Point(494, 12)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(67, 17)
        Me.chkShowAll.TabIndex = 28
        Me.chkShowAll.Text = "Show All"
        Me.chkShowAll.UseVisualStyleBackColor = True
        '
        'butLoadSportal
        '
        Me.butLoadSportal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butLoadSportal.Location = New System.Drawing.Point(354, 416)
        Me.butLoadSportal.Name = "butLoadSportal"
        Me.butLoadSportal.Size = New System.Drawing.Size(75, 23)
        Me.butLoadSportal.TabIndex = 29
        Me.butLoadSportal.Text = "Sportal"
        Me.butLoadSportal.UseVisualStyleBackColor = True
        '
        'grdRequests
        '
        Me.grdRequests.AllowFiltering = True
        Me.grdRequests.ColumnInfo = "4,1,0,0,0,90,Columns:0{Width:63;}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.grdRequests.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdRequests.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grdRequests.Location = New System.Drawing.Point(3, 55)
        Me.grdRequests.Name = "grdRequests"
        Me.grdRequests.Rows.DefaultSize = 19
        Me.grdRequests.Size = New System.Drawing.Size(696, 215)
        Me.grdRequests.StyleInfo = resources.GetString("grdRequests.StyleInfo")
        Me.grdRequests.TabIndex = 4
        Me.grdRequests.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnprintgrid)
        Me.Panel2.Controls.Add(Me.chkselall)
        Me.Panel2.Controls.Add(Me.butRefreshRequests)
        Me.Panel2.Controls.Add(Me.chkDeclined)
        Me.Panel2.Controls.Add(Me.chkApproved)
        Me.Panel2.Controls.Add(Me.chkShowPendingApproval)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(696, 52)
        Me.Panel2.TabIndex = 6
        '
        'btnprintgrid
        '
        Me.btnprintgrid.Location = New System.Drawing.Point(564, 5)
        Me.btnprintgrid.Name = "btnprintgrid"
        Me.btnprintgrid.Size = New System.Drawing.Size(111, 23)
        Me.btnprintgrid.TabIndex = 8
        Me.btnprintgrid.Text = "*Print Specific Criteria"
        Me.btnprintgrid.UseVisualStyleBackColor = True
        '
        'chkselall
        '
        Me.chkselall.AutoSize = True
        Me.chkselall.Location = New System.Drawing.Point(9, 32)
        Me.chkselall.Name = "chkselall"
        Me.chkselall.Size = New System.Drawing.Size(106, 17)
        Me.chkselall.TabIndex = 7
        Me.chkselall.Text = "Select all jobs"
        Me.chkselall.UseVisualStyleBackColor = True
        '
        'butRefreshRequests
        '
        Me.butRefreshRequests.Location = New System.Drawing.Point(328, 5)
        Me.butRefreshRequests.Name = "butRefreshRequests"
        Me.butRefreshRequests.Size = New System.Drawing.Size(113, 23)
        Me.butRefreshRequests.TabIndex = 3
        Me.butRefreshRequests.Text = "Refresh"
        Me.butRefreshRequests.UseVisualStyleBackColor = True
        '
        'chkDeclined
        '
        Me.chkDeclined.AutoSize = True
        Me.chkDeclined.Location = New System.Drawing.Point(232, 9)
        Me.chkDeclined.Name = "chkDeclined"
        Me.chkDeclined.Size = New System.Drawing.Size(68, 17)
        Me.chkDeclined.TabIndex = 3
        Me.chkDeclined.Text = "Declined"
        Me.chkDeclined.UseVisualStyleBackColor = True
        '
        'chkApproved
        '
        Me.chkApproved.AutoSize = True
        Me.chkApproved.Location = New System.Drawing.Point(140, 9)
        Me.chkApproved.Name = "chkApproved"
        Me.chkApproved.Size = New System.Drawing.Size(73, 17)
        Me.chkApproved.TabIndex = 1
        Me.chkApproved.Text = "Approved"
        Me.chkApproved.UseVisualStyleBackColor = True
        '
        'chkShowPendingApproval
        '
        Me.chkShowPendingApproval.AutoSize = True
        Me.chkShowPendingApproval.Checked = True
        Me.chkShowPendingApproval.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowPendingApproval.Location = New System.Drawing.Point(20, 9)
        Me.chkShowPendingApproval.Name = "chkShowPendingApproval"
        Me.chkShowPendingApproval.Size = New System.Drawing.Size(110, 17)
        Me.chkShowPendingApproval.TabIndex = 0
        Me.chkShowPendingApproval.Text = "Show Pending"
        Me.chkShowPendingApproval.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(459, 415)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(102, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Approve"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.butDecline)
        Me.Panel1.Controls.Add(Me.butconfirm)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 270)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(696, 49)
        Me.Panel1.TabIndex = 5
        '
        'butDecline
        '
        Me.butDecline.Location = New System.Drawing.Point(214, 13)
        Me.butDecline.Name = "butDecline"
        Me.butDecline.Size = New System.Drawing.Size(295, 23)
        Me.butDecline.TabIndex = 2
        Me.butDecline.Text = "Decline"
        Me.butDecline.UseVisualStyleBackColor = True
        '
        'butconfirm
        '
        Me.butconfirm.Location = New System.Drawing.Point(32, 13)
        Me.butconfirm.Name = "butconfirm"
        Me.butconfirm.Size = New System.Drawing.Size(152, 23)
        Me.butconfirm.TabIndex = 0
        Me.butconfirm.Text = "Confirm Shift(s)"
        Me.butconfirm.UseVisualStyleBackColor = True
        '
        'tc
        '
        Me.tc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tc.Controls.Add(Me._tpavail)
        Me.tc.Controls.Add(Me.tprequests)
        Me.tc.Location = New System.Drawing.Point(20, 62)
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.Size = New System.Drawing.Size(710, 348)
        Me.tc.TabIndex = 31
        '
        '_tpavail
        '
        Me._tpavail.Controls.Add(Me._lvwAvailability)
        Me._tpavail.Location = New System.Drawing.Point(4, 22)
        Me._tpavail.Name = "_tpavail"
        Me._tpavail.Padding = New System.Windows.Forms.Padding(3)
        Me._tpavail.Size = New System.Drawing.Size(702, 322)
        Me._tpavail.TabIndex = 0
        Me._tpavail.Text = "Availability"
        Me._tpavail.UseVisualStyleBackColor = True
        '
        'tprequests
        '
        Me.tprequests.Controls.Add(Me.grdRequests)
        Me.tprequests.Controls.Add(Me.Panel2)
        Me.tprequests.Controls.Add(Me.Panel1)
        Me.tprequests.Location = New System.Drawing.Point(4, 22)
        Me.tprequests.Name = "tprequests"
        Me.tprequests.Padding = New System.Windows.Forms.Padding(3)
        Me.tprequests.Size = New System.Drawing.Size(702, 322)
        Me.tprequests.TabIndex = 1
        Me.tprequests.Text = "Requests"
        Me.tprequests.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Status by Location:"
        '
        'chkShowDetail
        '
        Me.chkShowDetail.AutoSize = True
        Me.chkShowDetail.Location = New System.Drawing.Point(382, 35)
        Me.chkShowDetail.Name = "chkShowDetail"
        Me.chkShowDetail.Size = New System.Drawing.Size(88, 17)
        Me.chkShowDetail.TabIndex = 34
        Me.chkShowDetail.Text = "Hide Grid Detail"
        Me.chkShowDetail.UseVisualStyleBackColor = True
        '
        'UctComboboxChecklist1
        '
        Me.UctComboboxChecklist1.CheckOnClick = False
        Me.UctComboboxChecklist1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.UctComboboxChecklist1.DropDownHeight = 1
        Me.UctComboboxChecklist1.FormattingEnabled = True
        Me.UctComboboxChecklist1.IgnoreFirstItemCheckedOnClick = True
        Me.UctComboboxChecklist1.IntegralHeight = False
        Me.UctComboboxChecklist1.Location = New System.Drawing.Point(135, 38)
        Me.UctComboboxChecklist1.Name = "UctComboboxChecklist1"
        Me.UctComboboxChecklist1.Size = New System.Drawing.Size(183, 21)
        Me.UctComboboxChecklist1.TabIndex = 32
        Me.UctComboboxChecklist1.ValueSeparator = ";"
        '
        'cboFilter
        '
        Me.cboFilter.Location = New System.Drawing.Point(135, 13)
        Me.cboFilter.MaximumSize = New System.Drawing.Size(500, 21)
        Me.cboFilter.MinimumSize = New System.Drawing.Size(20, 21)
        Me.cboFilter.Name = "cboFilter"
        Me.cboFilter.Size = New System.Drawing.Size(183, 21)
        Me.cboFilter.SortReverse = False
        Me.cboFilter.SortType = WelroDex.uctSortedCombo.SortTypes.STRING_SORT
        Me.cboFilter.TabIndex = 23
        '
        'chkEntryOrder
        '
        Me.chkEntryOrder.AutoSize = True
        Me.chkEntryOrder.Location = New System.Drawing.Point(494, 35)
        Me.chkEntryOrder.Name = "chkEntryOrder"
        Me.chkEntryOrder.Size = New System.Drawing.Size(220, 17)
        Me.chkEntryOrder.TabIndex = 35
        Me.chkEntryOrder.Text = "Entry Order"
        Me.chkEntryOrder.UseVisualStyleBackColor = True
        '
        'frmAvailability
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(742, 451)
        Me.Controls.Add(Me.chkEntryOrder)
        Me.Controls.Add(Me.chkShowDetail)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.UctComboboxChecklist1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.tc)
        Me.Controls.Add(Me.butLoadSportal)
        Me.Controls.Add(Me.chkShowAll)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.chkReverse)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboFilter)
        Me.Controls.Add(Me.btnAvailEdit)
        Me.Controls.Add(Me.btnAvailDelete)
        Me.Controls.Add(Me.btnAvailCreate)
        Me.Name = "frmAvailability"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Availability"
        CType(Me.grdRequests, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.tc.ResumeLayout(False)
        Me._tpavail.ResumeLayout(False)
        Me.tprequests.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
