' Maps the portal setup wizard inherited from frmPortalSetup onto a second set of controls whose
' names carry the nl prefix. Its one method passes each base control, with its nl counterpart, to
' a ControlHelpers routine. The controls cover navigation buttons, yes/no radio pairs, check
' boxes, text fields, grids, labels and final action buttons. Most pairs go through
' ReplaceControl. The three grids use CopyFlexGridSettings, and the maximum-staff-on-leave field
' uses CopyNumericUpDownSettings.
Imports AppSettings

Namespace WelroDex
Partial Class frmNewLookPortalSetup
    Inherits frmPortalSetup

    ''' <summary>
    ''' Every line follows one pattern: the base control comes first and its nl-prefixed match
    ''' second. A control added to the new look needs a matching line here in that order, using the
    ''' helper for its kind: grid, numeric up-down or any other control.
    ''' </summary>
    Public Sub InitaliseForNewLook()
        ControlHelpers.ReplaceControl(butCancel, nlbutCancel)
        ControlHelpers.ReplaceControl(butFirst, nlbutFirst)
        ControlHelpers.ReplaceControl(butBack, nlbutBack)
        ControlHelpers.ReplaceControl(butnext, nlbutnext)
        ControlHelpers.ReplaceControl(butLast, nlbutLast)
        ' The button panel is paired only after the five navigation buttons have each been paired.
        ControlHelpers.ReplaceControl(pnlBtns, nlpnlBtns)
        ControlHelpers.ReplaceControl(rdExpress, nlrdExpress)
        ControlHelpers.ReplaceControl(rdAdvanced, nlrdAdvanced)
        ' This grid is one of three sent to CopyFlexGridSettings instead of ReplaceControl. All
        ' three calls pass True as the third argument.
        ControlHelpers.CopyFlexGridSettings(grdStaff, nlgrdStaff, True)
        ' The admin setup radio pairs and the admin name and email fields are paired together as
        ' one group.
        ControlHelpers.ReplaceControl(rd_Staffmember_Asadmin, nlrd_Staffmember_Asadmin)
        ControlHelpers.ReplaceControl(rd_NON_Staffmember_Asadmin, nlrd_NON_Staffmember_Asadmin)
        ControlHelpers.ReplaceControl(txtAdminstaffname, nltxtAdminstaffname)
        ControlHelpers.ReplaceControl(txtemailaddressforadmin, nltxtemailaddressforadmin)
        ControlHelpers.ReplaceControl(rd_No_Setup_Admin_Now, nlrd_No_Setup_Admin_Now)
        ControlHelpers.ReplaceControl(rd_Yes_Setup_Admin_Now, nlrd_Yes_Setup_Admin_Now)
        ' The express-mode pairs for rosters, leave and availability come next, each with its
        ' related check boxes.
        ControlHelpers.ReplaceControl(rdExp_NoRosters, nlrdExp_NoRosters)
        ControlHelpers.ReplaceControl(rdExp_YesRosters, nlrdExp_YesRosters)
        ControlHelpers.ReplaceControl(chkexp_showcomplete, nlchkexp_showcomplete)
        ControlHelpers.ReplaceControl(rdExp_NoLeave, nlrdExp_NoLeave)
        ControlHelpers.ReplaceControl(rdExp_YesLeave, nlrdExp_YesLeave)
        ControlHelpers.ReplaceControl(chkEXPShowNames, nlchkEXPShowNames)
        ControlHelpers.ReplaceControl(chkEXPSupressnames, nlchkEXPSupressnames)
        ControlHelpers.ReplaceControl(rdExp_NoAvailability, nlrdExp_NoAvailability)
        ControlHelpers.ReplaceControl(rdExp_YesAvailability, nlrdExp_YesAvailability)
        ControlHelpers.ReplaceControl(rd_No_Roster, nlrd_No_Roster)
        ControlHelpers.ReplaceControl(rd_Yes_Roster, nlrd_Yes_Roster)
        ControlHelpers.ReplaceControl(chkViewUnpublished, nlchkViewUnpublished)
        ControlHelpers.ReplaceControl(chkViewCompleteRoster, nlchkViewCompleteRoster)
        ControlHelpers.ReplaceControl(cmbFormatOfName, nlcmbFormatOfName)
        ControlHelpers.ReplaceControl(rd_No_Allowleave, nlrd_No_Allowleave)
        ControlHelpers.ReplaceControl(rd_Yes_Allowleave, nlrd_Yes_Allowleave)
        ControlHelpers.ReplaceControl(chkShowOtherNames, nlchkShowOtherNames)
        ControlHelpers.ReplaceControl(chkShowOtherCounts, nlchkShowOtherCounts)
        ControlHelpers.ReplaceControl(chkAllowLVIntoPubRoster, nlchkAllowLVIntoPubRoster)
        ControlHelpers.ReplaceControl(chkBackDateLeave, nlchkBackDateLeave)
        ControlHelpers.ReplaceControl(rd_No_Unavailability, nlrd_No_Unavailability)
        ControlHelpers.ReplaceControl(rd_Yes_Unavailability, nlrd_Yes_Unavailability)
        ControlHelpers.ReplaceControl(chkEmailStaffLeave, nlchkEmailStaffLeave)
        ControlHelpers.ReplaceControl(chkEmailAdminLeave, nlchkEmailAdminLeave)
        ControlHelpers.ReplaceControl(txtAdminEmailsForLeave, nltxtAdminEmailsForLeave)
        ControlHelpers.ReplaceControl(chkMultipleAuth, nlchkMultipleAuth)
        ' The email details grid goes through the same grid helper, with the same True flag, as
        ' the staff grid above.
        ControlHelpers.CopyFlexGridSettings(grdEmailDetails, nlgrdEmailDetails, True)
        ControlHelpers.ReplaceControl(rdNoStaffNotes, nlrdNoStaffNotes)
        ControlHelpers.ReplaceControl(rdYesStaffNotes, nlrdYesStaffNotes)
        ControlHelpers.ReplaceControl(chkEmailStaffNotes, nlchkEmailStaffNotes)
        ControlHelpers.ReplaceControl(txtAdminStaffnotes, nltxtAdminStaffnotes)
        ControlHelpers.ReplaceControl(chkMultipleAuthDailyStf, nlchkMultipleAuthDailyStf)
        ' The daily staff notes grid is the third and last grid. It is handled like the other two.
        ControlHelpers.CopyFlexGridSettings(grdDailyStaffNotes, nlgrdDailyStaffNotes, True)
        ControlHelpers.ReplaceControl(chkDoNotAllowManualClockin, nlchkDoNotAllowManualClockin)
        ControlHelpers.ReplaceControl(chkAllowBlankLocOnManualClock, nlchkAllowBlankLocOnManualClock)
        ControlHelpers.ReplaceControl(txtMobileappDeptPromptText, nltxtMobileappDeptPromptText)
        ControlHelpers.ReplaceControl(txtMobileappRolePromptText, nltxtMobileappRolePromptText)
        ControlHelpers.ReplaceControl(chkShowClocktimesOnApp, nlchkShowClocktimesOnApp)
        ControlHelpers.ReplaceControl(chkShowPaidtimesOnApp, nlchkShowPaidtimesOnApp)
        ControlHelpers.ReplaceControl(chkAllowPrivateTravelRecording, nlchkAllowPrivateTravelRecording)
        ControlHelpers.ReplaceControl(txtsitename, nltxtsitename)
        ControlHelpers.ReplaceControl(cmbTimzezones, nlcmbTimzezones)
        ControlHelpers.ReplaceControl(txtworkdaylength, nltxtworkdaylength)
        ControlHelpers.ReplaceControl(txtstartofworkday, nltxtstartofworkday)
        ' This is the only control passed to CopyNumericUpDownSettings. A new numeric up-down
        ' field would follow this call rather than ReplaceControl.
        ControlHelpers.CopyNumericUpDownSettings(txtExpMaxStaffOnLeave, nltxtExpMaxStaffOnLeave)
        ' Labels are paired through ReplaceControl in the same way as input controls.
        ControlHelpers.ReplaceControl(lblSite, nllblSite)
        ControlHelpers.ReplaceControl(lblTimzezones, nllblTimzezones)
        ControlHelpers.ReplaceControl(lblAllowStaffEnterUnavportal, nllblAllowStaffEnterUnavportal)
        ControlHelpers.ReplaceControl(rdNoActivate, nlrdNoActivate)
        ControlHelpers.ReplaceControl(rdyesactivate, nlrdyesactivate)
        ' The save and proceed buttons are the last pairs the method handles.
        ControlHelpers.ReplaceControl(butSaveInfo, nlbutSaveInfo)
        ControlHelpers.ReplaceControl(butProceedToHome, nlbutProceedToHome)
    End Sub

End Class
End Namespace
