Namespace WelroDex
Partial Class frmNewLookPortalSetup
    Inherits frmPortalSetup

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlbutCancel As WelroDex.NewButton
    Friend WithEvents nlrdExpress As WelroDex.NewRadioButton
    Friend WithEvents nlgrdStaff As WelroDex.NewFlexGrid
    Friend WithEvents nlbutLast As WelroDex.NewButton
    Friend WithEvents nlbutnext As WelroDex.NewButton
    Friend WithEvents nlbutback As WelroDex.NewButton
    Friend WithEvents nlbutFirst As WelroDex.NewButton
    Friend WithEvents nlpnlBtns As System.Windows.Forms.Panel
    Friend WithEvents nlbutProceedToHome As WelroDex.NewButton
    Friend WithEvents nlrdAdvanced As WelroDex.NewRadioButton
    Friend WithEvents nlrd_Staffmember_Asadmin As WelroDex.NewRadioButton
    Friend WithEvents nlrd_NON_Staffmember_Asadmin As WelroDex.NewRadioButton
    Friend WithEvents nltxtAdminstaffname As WelroDex.NewTextBox
    Friend WithEvents nltxtemailaddressforadmin As WelroDex.NewTextBox
    Friend WithEvents nlrd_No_Setup_Admin_Now As WelroDex.NewRadioButton
    Friend WithEvents nlrd_Yes_Setup_Admin_Now As WelroDex.NewRadioButton
    Friend WithEvents nlrdExp_YesRosters As WelroDex.NewRadioButton
    Friend WithEvents nlrdExp_NoRosters As WelroDex.NewRadioButton
    Friend WithEvents nlchkexp_showcomplete As WelroDex.NewCheckBox
    Friend WithEvents nlrdExp_YesLeave As WelroDex.NewRadioButton
    Friend WithEvents nlrdExp_NoLeave As WelroDex.NewRadioButton
    Friend WithEvents nlchkEXPShowNames As WelroDex.NewCheckBox
    Friend WithEvents nlchkEXPSupressnames As WelroDex.NewCheckBox
    Friend WithEvents nlrdExp_YesAvailability As WelroDex.NewRadioButton
    Friend WithEvents nlrdExp_NoAvailability As WelroDex.NewRadioButton
    Friend WithEvents nlrd_Yes_Roster As WelroDex.NewRadioButton
    Friend WithEvents nlrd_No_Roster As WelroDex.NewRadioButton
    Friend WithEvents nlchkViewCompleteRoster As WelroDex.NewCheckBox
    Friend WithEvents nlchkViewUnpublished As WelroDex.NewCheckBox
    Friend WithEvents nlcmbFormatOfName As WelroDex.NewCombo
    Friend WithEvents nlrd_Yes_Allowleave As WelroDex.NewRadioButton
    Friend WithEvents nlrd_No_Allowleave As WelroDex.NewRadioButton
    Friend WithEvents nlchkBackDateLeave As WelroDex.NewCheckBox
    Friend WithEvents nlchkAllowLVIntoPubRoster As WelroDex.NewCheckBox
    Friend WithEvents nlchkShowOtherCounts As WelroDex.NewCheckBox
    Friend WithEvents nlchkShowOtherNames As WelroDex.NewCheckBox
    Friend WithEvents nlrd_Yes_Unavailability As WelroDex.NewRadioButton
    Friend WithEvents nlrd_No_Unavailability As WelroDex.NewRadioButton
    Friend WithEvents nlchkEmailStaffLeave As WelroDex.NewCheckBox
    Friend WithEvents nlchkEmailAdminLeave As WelroDex.NewCheckBox
    Friend WithEvents nltxtAdminEmailsForLeave As WelroDex.NewTextBox
    Friend WithEvents nlchkMultipleAuth As WelroDex.NewCheckBox
    Friend WithEvents nlgrdEmailDetails As WelroDex.NewFlexGrid
    Friend WithEvents nlrdNoStaffNotes As WelroDex.NewRadioButton
    Friend WithEvents nlrdYesStaffNotes As WelroDex.NewRadioButton
    Friend WithEvents nlchkEmailStaffNotes As WelroDex.NewCheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeSettings()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nlbutCancel = New WelroDex.NewButton()
        Me.nlrdExpress = New WelroDex.NewRadioButton()
        Me.nlgrdStaff = New WelroDex.NewFlexGrid()
        Me.nlbutLast = New WelroDex.NewButton()
        Me.nlbutnext = New WelroDex.NewButton()
        Me.nlbutback = New WelroDex.NewButton()
        Me.nlbutFirst = New WelroDex.NewButton()
        Me.nlpnlBtns = New System.Windows.Forms.Panel()
        Me.nlbutProceedToHome = New WelroDex.NewButton()
        Me.nlrdAdvanced = New WelroDex.NewRadioButton()
        Me.nlrd_Staffmember_Asadmin = New WelroDex.NewRadioButton()
        Me.nlrd_NON_Staffmember_Asadmin = New WelroDex.NewRadioButton()
        Me.nltxtAdminstaffname = New WelroDex.NewTextBox()
        Me.nltxtemailaddressforadmin = New WelroDex.NewTextBox()
        Me.nlrd_No_Setup_Admin_Now = New WelroDex.NewRadioButton()
        Me.nlrd_Yes_Setup_Admin_Now = New WelroDex.NewRadioButton()
        Me.nlrdExp_YesRosters = New WelroDex.NewRadioButton()
        Me.nlrdExp_NoRosters = New WelroDex.NewRadioButton()
        Me.nlchkexp_showcomplete = New WelroDex.NewCheckBox()
        Me.nlrdExp_YesLeave = New WelroDex.NewRadioButton()
        Me.nlrdExp_NoLeave = New WelroDex.NewRadioButton()
        Me.nlchkEXPShowNames = New WelroDex.NewCheckBox()
        Me.nlchkEXPSupressnames = New WelroDex.NewCheckBox()
        Me.nlrdExp_YesAvailability = New WelroDex.NewRadioButton()
        Me.nlrdExp_NoAvailability = New WelroDex.NewRadioButton()
        Me.nlrd_Yes_Roster = New WelroDex.NewRadioButton()
        Me.nlrd_No_Roster = New WelroDex.NewRadioButton()
        Me.nlchkViewCompleteRoster = New WelroDex.NewCheckBox()
        Me.nlchkViewUnpublished = New WelroDex.NewCheckBox()
        Me.nlcmbFormatOfName = New WelroDex.NewCombo()
        Me.nlrd_Yes_Allowleave = New WelroDex.NewRadioButton()
        Me.nlrd_No_Allowleave = New WelroDex.NewRadioButton()
        Me.nlchkBackDateLeave = New WelroDex.NewCheckBox()
        Me.nlchkAllowLVIntoPubRoster = New WelroDex.NewCheckBox()
        Me.nlchkShowOtherCounts = New WelroDex.NewCheckBox()
        Me.nlchkShowOtherNames = New WelroDex.NewCheckBox()
        Me.nlrd_Yes_Unavailability = New WelroDex.NewRadioButton()
        Me.nlrd_No_Unavailability = New WelroDex.NewRadioButton()
        Me.nlchkEmailStaffLeave = New WelroDex.NewCheckBox()
        Me.nlchkEmailAdminLeave = New WelroDex.NewCheckBox()
        Me.nltxtAdminEmailsForLeave = New WelroDex.NewTextBox()
        Me.nlchkMultipleAuth = New WelroDex.NewCheckBox()
        Me.nlgrdEmailDetails = New WelroDex.NewFlexGrid()
        Me.nlrdNoStaffNotes = New WelroDex.NewRadioButton()
        Me.nlrdYesStaffNotes = New WelroDex.NewRadioButton()
        Me.nlchkEmailStaffNotes = New WelroDex.NewCheckBox()
        Me.nltxtAdminStaffnotes = New WelroDex.NewTextBox()
        Me.nlchkMultipleAuthDailyStf = New WelroDex.NewCheckBox()
        Me.nlgrdDailyStaffNotes = New WelroDex.NewFlexGrid()
        Me.nlchkDoNotAllowManualClockin = New WelroDex.NewCheckBox()
        Me.nlchkAllowBlankLocOnManualClock = New WelroDex.NewCheckBox()
        Me.nltxtMobileappDeptPromptText = New WelroDex.NewTextBox()
        Me.nltxtMobileappRolePromptText = New WelroDex.NewTextBox()
        Me.nlchkShowClocktimesOnApp = New WelroDex.NewCheckBox()
        Me.nlchkShowPaidtimesOnApp = New WelroDex.NewCheckBox()
        Me.nltxtSiteName = New WelroDex.NewTextBox()
        Me.nlcmbTimzezones = New WelroDex.NewCombo()
        Me.nltxtworkdaylength = New WelroDex.NewTextBox()
        Me.nltxtstartofworkday = New WelroDex.NewDateTimePicker()
        Me.nltxtexpMaxStaffOnleave = New WelroDex.NewNumericUpDown()
        Me.nlrdNoActivate = New WelroDex.NewRadioButton()
        Me.nlrdyesactivate = New WelroDex.NewRadioButton()
        Me.nlbutSaveInfo = New WelroDex.NewButton()
        Me.nllblSite = New WelroDex.NewLabel()
        Me.nllblTimzezones = New WelroDex.NewLabel()
        Me.nllblAllowStaffEnterUnavportal = New WelroDex.NewLabel()
        Me.nlchkAllowPrivateTravelRecording = New WelroDex.NewCheckBox()
        Me.nlpnlBtns.SuspendLayout()
        Me.SuspendLayout()
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.Location = New System.Drawing.Point(0, 0)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Size = New System.Drawing.Size(900, 96)
        Me.NewTitleBar1.TabIndex = 0
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlpnlBtns
        '
        Me.nlpnlBtns.Controls.Add(Me.nlbutFirst)
        Me.nlpnlBtns.Controls.Add(Me.nlbutback)
        Me.nlpnlBtns.Controls.Add(Me.nlbutnext)
        Me.nlpnlBtns.Controls.Add(Me.nlbutLast)
        Me.nlpnlBtns.Controls.Add(Me.nlbutCancel)
        Me.nlpnlBtns.Controls.Add(Me.nlbutProceedToHome)
        Me.nlpnlBtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.nlpnlBtns.Location = New System.Drawing.Point(0, 650)
        Me.nlpnlBtns.Name = "nlpnlBtns"
        Me.nlpnlBtns.Size = New System.Drawing.Size(900, 50)
        Me.nlpnlBtns.TabIndex = 1
        '
        'nlbutFirst
        '
        Me.nlbutFirst.Location = New System.Drawing.Point(10, 8)
        Me.nlbutFirst.Name = "nlbutFirst"
        Me.nlbutFirst.Size = New System.Drawing.Size(130, 34)
        Me.nlbutFirst.TabIndex = 0
        Me.nlbutFirst.Text = "First"
        '
        'nlbutback
        '
        Me.nlbutback.Location = New System.Drawing.Point(150, 8)
        Me.nlbutback.Name = "nlbutback"
        Me.nlbutback.Size = New System.Drawing.Size(130, 34)
        Me.nlbutback.TabIndex = 1
        Me.nlbutback.Text = "Back"
        '
        'nlbutnext
        '
        Me.nlbutnext.Location = New System.Drawing.Point(290, 8)
        Me.nlbutnext.Name = "nlbutnext"
        Me.nlbutnext.Size = New System.Drawing.Size(130, 34)
        Me.nlbutnext.TabIndex = 2
        Me.nlbutnext.Text = "Next"
        '
        'nlbutLast
        '
        Me.nlbutLast.Location = New System.Drawing.Point(430, 8)
        Me.nlbutLast.Name = "nlbutLast"
        Me.nlbutLast.Size = New System.Drawing.Size(130, 34)
        Me.nlbutLast.TabIndex = 3
        Me.nlbutLast.Text = "Last"
        '
        'nlbutCancel
        '
        Me.nlbutCancel.Location = New System.Drawing.Point(570, 8)
        Me.nlbutCancel.Name = "nlbutCancel"
        Me.nlbutCancel.Size = New System.Drawing.Size(130, 34)
        Me.nlbutCancel.TabIndex = 4
        Me.nlbutCancel.Text = "Cancel"
        '
        'nlbutProceedToHome
        '
        Me.nlbutProceedToHome.Location = New System.Drawing.Point(710, 8)
        Me.nlbutProceedToHome.Name = "nlbutProceedToHome"
        Me.nlbutProceedToHome.Size = New System.Drawing.Size(130, 34)
        Me.nlbutProceedToHome.TabIndex = 5
        Me.nlbutProceedToHome.Text = "Proceed"
        '
        'nlrdExpress
        '
        Me.nlrdExpress.Location = New System.Drawing.Point(20, 106)
        Me.nlrdExpress.Name = "nlrdExpress"
        Me.nlrdExpress.Size = New System.Drawing.Size(600, 25)
        Me.nlrdExpress.TabIndex = 2
        '
        'nlgrdStaff
        '
        Me.nlgrdStaff.Location = New System.Drawing.Point(20, 139)
        Me.nlgrdStaff.Name = "nlgrdStaff"
        Me.nlgrdStaff.Size = New System.Drawing.Size(840, 160)
        Me.nlgrdStaff.TabIndex = 3
        '
        'nlrdAdvanced
        '
        Me.nlrdAdvanced.Location = New System.Drawing.Point(20, 307)
        Me.nlrdAdvanced.Name = "nlrdAdvanced"
        Me.nlrdAdvanced.Size = New System.Drawing.Size(600, 25)
        Me.nlrdAdvanced.TabIndex = 4
        '
        'nlrd_Staffmember_Asadmin
        '
        Me.nlrd_Staffmember_Asadmin.Location = New System.Drawing.Point(20, 340)
        Me.nlrd_Staffmember_Asadmin.Name = "nlrd_Staffmember_Asadmin"
        Me.nlrd_Staffmember_Asadmin.Size = New System.Drawing.Size(600, 25)
        Me.nlrd_Staffmember_Asadmin.TabIndex = 5
        '
        'nlrd_NON_Staffmember_Asadmin
        '
        Me.nlrd_NON_Staffmember_Asadmin.Location = New System.Drawing.Point(20, 373)
        Me.nlrd_NON_Staffmember_Asadmin.Name = "nlrd_NON_Staffmember_Asadmin"
        Me.nlrd_NON_Staffmember_Asadmin.Size = New System.Drawing.Size(600, 25)
        Me.nlrd_NON_Staffmember_Asadmin.TabIndex = 6
        '
        'nltxtAdminstaffname
        '
        Me.nltxtAdminstaffname.Location = New System.Drawing.Point(20, 406)
        Me.nltxtAdminstaffname.Name = "nltxtAdminstaffname"
        Me.nltxtAdminstaffname.Size = New System.Drawing.Size(400, 30)
        Me.nltxtAdminstaffname.TabIndex = 7
        '
        'nltxtemailaddressforadmin
        '
        Me.nltxtemailaddressforadmin.Location = New System.Drawing.Point(20, 444)
        Me.nltxtemailaddressforadmin.Name = "nltxtemailaddressforadmin"
        Me.nltxtemailaddressforadmin.Size = New System.Drawing.Size(400, 30)
        Me.nltxtemailaddressforadmin.TabIndex = 8
        '
        'nlrd_No_Setup_Admin_Now
        '
        Me.nlrd_No_Setup_Admin_Now.Location = New System.Drawing.Point(20, 482)
        Me.nlrd_No_Setup_Admin_Now.Name = "nlrd_No_Setup_Admin_Now"
        Me.nlrd_No_Setup_Admin_Now.Size = New System.Drawing.Size(600, 25)
        Me.nlrd_No_Setup_Admin_Now.TabIndex = 9
        '
        'nlrd_Yes_Setup_Admin_Now
        '
        Me.nlrd_Yes_Setup_Admin_Now.Location = New System.Drawing.Point(20, 515)
        Me.nlrd_Yes_Setup_Admin_Now.Name = "nlrd_Yes_Setup_Admin_Now"
        Me.nlrd_Yes_Setup_Admin_Now.Size = New System.Drawing.Size(600, 25)
        Me.nlrd_Yes_Setup_Admin_Now.TabIndex = 10
        '
        'nlrdExp_YesRosters
        '
        Me.nlrdExp_YesRosters.Location = New System.Drawing.Point(20, 548)
        Me.nlrdExp_YesRosters.Name = "nlrdExp_YesRosters"
        Me.nlrdExp_YesRosters.Size = New System.Drawing.Size(600, 25)
        Me.nlrdExp_YesRosters.TabIndex = 11
        '
        'nlrdExp_NoRosters
        '
        Me.nlrdExp_NoRosters.Location = New System.Drawing.Point(20, 581)
        Me.nlrdExp_NoRosters.Name = "nlrdExp_NoRosters"
        Me.nlrdExp_NoRosters.Size = New System.Drawing.Size(600, 25)
        Me.nlrdExp_NoRosters.TabIndex = 12
        '
        'nlchkexp_showcomplete
        '
        Me.nlchkexp_showcomplete.Location = New System.Drawing.Point(20, 614)
        Me.nlchkexp_showcomplete.Name = "nlchkexp_showcomplete"
        Me.nlchkexp_showcomplete.Size = New System.Drawing.Size(600, 25)
        Me.nlchkexp_showcomplete.TabIndex = 13
        '
        'nlrdExp_YesLeave
        '
        Me.nlrdExp_YesLeave.Location = New System.Drawing.Point(20, 647)
        Me.nlrdExp_YesLeave.Name = "nlrdExp_YesLeave"
        Me.nlrdExp_YesLeave.Size = New System.Drawing.Size(600, 25)
        Me.nlrdExp_YesLeave.TabIndex = 14
        '
        'nlrdExp_NoLeave
        '
        Me.nlrdExp_NoLeave.Location = New System.Drawing.Point(20, 680)
        Me.nlrdExp_NoLeave.Name = "nlrdExp_NoLeave"
        Me.nlrdExp_NoLeave.Size = New System.Drawing.Size(600, 25)
        Me.nlrdExp_NoLeave.TabIndex = 15
        '
        'nlchkEXPShowNames
        '
        Me.nlchkEXPShowNames.Location = New System.Drawing.Point(20, 713)
        Me.nlchkEXPShowNames.Name = "nlchkEXPShowNames"
        Me.nlchkEXPShowNames.Size = New System.Drawing.Size(600, 25)
        Me.nlchkEXPShowNames.TabIndex = 16
        '
        'nlchkEXPSupressnames
        '
        Me.nlchkEXPSupressnames.Location = New System.Drawing.Point(20, 746)
        Me.nlchkEXPSupressnames.Name = "nlchkEXPSupressnames"
        Me.nlchkEXPSupressnames.Size = New System.Drawing.Size(600, 25)
        Me.nlchkEXPSupressnames.TabIndex = 17
        '
        'nlrdExp_YesAvailability
        '
        Me.nlrdExp_YesAvailability.Location = New System.Drawing.Point(20, 779)
        Me.nlrdExp_YesAvailability.Name = "nlrdExp_YesAvailability"
        Me.nlrdExp_YesAvailability.Size = New System.Drawing.Size(600, 25)
        Me.nlrdExp_YesAvailability.TabIndex = 18
        '
        'nlrdExp_NoAvailability
        '
        Me.nlrdExp_NoAvailability.Location = New System.Drawing.Point(20, 812)
        Me.nlrdExp_NoAvailability.Name = "nlrdExp_NoAvailability"
        Me.nlrdExp_NoAvailability.Size = New System.Drawing.Size(600, 25)
        Me.nlrdExp_NoAvailability.TabIndex = 19
        '
        'nlrd_Yes_Roster
        '
        Me.nlrd_Yes_Roster.Location = New System.Drawing.Point(20, 845)
        Me.nlrd_Yes_Roster.Name = "nlrd_Yes_Roster"
        Me.nlrd_Yes_Roster.Size = New System.Drawing.Size(600, 25)
        Me.nlrd_Yes_Roster.TabIndex = 20
        '
        'nlrd_No_Roster
        '
        Me.nlrd_No_Roster.Location = New System.Drawing.Point(20, 878)
        Me.nlrd_No_Roster.Name = "nlrd_No_Roster"
        Me.nlrd_No_Roster.Size = New System.Drawing.Size(600, 25)
        Me.nlrd_No_Roster.TabIndex = 21
        '
        'nlchkViewCompleteRoster
        '
        Me.nlchkViewCompleteRoster.Location = New System.Drawing.Point(20, 911)
        Me.nlchkViewCompleteRoster.Name = "nlchkViewCompleteRoster"
        Me.nlchkViewCompleteRoster.Size = New System.Drawing.Size(600, 25)
        Me.nlchkViewCompleteRoster.TabIndex = 22
        '
        'nlchkViewUnpublished
        '
        Me.nlchkViewUnpublished.Location = New System.Drawing.Point(20, 944)
        Me.nlchkViewUnpublished.Name = "nlchkViewUnpublished"
        Me.nlchkViewUnpublished.Size = New System.Drawing.Size(600, 25)
        Me.nlchkViewUnpublished.TabIndex = 23
        '
        'nlcmbFormatOfName
        '
        Me.nlcmbFormatOfName.Location = New System.Drawing.Point(20, 977)
        Me.nlcmbFormatOfName.Name = "nlcmbFormatOfName"
        Me.nlcmbFormatOfName.Size = New System.Drawing.Size(300, 30)
        Me.nlcmbFormatOfName.TabIndex = 24
        '
        'nlrd_Yes_Allowleave
        '
        Me.nlrd_Yes_Allowleave.Location = New System.Drawing.Point(20, 1015)
        Me.nlrd_Yes_Allowleave.Name = "nlrd_Yes_Allowleave"
        Me.nlrd_Yes_Allowleave.Size = New System.Drawing.Size(600, 25)
        Me.nlrd_Yes_Allowleave.TabIndex = 25
        '
        'nlrd_No_Allowleave
        '
        Me.nlrd_No_Allowleave.Location = New System.Drawing.Point(20, 1048)
        Me.nlrd_No_Allowleave.Name = "nlrd_No_Allowleave"
        Me.nlrd_No_Allowleave.Size = New System.Drawing.Size(600, 25)
        Me.nlrd_No_Allowleave.TabIndex = 26
        '
        'nlchkBackDateLeave
        '
        Me.nlchkBackDateLeave.Location = New System.Drawing.Point(20, 1081)
        Me.nlchkBackDateLeave.Name = "nlchkBackDateLeave"
        Me.nlchkBackDateLeave.Size = New System.Drawing.Size(600, 25)
        Me.nlchkBackDateLeave.TabIndex = 27
        '
        'nlchkAllowLVIntoPubRoster
        '
        Me.nlchkAllowLVIntoPubRoster.Location = New System.Drawing.Point(20, 1114)
        Me.nlchkAllowLVIntoPubRoster.Name = "nlchkAllowLVIntoPubRoster"
        Me.nlchkAllowLVIntoPubRoster.Size = New System.Drawing.Size(600, 25)
        Me.nlchkAllowLVIntoPubRoster.TabIndex = 28
        '
        'nlchkShowOtherCounts
        '
        Me.nlchkShowOtherCounts.Location = New System.Drawing.Point(20, 1147)
        Me.nlchkShowOtherCounts.Name = "nlchkShowOtherCounts"
        Me.nlchkShowOtherCounts.Size = New System.Drawing.Size(600, 25)
        Me.nlchkShowOtherCounts.TabIndex = 29
        '
        'nlchkShowOtherNames
        '
        Me.nlchkShowOtherNames.Location = New System.Drawing.Point(20, 1180)
        Me.nlchkShowOtherNames.Name = "nlchkShowOtherNames"
        Me.nlchkShowOtherNames.Size = New System.Drawing.Size(600, 25)
        Me.nlchkShowOtherNames.TabIndex = 30
        '
        'nlrd_Yes_Unavailability
        '
        Me.nlrd_Yes_Unavailability.Location = New System.Drawing.Point(20, 1213)
        Me.nlrd_Yes_Unavailability.Name = "nlrd_Yes_Unavailability"
        Me.nlrd_Yes_Unavailability.Size = New System.Drawing.Size(600, 25)
        Me.nlrd_Yes_Unavailability.TabIndex = 31
        '
        'nlrd_No_Unavailability
        '
        Me.nlrd_No_Unavailability.Location = New System.Drawing.Point(20, 1246)
        Me.nlrd_No_Unavailability.Name = "nlrd_No_Unavailability"
        Me.nlrd_No_Unavailability.Size = New System.Drawing.Size(600, 25)
        Me.nlrd_No_Unavailability.TabIndex = 32
        '
        'nlchkEmailStaffLeave
        '
        Me.nlchkEmailStaffLeave.Location = New System.Drawing.Point(20, 1279)
        Me.nlchkEmailStaffLeave.Name = "nlchkEmailStaffLeave"
        Me.nlchkEmailStaffLeave.Size = New System.Drawing.Size(600, 25)
        Me.nlchkEmailStaffLeave.TabIndex = 33
        '
        'nlchkEmailAdminLeave
        '
        Me.nlchkEmailAdminLeave.Location = New System.Drawing.Point(20, 1312)
        Me.nlchkEmailAdminLeave.Name = "nlchkEmailAdminLeave"
        Me.nlchkEmailAdminLeave.Size = New System.Drawing.Size(600, 25)
        Me.nlchkEmailAdminLeave.TabIndex = 34
        '
        'nltxtAdminEmailsForLeave
        '
        Me.nltxtAdminEmailsForLeave.Location = New System.Drawing.Point(20, 1345)
        Me.nltxtAdminEmailsForLeave.Name = "nltxtAdminEmailsForLeave"
        Me.nltxtAdminEmailsForLeave.Size = New System.Drawing.Size(400, 30)
        Me.nltxtAdminEmailsForLeave.TabIndex = 35
        '
        'nlchkMultipleAuth
        '
        Me.nlchkMultipleAuth.Location = New System.Drawing.Point(20, 1383)
        Me.nlchkMultipleAuth.Name = "nlchkMultipleAuth"
        Me.nlchkMultipleAuth.Size = New System.Drawing.Size(600, 25)
        Me.nlchkMultipleAuth.TabIndex = 36
        '
        'nlgrdEmailDetails
        '
        Me.nlgrdEmailDetails.Location = New System.Drawing.Point(20, 1416)
        Me.nlgrdEmailDetails.Name = "nlgrdEmailDetails"
        Me.nlgrdEmailDetails.Size = New System.Drawing.Size(840, 160)
        Me.nlgrdEmailDetails.TabIndex = 37
        '
        'nlrdNoStaffNotes
        '
        Me.nlrdNoStaffNotes.Location = New System.Drawing.Point(20, 1584)
        Me.nlrdNoStaffNotes.Name = "nlrdNoStaffNotes"
        Me.nlrdNoStaffNotes.Size = New System.Drawing.Size(600, 25)
        Me.nlrdNoStaffNotes.TabIndex = 38
        '
        'nlrdYesStaffNotes
        '
        Me.nlrdYesStaffNotes.Location = New System.Drawing.Point(20, 1617)
        Me.nlrdYesStaffNotes.Name = "nlrdYesStaffNotes"
        Me.nlrdYesStaffNotes.Size = New System.Drawing.Size(600, 25)
        Me.nlrdYesStaffNotes.TabIndex = 39
        '
        'nlchkEmailStaffNotes
        '
        Me.nlchkEmailStaffNotes.Location = New System.Drawing.Point(20, 1650)
        Me.nlchkEmailStaffNotes.Name = "nlchkEmailStaffNotes"
        Me.nlchkEmailStaffNotes.Size = New System.Drawing.Size(600, 25)
        Me.nlchkEmailStaffNotes.TabIndex = 40
        '
        'nltxtAdminStaffnotes
        '
        Me.nltxtAdminStaffnotes.Location = New System.Drawing.Point(20, 1683)
        Me.nltxtAdminStaffnotes.Name = "nltxtAdminStaffnotes"
        Me.nltxtAdminStaffnotes.Size = New System.Drawing.Size(400, 30)
        Me.nltxtAdminStaffnotes.TabIndex = 41
        '
        'nlchkMultipleAuthDailyStf
        '
        Me.nlchkMultipleAuthDailyStf.Location = New System.Drawing.Point(20, 1721)
        Me.nlchkMultipleAuthDailyStf.Name = "nlchkMultipleAuthDailyStf"
        Me.nlchkMultipleAuthDailyStf.Size = New System.Drawing.Size(600, 25)
        Me.nlchkMultipleAuthDailyStf.TabIndex = 42
        '
        'nlgrdDailyStaffNotes
        '
        Me.nlgrdDailyStaffNotes.Location = New System.Drawing.Point(20, 1754)
        Me.nlgrdDailyStaffNotes.Name = "nlgrdDailyStaffNotes"
        Me.nlgrdDailyStaffNotes.Size = New System.Drawing.Size(840, 160)
        Me.nlgrdDailyStaffNotes.TabIndex = 43
        '
        'nlchkDoNotAllowManualClockin
        '
        Me.nlchkDoNotAllowManualClockin.Location = New System.Drawing.Point(20, 1922)
        Me.nlchkDoNotAllowManualClockin.Name = "nlchkDoNotAllowManualClockin"
        Me.nlchkDoNotAllowManualClockin.Size = New System.Drawing.Size(600, 25)
        Me.nlchkDoNotAllowManualClockin.TabIndex = 44
        '
        'nlchkAllowBlankLocOnManualClock
        '
        Me.nlchkAllowBlankLocOnManualClock.Location = New System.Drawing.Point(20, 1955)
        Me.nlchkAllowBlankLocOnManualClock.Name = "nlchkAllowBlankLocOnManualClock"
        Me.nlchkAllowBlankLocOnManualClock.Size = New System.Drawing.Size(600, 25)
        Me.nlchkAllowBlankLocOnManualClock.TabIndex = 45
        '
        'nltxtMobileappDeptPromptText
        '
        Me.nltxtMobileappDeptPromptText.Location = New System.Drawing.Point(20, 1988)
        Me.nltxtMobileappDeptPromptText.Name = "nltxtMobileappDeptPromptText"
        Me.nltxtMobileappDeptPromptText.Size = New System.Drawing.Size(400, 30)
        Me.nltxtMobileappDeptPromptText.TabIndex = 46
        '
        'nltxtMobileappRolePromptText
        '
        Me.nltxtMobileappRolePromptText.Location = New System.Drawing.Point(20, 2026)
        Me.nltxtMobileappRolePromptText.Name = "nltxtMobileappRolePromptText"
        Me.nltxtMobileappRolePromptText.Size = New System.Drawing.Size(400, 30)
        Me.nltxtMobileappRolePromptText.TabIndex = 47
        '
        'nlchkShowClocktimesOnApp
        '
        Me.nlchkShowClocktimesOnApp.Location = New System.Drawing.Point(20, 2064)
        Me.nlchkShowClocktimesOnApp.Name = "nlchkShowClocktimesOnApp"
        Me.nlchkShowClocktimesOnApp.Size = New System.Drawing.Size(600, 25)
        Me.nlchkShowClocktimesOnApp.TabIndex = 48
        '
        'nlchkShowPaidtimesOnApp
        '
        Me.nlchkShowPaidtimesOnApp.Location = New System.Drawing.Point(20, 2097)
        Me.nlchkShowPaidtimesOnApp.Name = "nlchkShowPaidtimesOnApp"
        Me.nlchkShowPaidtimesOnApp.Size = New System.Drawing.Size(600, 25)
        Me.nlchkShowPaidtimesOnApp.TabIndex = 49
        '
        'nltxtSiteName
        '
        Me.nltxtSiteName.Location = New System.Drawing.Point(20, 2130)
        Me.nltxtSiteName.Name = "nltxtSiteName"
        Me.nltxtSiteName.Size = New System.Drawing.Size(400, 30)
        Me.nltxtSiteName.TabIndex = 50
        '
        'nlcmbTimzezones
        '
        Me.nlcmbTimzezones.Location = New System.Drawing.Point(20, 2168)
        Me.nlcmbTimzezones.Name = "nlcmbTimzezones"
        Me.nlcmbTimzezones.Size = New System.Drawing.Size(300, 30)
        Me.nlcmbTimzezones.TabIndex = 51
        '
        'nltxtworkdaylength
        '
        Me.nltxtworkdaylength.Location = New System.Drawing.Point(20, 2206)
        Me.nltxtworkdaylength.Name = "nltxtworkdaylength"
        Me.nltxtworkdaylength.Size = New System.Drawing.Size(400, 30)
        Me.nltxtworkdaylength.TabIndex = 52
        '
        'nltxtstartofworkday
        '
        Me.nltxtstartofworkday.Location = New System.Drawing.Point(20, 2244)
        Me.nltxtstartofworkday.Name = "nltxtstartofworkday"
        Me.nltxtstartofworkday.Size = New System.Drawing.Size(160, 30)
        Me.nltxtstartofworkday.TabIndex = 53
        '
        'nltxtexpMaxStaffOnleave
        '
        Me.nltxtexpMaxStaffOnleave.Location = New System.Drawing.Point(20, 2282)
        Me.nltxtexpMaxStaffOnleave.Name = "nltxtexpMaxStaffOnleave"
        Me.nltxtexpMaxStaffOnleave.Size = New System.Drawing.Size(100, 30)
        Me.nltxtexpMaxStaffOnleave.TabIndex = 54
        '
        'nlrdNoActivate
        '
        Me.nlrdNoActivate.Location = New System.Drawing.Point(20, 2320)
        Me.nlrdNoActivate.Name = "nlrdNoActivate"
        Me.nlrdNoActivate.Size = New System.Drawing.Size(600, 25)
        Me.nlrdNoActivate.TabIndex = 55
        '
        'nlrdyesactivate
        '
        Me.nlrdyesactivate.Location = New System.Drawing.Point(20, 2353)
        Me.nlrdyesactivate.Name = "nlrdyesactivate"
        Me.nlrdyesactivate.Size = New System.Drawing.Size(600, 25)
        Me.nlrdyesactivate.TabIndex = 56
        '
        'nlbutSaveInfo
        '
        Me.nlbutSaveInfo.Location = New System.Drawing.Point(20, 2386)
        Me.nlbutSaveInfo.Name = "nlbutSaveInfo"
        Me.nlbutSaveInfo.Size = New System.Drawing.Size(130, 30)
        Me.nlbutSaveInfo.TabIndex = 57
        Me.nlbutSaveInfo.Text = "Save"
        '
        'nllblSite
        '
        Me.nllblSite.Location = New System.Drawing.Point(20, 2424)
        Me.nllblSite.Name = "nllblSite"
        Me.nllblSite.Size = New System.Drawing.Size(600, 20)
        Me.nllblSite.TabIndex = 58
        '
        'nllblTimzezones
        '
        Me.nllblTimzezones.Location = New System.Drawing.Point(20, 2452)
        Me.nllblTimzezones.Name = "nllblTimzezones"
        Me.nllblTimzezones.Size = New System.Drawing.Size(600, 20)
        Me.nllblTimzezones.TabIndex = 59
        '
        'nllblAllowStaffEnterUnavportal
        '
        Me.nllblAllowStaffEnterUnavportal.Location = New System.Drawing.Point(20, 2480)
        Me.nllblAllowStaffEnterUnavportal.Name = "nllblAllowStaffEnterUnavportal"
        Me.nllblAllowStaffEnterUnavportal.Size = New System.Drawing.Size(600, 20)
        Me.nllblAllowStaffEnterUnavportal.TabIndex = 60
        '
        'nlchkAllowPrivateTravelRecording
        '
        Me.nlchkAllowPrivateTravelRecording.Location = New System.Drawing.Point(20, 2508)
        Me.nlchkAllowPrivateTravelRecording.Name = "nlchkAllowPrivateTravelRecording"
        Me.nlchkAllowPrivateTravelRecording.Size = New System.Drawing.Size(600, 25)
        Me.nlchkAllowPrivateTravelRecording.TabIndex = 61
        '
        'frmNewLookPortalSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(900, 700)
        Me.Controls.Add(Me.nlchkAllowPrivateTravelRecording)
        Me.Controls.Add(Me.nllblAllowStaffEnterUnavportal)
        Me.Controls.Add(Me.nllblTimzezones)
        Me.Controls.Add(Me.nllblSite)
        Me.Controls.Add(Me.nlbutSaveInfo)
        Me.Controls.Add(Me.nlrdyesactivate)
        Me.Controls.Add(Me.nlrdNoActivate)
        Me.Controls.Add(Me.nltxtexpMaxStaffOnleave)
        Me.Controls.Add(Me.nltxtstartofworkday)
        Me.Controls.Add(Me.nltxtworkdaylength)
        Me.Controls.Add(Me.nlcmbTimzezones)
        Me.Controls.Add(Me.nltxtSiteName)
        Me.Controls.Add(Me.nlchkShowPaidtimesOnApp)
        Me.Controls.Add(Me.nlchkShowClocktimesOnApp)
        Me.Controls.Add(Me.nltxtMobileappRolePromptText)
        Me.Controls.Add(Me.nltxtMobileappDeptPromptText)
        Me.Controls.Add(Me.nlchkAllowBlankLocOnManualClock)
        Me.Controls.Add(Me.nlchkDoNotAllowManualClockin)
        Me.Controls.Add(Me.nlgrdDailyStaffNotes)
        Me.Controls.Add(Me.nlchkMultipleAuthDailyStf)
        Me.Controls.Add(Me.nltxtAdminStaffnotes)
        Me.Controls.Add(Me.nlchkEmailStaffNotes)
        Me.Controls.Add(Me.nlrdYesStaffNotes)
        Me.Controls.Add(Me.nlrdNoStaffNotes)
        Me.Controls.Add(Me.nlgrdEmailDetails)
        Me.Controls.Add(Me.nlchkMultipleAuth)
        Me.Controls.Add(Me.nltxtAdminEmailsForLeave)
        Me.Controls.Add(Me.nlchkEmailAdminLeave)
        Me.Controls.Add(Me.nlchkEmailStaffLeave)
        Me.Controls.Add(Me.nlrd_No_Unavailability)
        Me.Controls.Add(Me.nlrd_Yes_Unavailability)
        Me.Controls.Add(Me.nlchkShowOtherNames)
        Me.Controls.Add(Me.nlchkShowOtherCounts)
        Me.Controls.Add(Me.nlchkAllowLVIntoPubRoster)
        Me.Controls.Add(Me.nlchkBackDateLeave)
        Me.Controls.Add(Me.nlrd_No_Allowleave)
        Me.Controls.Add(Me.nlrd_Yes_Allowleave)
        Me.Controls.Add(Me.nlcmbFormatOfName)
        Me.Controls.Add(Me.nlchkViewUnpublished)
        Me.Controls.Add(Me.nlchkViewCompleteRoster)
        Me.Controls.Add(Me.nlrd_No_Roster)
        Me.Controls.Add(Me.nlrd_Yes_Roster)
        Me.Controls.Add(Me.nlrdExp_NoAvailability)
        Me.Controls.Add(Me.nlrdExp_YesAvailability)
        Me.Controls.Add(Me.nlchkEXPSupressnames)
        Me.Controls.Add(Me.nlchkEXPShowNames)
        Me.Controls.Add(Me.nlrdExp_NoLeave)
        Me.Controls.Add(Me.nlrdExp_YesLeave)
        Me.Controls.Add(Me.nlchkexp_showcomplete)
        Me.Controls.Add(Me.nlrdExp_NoRosters)
        Me.Controls.Add(Me.nlrdExp_YesRosters)
        Me.Controls.Add(Me.nlrd_Yes_Setup_Admin_Now)
        Me.Controls.Add(Me.nlrd_No_Setup_Admin_Now)
        Me.Controls.Add(Me.nltxtemailaddressforadmin)
        Me.Controls.Add(Me.nltxtAdminstaffname)
        Me.Controls.Add(Me.nlrd_NON_Staffmember_Asadmin)
        Me.Controls.Add(Me.nlrd_Staffmember_Asadmin)
        Me.Controls.Add(Me.nlrdAdvanced)
        Me.Controls.Add(Me.nlgrdStaff)
        Me.Controls.Add(Me.nlrdExpress)
        Me.Controls.Add(Me.nlpnlBtns)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Name = "frmNewLookPortalSetup"
        Me.nlpnlBtns.ResumeLayout(False)
        Me.ResumeLayout(False)
        AddHandler Me.Load, AddressOf HandleFormLoad
    End Sub
End Class
End Namespace
