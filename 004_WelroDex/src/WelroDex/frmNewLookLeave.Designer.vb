Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookLeave
    Inherits frmCombinedLeaveUnavailability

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

    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nlpPending As System.Windows.Forms.Panel
    Friend WithEvents ngrRequests As WelroDex.NewFlexGrid
    Friend WithEvents nlpHistory As System.Windows.Forms.Panel
    Friend WithEvents ngrApprovedDeclined As WelroDex.NewFlexGrid
    Friend WithEvents nbtApprove As WelroDex.NewButton
    Friend WithEvents nbtDecline As WelroDex.NewButton
    Friend WithEvents nbtSetToPending As WelroDex.NewButton
    Friend WithEvents nlpCalendar As System.Windows.Forms.Panel
    Friend WithEvents nlcMain As WelroDex.uctCalendar
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlpUnavailability As System.Windows.Forms.Panel
    Friend WithEvents ngrUnavailability As WelroDex.NewFlexGrid
    Friend WithEvents nbtCreate As WelroDex.NewButton
    Friend WithEvents nbtEdit As WelroDex.NewButton
    Friend WithEvents nbtDelete As WelroDex.NewButton
    Friend WithEvents nbtFastForward As WelroDex.NewButton
    Friend WithEvents nbtForward As WelroDex.NewButton
    Friend WithEvents nbtBack As WelroDex.NewButton
    Friend WithEvents nbtFastBack As WelroDex.NewButton
    Friend WithEvents nlpStaffList As System.Windows.Forms.Panel
    Friend WithEvents nlgrdStaffOnLeave As WelroDex.NewFlexGrid
    Friend WithEvents nldtLeaveFrom As WelroDex.NewDateTimePicker
    Friend WithEvents nlLblShowLeaveAfter As WelroDex.NewLabel
    Friend WithEvents nlchkShowByDay As WelroDex.NewCheckBox
    Friend WithEvents nlchkExpAllStaff As WelroDex.NewCheckBox
    Friend WithEvents nlbtnrefreshLeave As WelroDex.NewButton
    Friend WithEvents nlbtnPrintStaffOnLeave As WelroDex.NewButton
    Friend WithEvents pnllbl As System.Windows.Forms.Panel
    Friend WithEvents pnlcalNav As System.Windows.Forms.Panel
    Friend WithEvents nllblYear As WelroDex.NewLabel
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlbtnPrint As WelroDex.NewButton
    Friend WithEvents nlbtnmoredays As WelroDex.NewButton
    Friend WithEvents nlbtnMoreStaff As WelroDex.NewButton
    Friend WithEvents nlbtnLessStaff As WelroDex.NewButton
    Friend WithEvents nlbtnLessDays As WelroDex.NewButton
    Friend WithEvents nlbtnprintav As WelroDex.NewButton
    Friend WithEvents nlbtnExport As WelroDex.NewButton
    Friend WithEvents nlChkSelectAllRequests As WelroDex.NewCheckBox
    Friend WithEvents nlChkShowOld As WelroDex.NewCheckBox
    Friend WithEvents nrdByDefault As WelroDex.NewRadioButton
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents nrdFromDate As WelroDex.NewRadioButton
    Friend WithEvents nrdName As WelroDex.NewRadioButton
    Friend WithEvents lblDeptRestrictionsInPlace As WelroDex.NewLabel
    Friend WithEvents pnlWrapper As System.Windows.Forms.Panel
    Friend WithEvents pnlDEpt As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As WelroDex.NewLabel
    Friend WithEvents cboDepartments As WelroDex.NewCombo
    Friend WithEvents nlChkExcludeUnAvailability As WelroDex.NewCheckBox
    Friend WithEvents nchkExcludeLeaveBooking As WelroDex.NewCheckBox
    Friend WithEvents nlblPubHolKey As WelroDex.NewLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub BuildControls()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nssMain = New Global.ClientControls.ButtonListPanel()
        Me.nlpPending = New System.Windows.Forms.Panel()
        Me.ngrRequests = New WelroDex.NewFlexGrid()
        Me.nlpHistory = New System.Windows.Forms.Panel()
        Me.ngrApprovedDeclined = New WelroDex.NewFlexGrid()
        Me.nbtApprove = New WelroDex.NewButton()
        Me.nbtDecline = New WelroDex.NewButton()
        Me.nbtSetToPending = New WelroDex.NewButton()
        Me.nlpCalendar = New System.Windows.Forms.Panel()
        Me.nlcMain = New WelroDex.uctCalendar()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nlpUnavailability = New System.Windows.Forms.Panel()
        Me.ngrUnavailability = New WelroDex.NewFlexGrid()
        Me.nbtCreate = New WelroDex.NewButton()
        Me.nbtEdit = New WelroDex.NewButton()
        Me.nbtDelete = New WelroDex.NewButton()
        Me.nbtFastForward = New WelroDex.NewButton()
        Me.nbtForward = New WelroDex.NewButton()
        Me.nbtBack = New WelroDex.NewButton()
        Me.nbtFastBack = New WelroDex.NewButton()
        Me.nlpStaffList = New System.Windows.Forms.Panel()
        Me.nlgrdStaffOnLeave = New WelroDex.NewFlexGrid()
        Me.nldtLeaveFrom = New WelroDex.NewDateTimePicker()
        Me.nlLblShowLeaveAfter = New WelroDex.NewLabel()
        Me.nlchkShowByDay = New WelroDex.NewCheckBox()
        Me.nlchkExpAllStaff = New WelroDex.NewCheckBox()
        Me.nlbtnrefreshLeave = New WelroDex.NewButton()
        Me.nlbtnPrintStaffOnLeave = New WelroDex.NewButton()
        Me.pnllbl = New System.Windows.Forms.Panel()
        Me.pnlcalNav = New System.Windows.Forms.Panel()
        Me.nllblYear = New WelroDex.NewLabel()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nlbtnPrint = New WelroDex.NewButton()
        Me.nlbtnmoredays = New WelroDex.NewButton()
        Me.nlbtnMoreStaff = New WelroDex.NewButton()
        Me.nlbtnLessStaff = New WelroDex.NewButton()
        Me.nlbtnLessDays = New WelroDex.NewButton()
        Me.nlbtnprintav = New WelroDex.NewButton()
        Me.nlbtnExport = New WelroDex.NewButton()
        Me.nlChkSelectAllRequests = New WelroDex.NewCheckBox()
        Me.nlChkShowOld = New WelroDex.NewCheckBox()
        Me.nrdByDefault = New WelroDex.NewRadioButton()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.nrdFromDate = New WelroDex.NewRadioButton()
        Me.nrdName = New WelroDex.NewRadioButton()
        Me.lblDeptRestrictionsInPlace = New WelroDex.NewLabel()
        Me.pnlWrapper = New System.Windows.Forms.Panel()
        Me.pnlDEpt = New System.Windows.Forms.Panel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.cboDepartments = New WelroDex.NewCombo()
        Me.nlChkExcludeUnAvailability = New WelroDex.NewCheckBox()
        Me.nchkExcludeLeaveBooking = New WelroDex.NewCheckBox()
        Me.nlblPubHolKey = New WelroDex.NewLabel()
        Me.pnlWrapper.SuspendLayout()
        Me.nlpPending.SuspendLayout()
        Me.nlpHistory.SuspendLayout()
        Me.nlpCalendar.SuspendLayout()
        Me.pnllbl.SuspendLayout()
        Me.pnlcalNav.SuspendLayout()
        Me.nlpUnavailability.SuspendLayout()
        Me.nlpStaffList.SuspendLayout()
        Me.pnlDEpt.SuspendLayout()
        Me.SuspendLayout()
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.Location = New System.Drawing.Point(0, 0)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Size = New System.Drawing.Size(1000, 96)
        Me.NewTitleBar1.TabIndex = 0
        Me.NewTitleBar1.Text = "Staff Leave"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nssMain
        '
        Me.nssMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nssMain.BackColor = System.Drawing.Color.White
        Me.nssMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.nssMain.Location = New System.Drawing.Point(6, 100)
        Me.nssMain.Name = "nssMain"
        Me.nssMain.Size = New System.Drawing.Size(988, 40)
        Me.nssMain.TabIndex = 1
        '
        'pnlDEpt
        '
        Me.pnlDEpt.Controls.Add(Me.NewLabel3)
        Me.pnlDEpt.Controls.Add(Me.cboDepartments)
        Me.pnlDEpt.Controls.Add(Me.lblDeptRestrictionsInPlace)
        Me.pnlDEpt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDEpt.Location = New System.Drawing.Point(6, 144)
        Me.pnlDEpt.Name = "pnlDEpt"
        Me.pnlDEpt.Size = New System.Drawing.Size(988, 36)
        Me.pnlDEpt.TabIndex = 2
        '
        'NewLabel3
        '
        Me.NewLabel3.Location = New System.Drawing.Point(0, 8)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(110, 20)
        Me.NewLabel3.TabIndex = 0
        '
        'cboDepartments
        '
        Me.cboDepartments.Location = New System.Drawing.Point(115, 3)
        Me.cboDepartments.Name = "cboDepartments"
        Me.cboDepartments.Size = New System.Drawing.Size(260, 30)
        Me.cboDepartments.TabIndex = 1
        Me.cboDepartments.CheckBoxes = True
        '
        'lblDeptRestrictionsInPlace
        '
        Me.lblDeptRestrictionsInPlace.Location = New System.Drawing.Point(390, 8)
        Me.lblDeptRestrictionsInPlace.Name = "lblDeptRestrictionsInPlace"
        Me.lblDeptRestrictionsInPlace.Size = New System.Drawing.Size(400, 20)
        Me.lblDeptRestrictionsInPlace.TabIndex = 2
        Me.lblDeptRestrictionsInPlace.Visible = False
        '
        'pnlWrapper
        '
        Me.pnlWrapper.Controls.Add(Me.nlpPending)
        Me.pnlWrapper.Controls.Add(Me.nlpHistory)
        Me.pnlWrapper.Controls.Add(Me.nlpCalendar)
        Me.pnlWrapper.Controls.Add(Me.nlpUnavailability)
        Me.pnlWrapper.Controls.Add(Me.nlpStaffList)
        Me.pnlWrapper.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlWrapper.Location = New System.Drawing.Point(6, 184)
        Me.pnlWrapper.Name = "pnlWrapper"
        Me.pnlWrapper.Size = New System.Drawing.Size(988, 470)
        Me.pnlWrapper.TabIndex = 3
        '
        'nlpPending
        '
        Me.nlpPending.Controls.Add(Me.ngrRequests)
        Me.nlpPending.Controls.Add(Me.nbtApprove)
        Me.nlpPending.Controls.Add(Me.nbtDecline)
        Me.nlpPending.Controls.Add(Me.nlChkSelectAllRequests)
        Me.nlpPending.Controls.Add(Me.nlChkShowOld)
        Me.nlpPending.Controls.Add(Me.NewLabel2)
        Me.nlpPending.Controls.Add(Me.nrdByDefault)
        Me.nlpPending.Controls.Add(Me.nrdFromDate)
        Me.nlpPending.Controls.Add(Me.nrdName)
        Me.nlpPending.BackColor = System.Drawing.Color.White
        Me.nlpPending.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpPending.Location = New System.Drawing.Point(0, 0)
        Me.nlpPending.Name = "nlpPending"
        Me.nlpPending.Size = New System.Drawing.Size(988, 470)
        Me.nlpPending.TabIndex = 0
        '
        'nlpHistory
        '
        Me.nlpHistory.Controls.Add(Me.ngrApprovedDeclined)
        Me.nlpHistory.Controls.Add(Me.nbtSetToPending)
        Me.nlpHistory.BackColor = System.Drawing.Color.White
        Me.nlpHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpHistory.Location = New System.Drawing.Point(0, 0)
        Me.nlpHistory.Name = "nlpHistory"
        Me.nlpHistory.Size = New System.Drawing.Size(988, 470)
        Me.nlpHistory.TabIndex = 1
        '
        'nlpCalendar
        '
        Me.nlpCalendar.Controls.Add(Me.nlcMain)
        Me.nlpCalendar.Controls.Add(Me.pnllbl)
        Me.nlpCalendar.Controls.Add(Me.pnlcalNav)
        Me.nlpCalendar.Controls.Add(Me.nlbtnPrint)
        Me.nlpCalendar.Controls.Add(Me.nlbtnExport)
        Me.nlpCalendar.Controls.Add(Me.nlblPubHolKey)
        Me.nlpCalendar.BackColor = System.Drawing.Color.White
        Me.nlpCalendar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpCalendar.Location = New System.Drawing.Point(0, 0)
        Me.nlpCalendar.Name = "nlpCalendar"
        Me.nlpCalendar.Size = New System.Drawing.Size(988, 470)
        Me.nlpCalendar.TabIndex = 2
        '
        'nlpUnavailability
        '
        Me.nlpUnavailability.Controls.Add(Me.ngrUnavailability)
        Me.nlpUnavailability.Controls.Add(Me.nbtCreate)
        Me.nlpUnavailability.Controls.Add(Me.nbtEdit)
        Me.nlpUnavailability.Controls.Add(Me.nbtDelete)
        Me.nlpUnavailability.Controls.Add(Me.nlbtnprintav)
        Me.nlpUnavailability.Controls.Add(Me.nlChkExcludeUnAvailability)
        Me.nlpUnavailability.Controls.Add(Me.nchkExcludeLeaveBooking)
        Me.nlpUnavailability.BackColor = System.Drawing.Color.White
        Me.nlpUnavailability.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpUnavailability.Location = New System.Drawing.Point(0, 0)
        Me.nlpUnavailability.Name = "nlpUnavailability"
        Me.nlpUnavailability.Size = New System.Drawing.Size(988, 470)
        Me.nlpUnavailability.TabIndex = 3
        '
        'nlpStaffList
        '
        Me.nlpStaffList.Controls.Add(Me.nlgrdStaffOnLeave)
        Me.nlpStaffList.Controls.Add(Me.nlLblShowLeaveAfter)
        Me.nlpStaffList.Controls.Add(Me.nldtLeaveFrom)
        Me.nlpStaffList.Controls.Add(Me.nlchkShowByDay)
        Me.nlpStaffList.Controls.Add(Me.nlchkExpAllStaff)
        Me.nlpStaffList.Controls.Add(Me.nlbtnrefreshLeave)
        Me.nlpStaffList.Controls.Add(Me.nlbtnPrintStaffOnLeave)
        Me.nlpStaffList.BackColor = System.Drawing.Color.White
        Me.nlpStaffList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpStaffList.Location = New System.Drawing.Point(0, 0)
        Me.nlpStaffList.Name = "nlpStaffList"
        Me.nlpStaffList.Size = New System.Drawing.Size(988, 470)
        Me.nlpStaffList.TabIndex = 4
        '
        'ngrRequests
        '
        Me.ngrRequests.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrRequests.Location = New System.Drawing.Point(10, 10)
        Me.ngrRequests.Name = "ngrRequests"
        Me.ngrRequests.Size = New System.Drawing.Size(968, 400)
        Me.ngrRequests.TabIndex = 0
        '
        'nbtApprove
        '
        Me.nbtApprove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtApprove.Location = New System.Drawing.Point(10, 420)
        Me.nbtApprove.Name = "nbtApprove"
        Me.nbtApprove.Size = New System.Drawing.Size(140, 34)
        Me.nbtApprove.TabIndex = 1
        Me.nbtApprove.Text = "Approve"
        '
        'nbtDecline
        '
        Me.nbtDecline.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtDecline.Location = New System.Drawing.Point(158, 420)
        Me.nbtDecline.Name = "nbtDecline"
        Me.nbtDecline.Size = New System.Drawing.Size(140, 34)
        Me.nbtDecline.TabIndex = 2
        Me.nbtDecline.Text = "Decline"
        '
        'nlChkSelectAllRequests
        '
        Me.nlChkSelectAllRequests.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlChkSelectAllRequests.Location = New System.Drawing.Point(306, 420)
        Me.nlChkSelectAllRequests.Name = "nlChkSelectAllRequests"
        Me.nlChkSelectAllRequests.Size = New System.Drawing.Size(140, 34)
        Me.nlChkSelectAllRequests.TabIndex = 3
        Me.nlChkSelectAllRequests.Text = "Select All"
        '
        'nlChkShowOld
        '
        Me.nlChkShowOld.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlChkShowOld.Location = New System.Drawing.Point(454, 420)
        Me.nlChkShowOld.Name = "nlChkShowOld"
        Me.nlChkShowOld.Size = New System.Drawing.Size(140, 34)
        Me.nlChkShowOld.TabIndex = 4
        Me.nlChkShowOld.Text = "Show All"
        '
        'NewLabel2
        '
        Me.NewLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NewLabel2.Location = New System.Drawing.Point(602, 420)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(260, 34)
        Me.NewLabel2.TabIndex = 5
        '
        'nrdByDefault
        '
        Me.nrdByDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nrdByDefault.Location = New System.Drawing.Point(870, 420)
        Me.nrdByDefault.Name = "nrdByDefault"
        Me.nrdByDefault.Size = New System.Drawing.Size(140, 34)
        Me.nrdByDefault.TabIndex = 6
        '
        'nrdFromDate
        '
        Me.nrdFromDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nrdFromDate.Location = New System.Drawing.Point(1018, 420)
        Me.nrdFromDate.Name = "nrdFromDate"
        Me.nrdFromDate.Size = New System.Drawing.Size(140, 34)
        Me.nrdFromDate.TabIndex = 7
        '
        'nrdName
        '
        Me.nrdName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nrdName.Location = New System.Drawing.Point(1166, 420)
        Me.nrdName.Name = "nrdName"
        Me.nrdName.Size = New System.Drawing.Size(140, 34)
        Me.nrdName.TabIndex = 8
        '
        'ngrApprovedDeclined
        '
        Me.ngrApprovedDeclined.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrApprovedDeclined.Location = New System.Drawing.Point(10, 10)
        Me.ngrApprovedDeclined.Name = "ngrApprovedDeclined"
        Me.ngrApprovedDeclined.Size = New System.Drawing.Size(968, 400)
        Me.ngrApprovedDeclined.TabIndex = 0
        '
        'nbtSetToPending
        '
        Me.nbtSetToPending.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtSetToPending.Location = New System.Drawing.Point(10, 420)
        Me.nbtSetToPending.Name = "nbtSetToPending"
        Me.nbtSetToPending.Size = New System.Drawing.Size(140, 34)
        Me.nbtSetToPending.TabIndex = 1
        Me.nbtSetToPending.Text = "Set to Pending"
        '
        'ngrUnavailability
        '
        Me.ngrUnavailability.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrUnavailability.Location = New System.Drawing.Point(10, 10)
        Me.ngrUnavailability.Name = "ngrUnavailability"
        Me.ngrUnavailability.Size = New System.Drawing.Size(968, 400)
        Me.ngrUnavailability.TabIndex = 0
        '
        'nbtCreate
        '
        Me.nbtCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtCreate.Location = New System.Drawing.Point(10, 420)
        Me.nbtCreate.Name = "nbtCreate"
        Me.nbtCreate.Size = New System.Drawing.Size(140, 34)
        Me.nbtCreate.TabIndex = 1
        Me.nbtCreate.Text = "Create"
        '
        'nbtEdit
        '
        Me.nbtEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtEdit.Location = New System.Drawing.Point(158, 420)
        Me.nbtEdit.Name = "nbtEdit"
        Me.nbtEdit.Size = New System.Drawing.Size(140, 34)
        Me.nbtEdit.TabIndex = 2
        Me.nbtEdit.Text = "Edit"
        '
        'nbtDelete
        '
        Me.nbtDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtDelete.Location = New System.Drawing.Point(306, 420)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.Size = New System.Drawing.Size(140, 34)
        Me.nbtDelete.TabIndex = 3
        Me.nbtDelete.Text = "Delete"
        '
        'nlbtnprintav
        '
        Me.nlbtnprintav.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbtnprintav.Location = New System.Drawing.Point(454, 420)
        Me.nlbtnprintav.Name = "nlbtnprintav"
        Me.nlbtnprintav.Size = New System.Drawing.Size(140, 34)
        Me.nlbtnprintav.TabIndex = 4
        Me.nlbtnprintav.Text = "Print"
        '
        'nlChkExcludeUnAvailability
        '
        Me.nlChkExcludeUnAvailability.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlChkExcludeUnAvailability.Location = New System.Drawing.Point(602, 420)
        Me.nlChkExcludeUnAvailability.Name = "nlChkExcludeUnAvailability"
        Me.nlChkExcludeUnAvailability.Size = New System.Drawing.Size(140, 34)
        Me.nlChkExcludeUnAvailability.TabIndex = 5
        Me.nlChkExcludeUnAvailability.Text = "Exclude Available"
        '
        'nchkExcludeLeaveBooking
        '
        Me.nchkExcludeLeaveBooking.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nchkExcludeLeaveBooking.Location = New System.Drawing.Point(750, 420)
        Me.nchkExcludeLeaveBooking.Name = "nchkExcludeLeaveBooking"
        Me.nchkExcludeLeaveBooking.Size = New System.Drawing.Size(140, 34)
        Me.nchkExcludeLeaveBooking.TabIndex = 6
        Me.nchkExcludeLeaveBooking.Text = "Show Leave Booking"
        '
        'nlgrdStaffOnLeave
        '
        Me.nlgrdStaffOnLeave.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlgrdStaffOnLeave.Location = New System.Drawing.Point(10, 10)
        Me.nlgrdStaffOnLeave.Name = "nlgrdStaffOnLeave"
        Me.nlgrdStaffOnLeave.Size = New System.Drawing.Size(968, 400)
        Me.nlgrdStaffOnLeave.TabIndex = 0
        '
        'nlLblShowLeaveAfter
        '
        Me.nlLblShowLeaveAfter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlLblShowLeaveAfter.Location = New System.Drawing.Point(10, 420)
        Me.nlLblShowLeaveAfter.Name = "nlLblShowLeaveAfter"
        Me.nlLblShowLeaveAfter.Size = New System.Drawing.Size(260, 34)
        Me.nlLblShowLeaveAfter.TabIndex = 1
        '
        'nldtLeaveFrom
        '
        Me.nldtLeaveFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nldtLeaveFrom.Location = New System.Drawing.Point(278, 420)
        Me.nldtLeaveFrom.Name = "nldtLeaveFrom"
        Me.nldtLeaveFrom.Size = New System.Drawing.Size(200, 34)
        Me.nldtLeaveFrom.TabIndex = 2
        '
        'nlchkShowByDay
        '
        Me.nlchkShowByDay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlchkShowByDay.Location = New System.Drawing.Point(486, 420)
        Me.nlchkShowByDay.Name = "nlchkShowByDay"
        Me.nlchkShowByDay.Size = New System.Drawing.Size(140, 34)
        Me.nlchkShowByDay.TabIndex = 3
        Me.nlchkShowByDay.Text = "Show by Week(F5)"
        '
        'nlchkExpAllStaff
        '
        Me.nlchkExpAllStaff.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlchkExpAllStaff.Location = New System.Drawing.Point(634, 420)
        Me.nlchkExpAllStaff.Name = "nlchkExpAllStaff"
        Me.nlchkExpAllStaff.Size = New System.Drawing.Size(140, 34)
        Me.nlchkExpAllStaff.TabIndex = 4
        Me.nlchkExpAllStaff.Text = "Expand All Staff"
        '
        'nlbtnrefreshLeave
        '
        Me.nlbtnrefreshLeave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbtnrefreshLeave.Location = New System.Drawing.Point(782, 420)
        Me.nlbtnrefreshLeave.Name = "nlbtnrefreshLeave"
        Me.nlbtnrefreshLeave.Size = New System.Drawing.Size(140, 34)
        Me.nlbtnrefreshLeave.TabIndex = 5
        Me.nlbtnrefreshLeave.Text = "Refresh"
        '
        'nlbtnPrintStaffOnLeave
        '
        Me.nlbtnPrintStaffOnLeave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbtnPrintStaffOnLeave.Location = New System.Drawing.Point(930, 420)
        Me.nlbtnPrintStaffOnLeave.Name = "nlbtnPrintStaffOnLeave"
        Me.nlbtnPrintStaffOnLeave.Size = New System.Drawing.Size(140, 34)
        Me.nlbtnPrintStaffOnLeave.TabIndex = 6
        Me.nlbtnPrintStaffOnLeave.Text = "Print"
        '
        'nlcMain
        '
        Me.nlcMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlcMain.Location = New System.Drawing.Point(10, 40)
        Me.nlcMain.Name = "nlcMain"
        Me.nlcMain.Size = New System.Drawing.Size(968, 330)
        Me.nlcMain.TabIndex = 0
        '
        'pnllbl
        '
        Me.pnllbl.Controls.Add(Me.NewLabel1)
        Me.pnllbl.Controls.Add(Me.nllblYear)
        Me.pnllbl.Location = New System.Drawing.Point(10, 4)
        Me.pnllbl.Name = "pnllbl"
        Me.pnllbl.Size = New System.Drawing.Size(968, 32)
        Me.pnllbl.TabIndex = 1
        '
        'NewLabel1
        '
        Me.NewLabel1.Location = New System.Drawing.Point(0, 6)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(200, 20)
        Me.NewLabel1.TabIndex = 0
        '
        'nllblYear
        '
        Me.nllblYear.Location = New System.Drawing.Point(210, 6)
        Me.nllblYear.Name = "nllblYear"
        Me.nllblYear.Size = New System.Drawing.Size(200, 20)
        Me.nllblYear.TabIndex = 1
        '
        'pnlcalNav
        '
        Me.pnlcalNav.Controls.Add(Me.nbtFastBack)
        Me.pnlcalNav.Controls.Add(Me.nbtBack)
        Me.pnlcalNav.Controls.Add(Me.nbtForward)
        Me.pnlcalNav.Controls.Add(Me.nbtFastForward)
        Me.pnlcalNav.Controls.Add(Me.nlbtnLessDays)
        Me.pnlcalNav.Controls.Add(Me.nlbtnmoredays)
        Me.pnlcalNav.Controls.Add(Me.nlbtnLessStaff)
        Me.pnlcalNav.Controls.Add(Me.nlbtnMoreStaff)
        Me.pnlcalNav.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlcalNav.Location = New System.Drawing.Point(10, 378)
        Me.pnlcalNav.Name = "pnlcalNav"
        Me.pnlcalNav.Size = New System.Drawing.Size(384, 40)
        Me.pnlcalNav.TabIndex = 2
        '
        'nbtFastBack
        '
        Me.nbtFastBack.Location = New System.Drawing.Point(0, 3)
        Me.nbtFastBack.Name = "nbtFastBack"
        Me.nbtFastBack.Size = New System.Drawing.Size(44, 34)
        Me.nbtFastBack.TabIndex = 0
        '
        'nbtBack
        '
        Me.nbtBack.Location = New System.Drawing.Point(48, 3)
        Me.nbtBack.Name = "nbtBack"
        Me.nbtBack.Size = New System.Drawing.Size(44, 34)
        Me.nbtBack.TabIndex = 1
        '
        'nbtForward
        '
        Me.nbtForward.Location = New System.Drawing.Point(96, 3)
        Me.nbtForward.Name = "nbtForward"
        Me.nbtForward.Size = New System.Drawing.Size(44, 34)
        Me.nbtForward.TabIndex = 2
        '
        'nbtFastForward
        '
        Me.nbtFastForward.Location = New System.Drawing.Point(144, 3)
        Me.nbtFastForward.Name = "nbtFastForward"
        Me.nbtFastForward.Size = New System.Drawing.Size(44, 34)
        Me.nbtFastForward.TabIndex = 3
        '
        'nlbtnLessDays
        '
        Me.nlbtnLessDays.Location = New System.Drawing.Point(192, 3)
        Me.nlbtnLessDays.Name = "nlbtnLessDays"
        Me.nlbtnLessDays.Size = New System.Drawing.Size(44, 34)
        Me.nlbtnLessDays.TabIndex = 4
        '
        'nlbtnmoredays
        '
        Me.nlbtnmoredays.Location = New System.Drawing.Point(240, 3)
        Me.nlbtnmoredays.Name = "nlbtnmoredays"
        Me.nlbtnmoredays.Size = New System.Drawing.Size(44, 34)
        Me.nlbtnmoredays.TabIndex = 5
        '
        'nlbtnLessStaff
        '
        Me.nlbtnLessStaff.Location = New System.Drawing.Point(288, 3)
        Me.nlbtnLessStaff.Name = "nlbtnLessStaff"
        Me.nlbtnLessStaff.Size = New System.Drawing.Size(44, 34)
        Me.nlbtnLessStaff.TabIndex = 6
        '
        'nlbtnMoreStaff
        '
        Me.nlbtnMoreStaff.Location = New System.Drawing.Point(336, 3)
        Me.nlbtnMoreStaff.Name = "nlbtnMoreStaff"
        Me.nlbtnMoreStaff.Size = New System.Drawing.Size(44, 34)
        Me.nlbtnMoreStaff.TabIndex = 7
        '
        'nlbtnPrint
        '
        Me.nlbtnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbtnPrint.Location = New System.Drawing.Point(10, 420)
        Me.nlbtnPrint.Name = "nlbtnPrint"
        Me.nlbtnPrint.Size = New System.Drawing.Size(140, 34)
        Me.nlbtnPrint.TabIndex = 3
        Me.nlbtnPrint.Text = "Print"
        '
        'nlbtnExport
        '
        Me.nlbtnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbtnExport.Location = New System.Drawing.Point(158, 420)
        Me.nlbtnExport.Name = "nlbtnExport"
        Me.nlbtnExport.Size = New System.Drawing.Size(140, 34)
        Me.nlbtnExport.TabIndex = 4
        Me.nlbtnExport.Text = "Export"
        '
        'nlblPubHolKey
        '
        Me.nlblPubHolKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlblPubHolKey.Location = New System.Drawing.Point(306, 420)
        Me.nlblPubHolKey.Name = "nlblPubHolKey"
        Me.nlblPubHolKey.Size = New System.Drawing.Size(260, 34)
        Me.nlblPubHolKey.TabIndex = 5
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.Location = New System.Drawing.Point(860, 662)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.Size = New System.Drawing.Size(130, 34)
        Me.nbtDone.TabIndex = 4
        Me.nbtDone.Text = "Done"
        '
        'frmNewLookLeave
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1000, 704)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.pnlWrapper)
        Me.Controls.Add(Me.pnlDEpt)
        Me.Controls.Add(Me.nssMain)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Name = "frmNewLookLeave"
        Me.pnlDEpt.ResumeLayout(False)
        Me.nlpStaffList.ResumeLayout(False)
        Me.nlpUnavailability.ResumeLayout(False)
        Me.pnlcalNav.ResumeLayout(False)
        Me.pnllbl.ResumeLayout(False)
        Me.nlpCalendar.ResumeLayout(False)
        Me.nlpHistory.ResumeLayout(False)
        Me.nlpPending.ResumeLayout(False)
        Me.pnlWrapper.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
