' Shared pass-through helpers let other code reach the roster settings form's controls and set
' common WinForms properties using only Object-typed arguments. Setters cast the first argument to
' frmNewLookSettingsRoster and store a cast control into one field. Getters return a field as
' Object. The remaining helpers cast to a framework type such as Control, ButtonBase, TextBoxBase
' or ComboBox and set or read one property. They compose into a layout sequence: fetch a
' container, suspend its layout, set anchor, location, name, size and tab index on a child, then
' add it to the container's Controls, with the matching ResumeLayout left to the caller.
Imports System.Runtime.CompilerServices

Namespace WelroDex
Partial Class frmNewLookSettingsRoster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each helper carries NoInlining, so the JIT keeps it as its own call and it shows as a
    ''' distinct frame in stack traces. This setter overwrites nlpRoster. A reference a caller
    ''' already got through GetRoster still points at the old panel.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetRosterPanel(target As Object, value As Object)
        ' DirectCast on value accepts Nothing and stores Nothing. A control of another type, even
        ' a Control that is not a Panel, raises InvalidCastException before the field changes.
        DirectCast(target, frmNewLookSettingsRoster).nlpRoster = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetOnlyPrintDaysWithShiftsCheck(target As Object, value As Object)
        ' GetOnlyPrintDaysWithShiftsCheck reads this same field back, so it returns Nothing until
        ' this setter has run with a non-null control.
        DirectCast(target, frmNewLookSettingsRoster).nckOnlyPrintDaysWithShifts = DirectCast(value, NewCheckBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetAllowDailyNoteCheck(target As Object, value As Object)
        ' The value must be a NewGroupCheck or derive from it. Passing a NewCheckBox here fails
        ' the cast unless that type also derives from NewGroupCheck.
        DirectCast(target, frmNewLookSettingsRoster).nchkAllowDailyNote = DirectCast(value, NewGroupCheck)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetDeptsAlphaCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nckDeptsAlpha = DirectCast(value, NewCheckBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetSortingCombo(target As Object, value As Object)
        ' ncoSorting is read back through GetSortingCombo. That result can be handed to
        ' GetComboText to read the current entry.
        DirectCast(target, frmNewLookSettingsRoster).ncoSorting = DirectCast(value, NewCombo)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetBreaksInsteadOfDeptsCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nckBreaksInsteadOfDepts = DirectCast(value, NewCheckBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetBreaksCombo(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).ncoBreaks = DirectCast(value, NewCombo)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetNoPrintUnassignedCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nckNoPrintUnassigned = DirectCast(value, NewCheckBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetDayByDayCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nckDayByDay = DirectCast(value, NewGroupCheck)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetDetailedCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nckDetailed = DirectCast(value, NewCheckBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetPrintAllStaffCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nckPrintAllStaff = DirectCast(value, NewCheckBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetAllDeptShiftsCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nckAllDeptShifts = DirectCast(value, NewCheckBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetDailyStaffCountCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nckDailyStaffCount = DirectCast(value, NewCheckBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetShiftchangeConfirmationPanel(target As Object, value As Object)
        ' nlpShiftchangeConfirmation is typed as a plain Panel. GetShiftchangeConfirmationList
        ' returns this same field.
        DirectCast(target, frmNewLookSettingsRoster).nlpShiftchangeConfirmation = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetCompareLveTplCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nchkCompareLveTpl = DirectCast(value, NewCheckBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetFirstPubasChangeCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nchkFirstPubasChange = DirectCast(value, NewCheckBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetRequireConfirmGroupCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nchkRequireConfirm = DirectCast(value, NewGroupCheck)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetSendEmailOrPushGroupCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nchkSendEmailOrPush = DirectCast(value, NewGroupCheck)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetSecondaryLabel(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).NewLabel13 = DirectCast(value, NewLabel)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetSCSiteEmailPushText(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).ntxtSCSiteEmailPush = DirectCast(value, NewTextBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetPanel1(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).Panel1 = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetSCUseDeptsEmailGroupCheck(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nchkSCUseDeptsEmail = DirectCast(value, NewGroupCheck)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetPubChangeFootText(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).txtPubChangeFoot = DirectCast(value, NewTextBox)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetMainSplitter(target As Object, value As Object)
        ' The cast here is to ClientControls.ButtonListPanel. GetSplitterPanel1 and
        ' GetSplitterPanel2 cast to SplitContainer instead, so they work on nssMain only if that
        ' type derives from SplitContainer.
        DirectCast(target, frmNewLookSettingsRoster).nssMain = DirectCast(value, ClientControls.ButtonListPanel)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetDoneButton(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nbtDone = DirectCast(value, NewButton)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetCancelButton(target As Object, value As Object)
        DirectCast(target, frmNewLookSettingsRoster).nbtCancel = DirectCast(value, NewButton)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPublishingPanel(target As Object) As Object
        ' Getters hand back the field typed as Object, and the property setters below cast it
        ' again. Nothing checks the control's type until that second cast, so a mismatch surfaces
        ' at the setter call rather than here.
        Return DirectCast(target, frmNewLookSettingsRoster).nlpPublishing
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SuspendControlLayout(target As Object)
        ' SuspendLayout adds one to the control's suspend count. Layout stays deferred until
        ' ResumeLayout has been called the same number of times, so every call needs a matching
        ' resume.
        DirectCast(target, System.Windows.Forms.Control).SuspendLayout()
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPublishRostersCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckPublishRosters
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetEmailChangesCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckEmailChanges
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetEnableDefaultRoleCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckEnableDefaultRoleForPH
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetLeaveTemplateCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckLeaveTemplate
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetLeaveRotationsUpDown(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nudLeaveRotations
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub BeginInitSupport(target As Object)
        ' BeginInit opens an ISupportInitialize batch, and EndInit must follow once all values are
        ' set. For a NumericUpDown, setting Value to 500 while Maximum is still 100 throws outside
        ' such a batch. Inside it, the range check waits for EndInit.
        DirectCast(target, System.ComponentModel.ISupportInitialize).BeginInit()
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetMaxSplitMinsCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckMaxSplitMins
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetMaxSplitMinsUpDown(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nudMaxSplitMins
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetRotationsUpDown(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nudRotations
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSetBudgetCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckSetBudget
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPcntLoadingCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckPcntLoading
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadAmountCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckSpreadAmount
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCustomFooterByEmpCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckCustomFooterByEmp
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCustomFooterCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckCustomFooter
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCustomHeaderCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckCustomHeader
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCompactRoster(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nlpCompactRoster
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetRoster(target As Object) As Object
        ' GetRoster returns nlpRoster, the field that SetRosterPanel writes.
        Return DirectCast(target, frmNewLookSettingsRoster).nlpRoster
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetAllowDailyNoteCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nchkAllowDailyNote
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetDayByDayCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckDayByDay
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSendEmailOrPushCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nchkSendEmailOrPush
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetShiftChangeMain(target As Object) As Object
        ' Returns SCShiftChangeMain as Object. Pass it to GetSplitterPanel1 or GetSplitterPanel2
        ' only when that field holds a SplitContainer, or their cast fails.
        Return DirectCast(target, frmNewLookSettingsRoster).SCShiftChangeMain
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSplitterPanel1(target As Object) As Object
        ' The target must be the SplitContainer itself, not the form. Panel1 is the left pane when
        ' Orientation is Vertical and the top pane when it is Horizontal.
        Return DirectCast(target, System.Windows.Forms.SplitContainer).Panel1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPanel1(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).Panel1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetShiftChangeSub(target As Object) As Object
        ' Visual Basic identifiers ignore case, so scHiftChangeSub resolves to the field however
        ' its declaration capitalises it.
        Return DirectCast(target, frmNewLookSettingsRoster).scHiftChangeSub
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSplitterPanel2(target As Object) As Object
        ' Panel2 is the right pane for Vertical orientation and the bottom pane for Horizontal.
        ' Its Controls can be reached through GetControlControls.
        Return DirectCast(target, System.Windows.Forms.SplitContainer).Panel2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSCUseDeptsEmailCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nchkSCUseDeptsEmail
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSCDeptEmailsGrid(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).grdSCDeptEmails
    End Function

    ''' <summary>
    ''' Has the same body as SuspendControlLayout. Each call adds one to the given control's suspend
    ''' count, whether it is the form or a child.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SuspendFormLayout(target As Object)
        DirectCast(target, System.Windows.Forms.Control).SuspendLayout()
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetControlAnchor(target As Object, value As System.Windows.Forms.AnchorStyles)
        ' Anchor keeps the chosen edges at fixed distances from the parent's edges. With Top Or
        ' Right, a parent that grows 100 px wider moves the control 100 px right and keeps its
        ' width. Setting Anchor resets Dock to None.
        DirectCast(target, System.Windows.Forms.Control).Anchor = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetControlControls(target As Object) As Object
        ' Returns the control's live ControlCollection. AddControlToCollection on the result
        ' changes the parent at once.
        Return DirectCast(target, System.Windows.Forms.Control).Controls
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetWarnUnassignedCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckWarnUnassignedShift
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub AddControlToCollection(target As Object, value As Object)
        ' Add sets the child's Parent, and a child already in another container is removed from it
        ' first. The new control goes to the end of the collection. Index 0 is the front of the
        ' z-order, so the new control starts behind its existing siblings.
        DirectCast(target, System.Windows.Forms.Control.ControlCollection).Add(DirectCast(value, System.Windows.Forms.Control))
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTbCCTextBox(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ntbCC
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetMessageCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckMessage
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetControlLocation(target As Object, value As System.Drawing.Point)
        ' Location is measured from the parent's client area. New Point(12, 40) puts the top-left
        ' corner 12 px from the left and 40 px from the top. Docking or anchoring can move it
        ' again on the next layout.
        DirectCast(target, System.Windows.Forms.Control).Location = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function ResolveResourceText(id As Integer) As Object
        ' The numeric id is passed straight to GetMessageText. The result travels as Object into
        ' SetLabelText, SetButtonText or SetGroupCheckText, whose DirectCast to String fails if
        ' the lookup returns anything but a String.
        Return StringResources2.StringTable.GetMessageText(id)
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetControlName(target As Object, value As Object)
        ' Name is the key for Controls.Find and the collection's string indexer. DirectCast
        ' requires an actual String, so an Integer name raises InvalidCastException instead of
        ' becoming text.
        DirectCast(target, System.Windows.Forms.Control).Name = DirectCast(value, String)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetControlSize(target As Object, value As System.Drawing.Size)
        ' Size is in pixels. When AutoSize is on, the control recomputes its size from its content
        ' and can replace the size set here, so AutoSize has to be false first if this size must
        ' hold.
        DirectCast(target, System.Windows.Forms.Control).Size = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetControlTabIndex(target As Object, value As Integer)
        ' TabIndex orders Tab focus among siblings of the same parent. A negative value makes the
        ' framework throw ArgumentOutOfRangeException.
        DirectCast(target, System.Windows.Forms.Control).TabIndex = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTransparentColor() As System.Drawing.Color
        ' Color.Transparent has alpha 0. A control whose style does not allow transparent back
        ' colours rejects it when it is assigned to BackColor.
        Return System.Drawing.Color.Transparent
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetButtonBackColor(target As Object, value As System.Drawing.Color)
        ' The cast is to ButtonBase, so buttons, check boxes and radio buttons all pass.
        DirectCast(target, System.Windows.Forms.ButtonBase).BackColor = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetControlForeColor(target As Object, value As System.Drawing.Color)
        ' ForeColor is ambient: a control without its own value shows its parent's. Setting it
        ' here stops that inheritance for this control.
        DirectCast(target, System.Windows.Forms.Control).ForeColor = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetCheckBoxHighlight(target As Object, value As Boolean)
        DirectCast(target, NewCheckBox).Highlight = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetButtonText(target As Object, value As Object)
        ' For a check box, this Text is the caption beside the box.
        DirectCast(target, System.Windows.Forms.ButtonBase).Text = DirectCast(value, String)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetButtonUseVisualStyleBackColor(target As Object, value As Boolean)
        ' When true and visual styles are on, the themed background is drawn in place of
        ' BackColor.
        DirectCast(target, System.Windows.Forms.ButtonBase).UseVisualStyleBackColor = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetTextBoxBorderStyle(target As Object, value As System.Windows.Forms.BorderStyle)
        ' The value is None, FixedSingle or Fixed3D. The cast accepts any TextBoxBase, so
        ' RichTextBox works too.
        DirectCast(target, System.Windows.Forms.TextBoxBase).BorderStyle = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetTextBoxEnableScrollBar(target As Object, value As Boolean)
        DirectCast(target, NewTextBox).EnableScrollBar = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetControlFont(target As Object, value As Object)
        ' Font is ambient like ForeColor, so child controls without their own Font show the one
        ' set here.
        DirectCast(target, System.Windows.Forms.Control).Font = DirectCast(value, System.Drawing.Font)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetWindowTextColor() As System.Drawing.Color
        ' SystemColors.WindowText follows the user's colour scheme rather than holding fixed RGB
        ' values.
        Return System.Drawing.SystemColors.WindowText
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetTextBoxMultilineNewLook(target As Object, value As Boolean)
        DirectCast(target, NewTextBox).MultilineNewLook = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetTextBoxReadOnly(target As Object, value As Boolean)
        ' A read-only text box still allows selection and copying, and code can still change its
        ' Text.
        DirectCast(target, System.Windows.Forms.TextBoxBase).ReadOnly = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetNewLabel7(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).NewLabel7
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetLabelAutoSize(target As Object, value As Boolean)
        ' With AutoSize true, the label sizes itself to its text, so a later SetControlSize has no
        ' lasting effect.
        DirectCast(target, System.Windows.Forms.Label).AutoSize = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetLabelText(target As Object, value As Object)
        DirectCast(target, System.Windows.Forms.Label).Text = DirectCast(value, String)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetReadReceiptCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckReadReceipt
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetCheckBoxAutoSize(target As Object, value As Boolean)
        DirectCast(target, NewCheckBox).AutoSize = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetControlPadding(target As Object, value As System.Windows.Forms.Padding)
        ' Padding is space inside the control's edges, between its border and its content.
        DirectCast(target, System.Windows.Forms.Control).Padding = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetInfoPanel(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nlbpInfo
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetUseLiveRosterOnPortalCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nlchkUseLiveRosterOnPortal
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetRePublishOptionalCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nlchkRePublishOptional
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetControlMargin(target As Object, value As System.Windows.Forms.Padding)
        ' Margin is space outside the control. Layout panels such as FlowLayoutPanel honour it,
        ' but a child placed by Location in a plain Panel does not.
        DirectCast(target, System.Windows.Forms.Control).Margin = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetGroupCheckText(target As Object, value As Object)
        ' This casts to uctGroupCheck, not NewGroupCheck, so the target must be a uctGroupCheck or
        ' derive from it.
        DirectCast(target, uctGroupCheck).Text = DirectCast(value, String)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPublishRostersCombo(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ncoPublishRosters
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetListControlFormattingEnabled(target As Object, value As Boolean)
        ' FormattingEnabled lets FormatString and the Format event shape each item's display text.
        DirectCast(target, System.Windows.Forms.ListControl).FormattingEnabled = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetComboHighlight(target As Object, value As Boolean)
        DirectCast(target, NewCombo).Highlight = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetComboInvertBorder(target As Object, value As Boolean)
        DirectCast(target, NewCombo).InvertBorder = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetComboItems(target As Object) As Object
        ' Returns the combo's live item collection, ready for AddComboItemsRange.
        Return DirectCast(target, System.Windows.Forms.ComboBox).Items
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub AddComboItemsRange(target As Object, value As Object)
        ' Items are appended in array order after any existing ones. Array covariance lets a
        ' String() pass the Object() cast: adding {"A", "B"} to two existing items puts them at
        ' indices 2 and 3. A Nothing array raises ArgumentNullException.
        DirectCast(target, System.Windows.Forms.ComboBox.ObjectCollection).AddRange(DirectCast(value, Object()))
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetEmailChangesTextBox(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ntbEmailChanges
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetGroupCheckHideContainer(target As Object, value As Boolean)
        DirectCast(target, NewGroupCheck).HideContainer = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetTextBoxHintText(target As Object, value As Object)
        DirectCast(target, NewTextBox).HintText = DirectCast(value, String)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetTextBoxMultiline(target As Object, value As Boolean)
        ' A TextBox keeps a single-line height tied to its font unless Multiline is true, so this
        ' must be set for a taller Size to stick.
        DirectCast(target, System.Windows.Forms.TextBox).Multiline = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetTextBoxReadOnlyNewLook(target As Object, value As Boolean)
        DirectCast(target, NewTextBox).ReadOnlyNewLook = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetTextBoxUsePasswordChar(target As Object, value As Boolean)
        DirectCast(target, NewTextBox).UsePasswordChar = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetMessageTextBox(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ntbMessage
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetControlTabStop(target As Object, value As Boolean)
        ' TabStop false skips the control in the Tab cycle while keeping its TabIndex.
        DirectCast(target, System.Windows.Forms.Control).TabStop = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetOtherPanel(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nlpOther
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetAllowMultiDeptsCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckAllowMultiDepts
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetRosterUntilCloseCheck(target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckRosterUntilClose
    End Function

    ''' <summary>
    ''' Both Object arguments go unchanged to App.RosterHelpers.ConcatStrings. Its result, including
    ''' for Nothing inputs, is returned as is.
    ''' </summary>
    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    ''' <summary>
    ''' Forwards all three arguments to clsSiteFiles.ConcatThreeStrings without touching them.
    ''' </summary>
    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    ''' <summary>
    ''' Delegates to RosterPrintHelper.ConvertToString. Unlike the DirectCast helpers, the
    ''' conversion rules belong to that method.
    ''' </summary>
    Friend Shared Function ConvertToString(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.ConvertToString(a)
    End Function

    ''' <summary>
    ''' Reads a combo's text through frmSMSSend's helper. Paired with GetSortingCombo or
    ''' GetBreaksCombo, it yields the current choice.
    ''' </summary>
    Friend Shared Function GetComboText(ByVal target As Object) As Object
        Return Global.WelroDex.frmSMSSend.GetComboText(target)
    End Function

    Friend Shared Function GetTextBoxText(ByVal target As Object) As Object
        Return Global.WelroDex.frmSMSSend.GetTextBoxText(target)
    End Function

    Friend Shared Function GetAllDeptShiftsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckAllDeptShifts
    End Function

    Friend Shared Function GetBreaksCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ncoBreaks
    End Function

    Friend Shared Function GetBreaksInsteadOfDeptsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckBreaksInsteadOfDepts
    End Function

    ''' <summary>
    ''' Reads Checked after a cast to CheckBox, as in GetCheckBoxChecked(GetRotationsCheck(form)).
    ''' If the field is Nothing, the cast passes and the Checked access raises
    ''' NullReferenceException.
    ''' </summary>
    Friend Shared Function GetCheckBoxChecked(ByVal target As Object) As Boolean
        Return DirectCast(target, CheckBox).Checked
    End Function

    Friend Shared Function GetCompactNamesCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckCompactNames
    End Function

    Friend Shared Function GetCompareLveTplCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nchkCompareLveTpl
    End Function

    Friend Shared Function GetCustomFooterBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ntbCustomFooter
    End Function

    Friend Shared Function GetCustomFooterByEmpBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ntbCustomFooterByEmp
    End Function

    Friend Shared Function GetDefaultPhRole(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ncbDefaultPHRole
    End Function

    Friend Shared Function GetDeptsAlphaCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckDeptsAlpha
    End Function

    Friend Shared Function GetDetailedCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckDetailed
    End Function

    Friend Shared Function GetExcludeUnrosteredSalariedCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckExcludeUnrosteredSalaried
    End Function

    Friend Shared Function GetNoPrintUnassignedCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckNoPrintUnassigned
    End Function

    Friend Shared Function GetNotesPerDeptCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckNotesPerDept
    End Function

    Friend Shared Function GetOnlyPrintDaysWithShiftsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckOnlyPrintDaysWithShifts
    End Function

    Friend Shared Function GetOnlyStartAndEndCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckOnlyStartAndEnd
    End Function

    Friend Shared Function GetPrintTotalHoursCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckPrintTotalHours
    End Function

    Friend Shared Function GetRotationsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nckRotations
    End Function

    Friend Shared Function GetSortingCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ncoSorting
    End Function

    ''' <summary>
    ''' The argument must be a clAccess instance. Its IsSystemEngineer flag is returned unchanged.
    ''' </summary>
    Friend Shared Function IsSystemEngineerAccess(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    Friend Shared Function GetBudgetingList(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nlpBudgeting
    End Function

    Friend Shared Function GetShiftchangeConfirmationList(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nlpShiftchangeConfirmation
    End Function

    ''' <summary>
    ''' Returns the ncoCompactColours field.
    ''' </summary>
    Friend Shared Function GetCompactColoursCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ncoCompactColours
    End Function

    Friend Shared Function GetLoadingPercentBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nudPcntLoading
    End Function

    Friend Shared Function GetSpreadAmountBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).nudSpreadAmount
    End Function

    Friend Shared Function GetPickerRotations(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ndtRotations
    End Function

    Friend Shared Function GetPickerLeaveBegin(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsRoster).ndtLeaveBegin
    End Function

    Friend Shared Function GetCustomerSitesList(ByVal siteCode As Object) As Object
        ' CStr converts siteCode before the call, so an Integer 42 arrives as "42". The DirectCast
        ' helpers above would reject the same value.
        Return modSportal.GetSportalSiteRec(CStr(siteCode))
    End Function

    Friend Shared Function GetSportalTable(ByVal sql As Object) As Object
        ' The sql text is converted with CStr and passed unchanged to Get_SportalTable. No
        ' parameters or escaping are added here.
        Return modSportal.Get_SportalTable(CStr(sql))
    End Function

    Friend Shared Function RunSportalSqlCommand(ByVal sql As Object) As Object
        ' The command text goes unchanged to Run_SportalSqlCmd, and whatever it returns comes back
        ' as Object.
        Return modSportal.Run_SportalSqlCmd(CStr(sql))
    End Function
End Class
End Namespace
