' Shared helpers that each cast an untyped argument to a concrete control or component type, then
' read one member, set one property, or return one of this form's control fields. The getters take
' the form instance and return a control as Object. The caller then passes that control as the
' first argument to the matching setters, so values move from form to field getter to setter
' without compile-time typing. Nothing is checked up front: DirectCast throws InvalidCastException
' when an argument has the wrong runtime type, and a Nothing argument passes the cast but then
' fails on member access. Several setters reach the same property through different casts, so the
' helper you pick decides which control types are accepted.
Namespace WelroDex
Partial Class frmNewLookSettingsLeave
    Inherits WelroDex.frmSportalLeaveRequestRestrictions

    ''' <summary>
    ''' The first argument must be a ControlCollection, such as a container's Controls property, not
    ''' the container itself; passing a control throws InvalidCastException. If the control already
    ''' has a parent, WinForms removes it from that parent's collection before adding it, so calling
    ''' this twice with different collections moves the control rather than copying it.
    ''' </summary>
    Friend Shared Sub AddChildControl(a As Object, b As Object)
        DirectCast(a, System.Windows.Forms.Control.ControlCollection).Add(DirectCast(b, System.Windows.Forms.Control))
    End Sub

    ''' <summary>
    ''' Like the other field getters, the argument must be this form type or a type derived from it;
    ''' an instance of the base restrictions form on its own fails the cast. The button is returned
    ''' as Object so it can go straight into the button setters below.
    ''' </summary>
    Friend Shared Function GetReloadButton(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nbtReload
    End Function

    Friend Shared Function GetRemoveButton(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nbtRemove
    End Function

    Friend Shared Function GetNewLabel4(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLabel4
    End Function

    Friend Shared Function GetExcludeButton(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nbtExclude
    End Function

    Friend Shared Function GetNewLabel3(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLabel3
    End Function

    Friend Shared Function GetNewLabel2(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLabel2
    End Function

    ''' <summary>
    ''' Casts to NewCheckBox rather than CheckBox, so a plain WinForms check box throws here even
    ''' though SetCheckBoxChecked would accept it.
    ''' </summary>
    Friend Shared Sub SetCheckBoxAutoSize(a As Object, value As Boolean)
        DirectCast(a, NewCheckBox).AutoSize = value
    End Sub

    ''' <summary>
    ''' Color.Transparent has an alpha of zero, unlike colours from CreateColorFromRgb, which are
    ''' fully opaque.
    ''' </summary>
    Friend Shared Function GetTransparentColor() As System.Drawing.Color
        Return System.Drawing.Color.Transparent
    End Function

    Friend Shared Sub SetButtonBackColor(a As Object, b As System.Drawing.Color)
        DirectCast(a, System.Windows.Forms.ButtonBase).BackColor = b
    End Sub

    ''' <summary>
    ''' Returns the button's FlatButtonAppearance object, not the button; that object is the
    ''' required target of SetFlatBorderSize.
    ''' </summary>
    Friend Shared Function GetButtonFlatAppearance(a As Object) As Object
        Return DirectCast(a, System.Windows.Forms.ButtonBase).FlatAppearance
    End Function

    ''' <summary>
    ''' A negative size throws ArgumentOutOfRangeException, and the border only affects drawing when
    ''' the button's FlatStyle is Flat, which is set through SetButtonFlatStyle.
    ''' </summary>
    Friend Shared Sub SetFlatBorderSize(a As Object, b As Integer)
        DirectCast(a, System.Windows.Forms.FlatButtonAppearance).BorderSize = b
    End Sub

    Friend Shared Sub SetButtonFlatStyle(a As Object, b As System.Windows.Forms.FlatStyle)
        DirectCast(a, System.Windows.Forms.ButtonBase).FlatStyle = b
    End Sub

    ''' <summary>
    ''' The NewButton-specific setters cast to NewButton, so a standard Button passed here throws,
    ''' while the ButtonBase setters such as SetButtonText accept any button.
    ''' </summary>
    Friend Shared Sub SetButtonInvertBorder(a As Object, value As Boolean)
        DirectCast(a, NewButton).InvertBorder = value
    End Sub

    Friend Shared Sub SetButtonOverrideColours(a As Object, value As Boolean)
        DirectCast(a, NewButton).OverrideButtonColours = value
    End Sub

    Friend Shared Sub SetButtonInactiveTextColour(a As Object, value As System.Drawing.Color)
        DirectCast(a, NewButton).OverrideInactiveTextColour = value
    End Sub

    Friend Shared Sub SetButtonStyle(a As Object, value As NewButton.NewButtonStyle)
        DirectCast(a, NewButton).Style = value
    End Sub

    ''' <summary>
    ''' DirectCast does no conversion: the value must already be a String, so an Integer such as 5
    ''' throws InvalidCastException instead of becoming "5". A Nothing value passes the cast.
    ''' </summary>
    Friend Shared Sub SetButtonText(a As Object, b As Object)
        DirectCast(a, System.Windows.Forms.ButtonBase).Text = DirectCast(b, String)
    End Sub

    Friend Shared Sub SetButtonVeryRound(a As Object, value As Boolean)
        DirectCast(a, NewButton).VeryRound = value
    End Sub

    Friend Shared Sub SetLabelAutoSize(a As Object, b As Boolean)
        DirectCast(a, System.Windows.Forms.Label).AutoSize = b
    End Sub

    ''' <summary>
    ''' The same no-conversion rule as SetButtonText applies: b must be a String or Nothing.
    ''' </summary>
    Friend Shared Sub SetLabelText(a As Object, b As Object)
        DirectCast(a, System.Windows.Forms.Label).Text = DirectCast(b, String)
    End Sub

    Friend Shared Sub SetButtonHighlight(a As Object, value As Boolean)
        DirectCast(a, NewButton).Highlight = value
    End Sub

    ''' <summary>
    ''' The picker helpers fall into two groups: those that cast to NewDateTimePicker need that
    ''' subclass, while SetDateTimePickerFormat and SetDateTimePickerValue accept any
    ''' DateTimePicker.
    ''' </summary>
    Friend Shared Sub SetPickerAllowBlank(a As Object, value As Boolean)
        DirectCast(a, NewDateTimePicker).AllowBlank = value
    End Sub

    Friend Shared Function GetToPicker(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).ndtTo
    End Function

    Friend Shared Sub SetPickerAutoSize(a As Object, value As Boolean)
        DirectCast(a, NewDateTimePicker).AutoSize = value
    End Sub

    Friend Shared Sub SetPickerFirstDayOfWeek(a As Object, value As Integer)
        DirectCast(a, NewDateTimePicker).FirstDayOfWeek = value
    End Sub

    ''' <summary>
    ''' b must be an actual Font instance; a font name given as a string fails the cast.
    ''' </summary>
    Friend Shared Sub SetPickerFont(a As Object, b As Object)
        DirectCast(a, NewDateTimePicker).Font = DirectCast(b, System.Drawing.Font)
    End Sub

    Friend Shared Sub SetDateTimePickerFormat(a As Object, b As System.Windows.Forms.DateTimePickerFormat)
        DirectCast(a, System.Windows.Forms.DateTimePicker).Format = b
    End Sub

    ''' <summary>
    ''' A zero width or height means no limit on that dimension, so Size.Empty removes the maximum
    ''' entirely.
    ''' </summary>
    Friend Shared Sub SetControlMaximumSize(a As Object, b As System.Drawing.Size)
        DirectCast(a, System.Windows.Forms.Control).MaximumSize = b
    End Sub

    Friend Shared Sub SetPickerStyle(a As Object, value As NewDateTimePicker.PickerStyle)
        DirectCast(a, NewDateTimePicker).Style = value
    End Sub

    Friend Shared Sub SetControlTabStop(a As Object, b As Boolean)
        DirectCast(a, System.Windows.Forms.Control).TabStop = b
    End Sub

    Friend Shared Sub SetPickerUseExtendedDateFormat(a As Object, value As Boolean)
        DirectCast(a, NewDateTimePicker).UseExtendedDateFormat = value
    End Sub

    ''' <summary>
    ''' The date must lie between the picker's MinDate and MaxDate, or the setter throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Sub SetDateTimePickerValue(a As Object, b As DateTime)
        DirectCast(a, System.Windows.Forms.DateTimePicker).Value = b
    End Sub

    Friend Shared Function GetFromPicker(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).ndtFrom
    End Function

    Friend Shared Sub SetPickerWidth(a As Object, value As Integer)
        DirectCast(a, NewDateTimePicker).SetWidth = value
    End Sub

    Friend Shared Function GetNewLabel1(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLabel1
    End Function

    ''' <summary>
    ''' The grid helpers cast to C1FlexGridBase, so they work on any grid derived from it.
    ''' </summary>
    Friend Shared Sub SetGridBackColor(a As Object, b As System.Drawing.Color)
        DirectCast(a, C1.Win.C1FlexGrid.C1FlexGridBase).BackColor = b
    End Sub

    ''' <summary>
    ''' Returns the grid's GridTree object, which is the target the two tree line setters expect;
    ''' passing the grid itself to them fails the cast.
    ''' </summary>
    Friend Shared Function GetGridTree(a As Object) As Object
        Return DirectCast(a, C1.Win.C1FlexGrid.C1FlexGridBase).Tree
    End Function

    Friend Shared Sub SetGridTreeLineColor(a As Object, b As System.Drawing.Color)
        DirectCast(a, C1.Win.C1FlexGrid.GridTree).LineColor = b
    End Sub

    Friend Shared Function GetStaffRestrict(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nlpStaffRestrict
    End Function

    Friend Shared Function GetLimitPerDeptCheck(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nckLimitPerDept
    End Function

    Friend Shared Function GetShowOnCalendar(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).ncoShowOnCal
    End Function

    ''' <summary>
    ''' HideContainer is set through NewGroupCheck, while SetGroupCheckText casts to uctGroupCheck,
    ''' so the two helpers require different runtime types and each argument must match its own
    ''' helper.
    ''' </summary>
    Friend Shared Sub SetGroupCheckHideContainer(a As Object, value As Boolean)
        DirectCast(a, NewGroupCheck).HideContainer = value
    End Sub

    Friend Shared Sub SetGroupCheckText(a As Object, b As Object)
        DirectCast(a, uctGroupCheck).Text = DirectCast(b, String)
    End Sub

    ''' <summary>
    ''' The NewCombo setters need that subclass, whereas SetComboDropDownStyle, SetComboFlatStyle
    ''' and GetComboItems work on any ComboBox.
    ''' </summary>
    Friend Shared Sub SetComboCheckBoxes(a As Object, value As Boolean)
        DirectCast(a, NewCombo).CheckBoxes = value
    End Sub

    Friend Shared Sub SetComboDropDownStyle(a As Object, b As System.Windows.Forms.ComboBoxStyle)
        DirectCast(a, System.Windows.Forms.ComboBox).DropDownStyle = b
    End Sub

    Friend Shared Sub SetComboFlatStyle(a As Object, b As System.Windows.Forms.FlatStyle)
        DirectCast(a, System.Windows.Forms.ComboBox).FlatStyle = b
    End Sub

    Friend Shared Sub SetComboForceAtLeastOneCheck(a As Object, value As Boolean)
        DirectCast(a, NewCombo).ForceAtLeastOneCheck = value
    End Sub

    Friend Shared Sub SetComboForceRounded(a As Object, value As Boolean)
        DirectCast(a, NewCombo).ForceRounded = value
    End Sub

    ''' <summary>
    ''' Returns the combo's ObjectCollection rather than the combo; that collection is the first
    ''' argument AddComboItems expects.
    ''' </summary>
    Friend Shared Function GetComboItems(a As Object) As Object
        Return DirectCast(a, System.Windows.Forms.ComboBox).Items
    End Function

    Friend Shared Sub SetComboPopupThreshold(a As Object, value As Integer)
        DirectCast(a, NewCombo).PopupThreshold = value
    End Sub

    Friend Shared Sub SetComboStyle(a As Object, value As NewCombo.NewComboStyle)
        DirectCast(a, NewCombo).Style = value
    End Sub

    Friend Shared Sub SetComboTextDisplayPrefix(a As Object, b As Object)
        DirectCast(a, NewCombo).TextDisplayPrefix = DirectCast(b, String)
    End Sub

    Friend Shared Function GetNewLabel5(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLabel5
    End Function

    Friend Shared Sub SetScrollableBorderStyle(a As Object, b As C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum)
        DirectCast(a, C1.Win.C1FlexGrid.Util.BaseControls.ScrollableControl).BorderStyle = b
    End Sub

    ''' <summary>
    ''' The column and style layouts arrive as single strings in the grid's own serialized format; a
    ''' value that is not a String throws instead of being converted.
    ''' </summary>
    Friend Shared Sub SetGridColumnInfo(a As Object, b As Object)
        DirectCast(a, C1.Win.C1FlexGrid.C1FlexGridBase).ColumnInfo = DirectCast(b, String)
    End Sub

    ''' <summary>
    ''' Targets a RowColCollection, such as a grid's Rows or Cols, not the grid; the minimum then
    ''' applies to the rows or columns of that collection.
    ''' </summary>
    Friend Shared Sub SetRowColMinSize(a As Object, b As Integer)
        DirectCast(a, C1.Win.C1FlexGrid.RowColCollection).MinSize = b
    End Sub

    Friend Shared Function GetMaxOnLeaveUpDown(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nudMaxOnLeave
    End Function

    ''' <summary>
    ''' Casts to UpDownBase, so it accepts any up-down control, not only the numeric one.
    ''' </summary>
    Friend Shared Sub SetUpDownBorderStyle(a As Object, b As System.Windows.Forms.BorderStyle)
        DirectCast(a, System.Windows.Forms.UpDownBase).BorderStyle = b
    End Sub

    ''' <summary>
    ''' Order matters with SetNumericValue, because the value must lie within Minimum and Maximum or
    ''' ArgumentOutOfRangeException is thrown. Raising Minimum above the current value moves the
    ''' value up to it. For example, setting Minimum to 1 and then Value to 0 throws, while setting
    ''' Value to 5 after Minimum 1 succeeds.
    ''' </summary>
    Friend Shared Sub SetNumericMinimum(a As Object, value As Decimal)
        DirectCast(a, NewNumericUpDown).Minimum = value
    End Sub

    Friend Shared Sub SetNumericValue(a As Object, b As Decimal)
        DirectCast(a, System.Windows.Forms.NumericUpDown).Value = b
    End Sub

    Friend Shared Function GetLimitPerDeptGroup(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).ngrLimitPerDept
    End Function

    Friend Shared Sub SetGridStyleInfo(a As Object, b As Object)
        DirectCast(a, C1.Win.C1FlexGrid.C1FlexGridBase).StyleInfo = DirectCast(b, String)
    End Sub

    Friend Shared Sub SetGridTreeLineStyle(a As Object, b As System.Drawing.Drawing2D.DashStyle)
        DirectCast(a, C1.Win.C1FlexGrid.GridTree).LineStyle = b
    End Sub

    Friend Shared Function GetLabel6(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).Label6
    End Function

    Friend Shared Function GetNewLabel7(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLabel7
    End Function

    Friend Shared Function GetNewLabel6(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLabel6
    End Function

    Friend Shared Function GetEmailTextBox(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).ntbEmail
    End Function

    ''' <summary>
    ''' Uses the same WinForms BorderStyle enum as SetUpDownBorderStyle but casts to TextBoxBase, so
    ''' it covers text boxes of any kind.
    ''' </summary>
    Friend Shared Sub SetTextBoxBorderStyle(a As Object, b As System.Windows.Forms.BorderStyle)
        DirectCast(a, System.Windows.Forms.TextBoxBase).BorderStyle = b
    End Sub

    Friend Shared Sub SetTextBoxHintText(a As Object, b As Object)
        DirectCast(a, NewTextBox).HintText = DirectCast(b, String)
    End Sub

    Friend Shared Sub SetTextBoxMultilineNewLook(a As Object, value As Boolean)
        DirectCast(a, NewTextBox).MultilineNewLook = value
    End Sub

    ''' <summary>
    ''' Sets only the base ReadOnly flag. ReadOnlyNewLook is a separate NewTextBox property set by
    ''' the next helper, so the two can disagree unless both are set.
    ''' </summary>
    Friend Shared Sub SetTextBoxReadOnly(a As Object, b As Boolean)
        DirectCast(a, System.Windows.Forms.TextBoxBase).ReadOnly = b
    End Sub

    Friend Shared Sub SetTextBoxReadOnlyNewLook(a As Object, value As Boolean)
        DirectCast(a, NewTextBox).ReadOnlyNewLook = value
    End Sub

    ''' <summary>
    ''' Anchor and Dock are exclusive in WinForms, so assigning an anchor resets Dock to None.
    ''' Styles combine as flags: for example, Top Or Right keeps the control a fixed distance from
    ''' those two edges.
    ''' </summary>
    Friend Shared Sub SetControlAnchor(a As Object, b As System.Windows.Forms.AnchorStyles)
        DirectCast(a, System.Windows.Forms.Control).Anchor = b
    End Sub

    Friend Shared Function GetNewLabel9(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLabel9
    End Function

    Friend Shared Function GetNewLabel8(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLabel8
    End Function

    Friend Shared Function GetUpdateSportalButton(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nlbtnUpdateSportal
    End Function

    Friend Shared Function GetNotAllowRequestsCheck(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nlChkdoNotAllowRequestsIntoFinalisedRoster
    End Function

    ''' <summary>
    ''' When True, the button draws its background with visual styles where they are supported, so a
    ''' colour set through SetButtonBackColor may not show.
    ''' </summary>
    Friend Shared Sub SetButtonUseVisualStyleBackColor(a As Object, b As Boolean)
        DirectCast(a, System.Windows.Forms.ButtonBase).UseVisualStyleBackColor = b
    End Sub

    Friend Shared Sub SetControlForeColor(a As Object, b As System.Drawing.Color)
        DirectCast(a, System.Windows.Forms.Control).ForeColor = b
    End Sub

    Friend Shared Sub SetCheckBoxHighlight(a As Object, value As Boolean)
        DirectCast(a, NewCheckBox).Highlight = value
    End Sub

    Friend Shared Sub SetControlPadding(a As Object, b As System.Windows.Forms.Padding)
        DirectCast(a, System.Windows.Forms.Control).Padding = b
    End Sub

    Friend Shared Function GetCombineRosterRadio(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nraCombineRoster
    End Function

    Friend Shared Sub SetRadioButtonAutoSize(a As Object, value As Boolean)
        DirectCast(a, NewRadioButton).AutoSize = value
    End Sub

    Friend Shared Sub SetRadioButtonHighlight(a As Object, value As Boolean)
        DirectCast(a, NewRadioButton).Highlight = value
    End Sub

    ''' <summary>
    ''' Casts to RadioButton rather than NewRadioButton, so any radio button passes, unlike the
    ''' AutoSize and Highlight helpers above.
    ''' </summary>
    Friend Shared Sub SetRadioButtonTabStop(a As Object, b As Boolean)
        DirectCast(a, System.Windows.Forms.RadioButton).TabStop = b
    End Sub

    Friend Shared Function GetRemoveRosterRadio(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nraRemoveRoster
    End Function

    Friend Shared Function GetNewLabel10(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLabel10
    End Function

    Friend Shared Function GetDoneButton(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nbtDone
    End Function

    Friend Shared Function GetCancelButton(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nbtCancel
    End Function

    Friend Shared Function GetHideUnhideNtBookableCheck(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nckHideUnhideNtBookable
    End Function

    Friend Shared Function GetNewLinkLabel2(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLinkLabel2
    End Function

    Friend Shared Function GetPayGroupCombo(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).ncmbPayGroup
    End Function

    Friend Shared Function GetSetWeekendButton(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nbtnSetWeekend
    End Function

    Friend Shared Function GetWeekendActionsCombo(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).ncmbWeekendActions
    End Function

    Friend Shared Function GetApprovalActionsGrid(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nlgrdApprovalActions
    End Function

    ''' <summary>
    ''' Checked and CheckState are linked: setting Checked to True gives CheckState Checked, and
    ''' setting CheckState to Indeterminate makes Checked True. When both helpers run, the later
    ''' call decides the final state.
    ''' </summary>
    Friend Shared Sub SetCheckBoxChecked(a As Object, b As Boolean)
        DirectCast(a, System.Windows.Forms.CheckBox).Checked = b
    End Sub

    Friend Shared Sub SetCheckBoxCheckState(a As Object, b As System.Windows.Forms.CheckState)
        DirectCast(a, System.Windows.Forms.CheckBox).CheckState = b
    End Sub

    ''' <summary>
    ''' The LinkLabel helpers cast to the WinForms LinkLabel, so they accept any derived link label.
    ''' </summary>
    Friend Shared Sub SetLinkLabelBehavior(a As Object, b As System.Windows.Forms.LinkBehavior)
        DirectCast(a, System.Windows.Forms.LinkLabel).LinkBehavior = b
    End Sub

    Friend Shared Sub SetLinkLabelColor(a As Object, b As System.Drawing.Color)
        DirectCast(a, System.Windows.Forms.LinkLabel).LinkColor = b
    End Sub

    Friend Shared Sub SetLinkLabelTabStop(a As Object, b As Boolean)
        DirectCast(a, System.Windows.Forms.LinkLabel).TabStop = b
    End Sub

    ''' <summary>
    ''' b must already be a String or Nothing; no conversion is attempted.
    ''' </summary>
    Friend Shared Sub SetLinkLabelText(a As Object, b As Object)
        DirectCast(a, System.Windows.Forms.LinkLabel).Text = DirectCast(b, String)
    End Sub

    ''' <summary>
    ''' Like SetPickerFont, b must be a Font object, but the target must be a NewCombo rather than
    ''' any ComboBox.
    ''' </summary>
    Friend Shared Sub SetComboFont(a As Object, b As Object)
        DirectCast(a, NewCombo).Font = DirectCast(b, System.Drawing.Font)
    End Sub

    Friend Shared Sub SetComboHighlight(a As Object, value As Boolean)
        DirectCast(a, NewCombo).Highlight = value
    End Sub

    Friend Shared Sub SetComboInvertBorder(a As Object, value As Boolean)
        DirectCast(a, NewCombo).InvertBorder = value
    End Sub

    ''' <summary>
    ''' The target is the ObjectCollection returned by GetComboItems, not the combo itself. Array
    ''' covariance lets a String() pass the cast to Object(), while a List or other collection
    ''' throws InvalidCastException.
    ''' </summary>
    Friend Shared Sub AddComboItems(a As Object, b As Object)
        ' AddRange appends after any existing items rather than replacing them, and a Nothing
        ' element in the array throws ArgumentNullException.
        DirectCast(a, System.Windows.Forms.ComboBox.ObjectCollection).AddRange(DirectCast(b, Object()))
    End Sub

    Friend Shared Function GetSetPubHolButton(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).nbtnSetPubHol
    End Function

    Friend Shared Function GetNewLinkLabel1(a As Object) As Object
        Return DirectCast(a, frmNewLookSettingsLeave).NewLinkLabel1
    End Function

    ''' <summary>
    ''' Alpha is fixed at 255, and each component must be from 0 to 255 or FromArgb throws
    ''' ArgumentException. For example, (255, 0, 0) gives opaque red, while 256 for any argument
    ''' throws.
    ''' </summary>
    Friend Shared Function CreateColorFromRgb(a As Integer, b As Integer, c As Integer) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(a, b, c)
    End Function
End Class
End Namespace
