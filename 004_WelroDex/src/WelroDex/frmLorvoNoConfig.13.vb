' Shared helpers let the form's layout code read and write one control property at a time through
' untyped Object arguments, and most of them DirectCast their argument to the real type before a
' single get or set. They come in two kinds that work together. Getters take the frmLorvoNoConfig
' instance and return one of its control fields, and setters take that control plus a value. Some
' getters return a sub-object instead: grid rows, grid tree, a button's flat appearance or a
' combo's items. The matching setter then expects that sub-object, not the control. No state is
' kept here; a wrong argument type throws InvalidCastException, and a Nothing argument throws
' NullReferenceException at the member access.
Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    Friend Shared Sub SetTabPageTabIndex(target As Object, value As Integer)
        DirectCast(target, TabPage).TabIndex = value
    End Sub

    Friend Shared Sub SetTabPageText(target As Object, value As Object)
        ' The value must be a String or Nothing, because DirectCast converts nothing and any other
        ' type throws; the same holds for every Text, Font and string setter here.
        DirectCast(target, TabPage).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Docking to Fill makes the container follow its parent's size, and that size limits the
    ''' SplitterDistance that can be applied later.
    ''' </summary>
    Friend Shared Sub SetSplitContainerDock(target As Object, value As DockStyle)
        DirectCast(target, SplitContainer).Dock = value
    End Sub

    ''' <summary>
    ''' The chosen panel keeps its size when the container is resized, and the other panel takes up
    ''' the change.
    ''' </summary>
    Friend Shared Sub SetSplitContainerFixedPanel(target As Object, value As FixedPanel)
        DirectCast(target, SplitContainer).FixedPanel = value
    End Sub

    Friend Shared Function GetWhiteColor() As Color
        Return Color.White
    End Function

    ''' <summary>
    ''' Casts to Control, so any control is accepted; SetButtonBackColor and SetGridBackColor demand
    ''' narrower types for the same property.
    ''' </summary>
    Friend Shared Sub SetControlBackColor(target As Object, value As Color)
        DirectCast(target, Control).BackColor = value
    End Sub

    ''' <summary>
    ''' Returns the field as it currently stands on the form, so calling it before that control has
    ''' been created yields Nothing, and the next setter then fails on the member access.
    ''' </summary>
    Friend Shared Function GetDomePasswordBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).txtDomePassword
    End Function

    Friend Shared Function GetNewLabel3(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel3
    End Function

    Friend Shared Function GetDomeUserIdBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).txtDomeUserId
    End Function

    Friend Shared Function GetDomeCompanyIdBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).txtDomeCompanyID
    End Function

    Friend Shared Function GetNewLabel1(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel1
    End Function

    Friend Shared Function GetNewLabel8(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel8
    End Function

    Friend Shared Function GetPayrollEmailBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).txtPayrollemail
    End Function

    Friend Shared Function GetLabel1(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).Label1
    End Function

    Friend Shared Function GetIgnoreBlankNamesCheckBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).chkIgnoreopsWithBlankNames
    End Function

    Friend Shared Function GetKeepExistingShiftsCheckBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).chkKeepExistingShiftsforNonSimpleSalonOperators
    End Function

    Friend Shared Function GetNewLabel16(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel16
    End Function

    Friend Shared Function GetCreateUnassignedShiftCheckBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).chkCreateShiftForUnknownStaffasUnassignedShift
    End Function

    ''' <summary>
    ''' The control checks the distance against its current width and its panel minimum sizes, so it
    ''' is set after Dock and Size have given the container its final bounds; a distance outside
    ''' that range is refused with an exception.
    ''' </summary>
    Friend Shared Sub SetSplitContainerSplitterDistance(target As Object, value As Integer)
        DirectCast(target, SplitContainer).SplitterDistance = value
    End Sub

    Friend Shared Function GetOrgNameCombo(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).cmbOrgName
    End Function

    ''' <summary>
    ''' Needs a NewCombo, while the DropDownStyle and FlatStyle setters below accept any ComboBox,
    ''' so only those two work on a plain combo box.
    ''' </summary>
    Friend Shared Sub SetComboCheckBoxes(target As Object, value As Boolean)
        DirectCast(target, NewCombo).CheckBoxes = value
    End Sub

    Friend Shared Sub SetComboDropDownStyle(target As Object, value As ComboBoxStyle)
        DirectCast(target, ComboBox).DropDownStyle = value
    End Sub

    Friend Shared Sub SetComboFlatStyle(target As Object, value As FlatStyle)
        DirectCast(target, ComboBox).FlatStyle = value
    End Sub

    ''' <summary>
    ''' Casts to NewCombo even though every control has Font; SetControlFont covers the general
    ''' case.
    ''' </summary>
    Friend Shared Sub SetComboFont(target As Object, value As Object)
        DirectCast(target, NewCombo).Font = DirectCast(value, Font)
    End Sub

    Friend Shared Sub SetComboForceAtLeastOneCheck(target As Object, value As Boolean)
        DirectCast(target, NewCombo).ForceAtLeastOneCheck = value
    End Sub

    Friend Shared Sub SetComboForceRounded(target As Object, value As Boolean)
        DirectCast(target, NewCombo).ForceRounded = value
    End Sub

    Friend Shared Sub SetComboHighlight(target As Object, value As Boolean)
        DirectCast(target, NewCombo).Highlight = value
    End Sub

    Friend Shared Sub SetComboInvertBorder(target As Object, value As Boolean)
        DirectCast(target, NewCombo).InvertBorder = value
    End Sub

    ''' <summary>
    ''' Returns the combo's own item collection, not a copy, typed as Object; the caller must cast
    ''' it before adding entries, and changes show in the list at once.
    ''' </summary>
    Friend Shared Function GetComboItems(target As Object) As Object
        Return DirectCast(target, ComboBox).Items
    End Function

    Friend Shared Sub SetComboPopupThreshold(target As Object, value As Integer)
        DirectCast(target, NewCombo).PopupThreshold = value
    End Sub

    Friend Shared Sub SetControlSize(target As Object, value As Size)
        DirectCast(target, Control).Size = value
    End Sub

    ''' <summary>
    ''' With AutoSize True the label resizes itself to fit its text, so a size given earlier through
    ''' SetControlSize is replaced once the text is set.
    ''' </summary>
    Friend Shared Sub SetLabelAutoSize(target As Object, value As Boolean)
        DirectCast(target, Label).AutoSize = value
    End Sub

    Friend Shared Function GetNewLabel5(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel5
    End Function

    Friend Shared Sub SetControlFont(target As Object, value As Object)
        DirectCast(target, Control).Font = DirectCast(value, Font)
    End Sub

    Friend Shared Sub SetLabelText(target As Object, value As Object)
        DirectCast(target, Label).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Takes TextBoxBase, so it accepts any text box kind, not only NewTextBox.
    ''' </summary>
    Friend Shared Sub SetTextBoxBorderStyle(target As Object, value As BorderStyle)
        DirectCast(target, TextBoxBase).BorderStyle = value
    End Sub

    Friend Shared Sub SetTextBoxHintText(target As Object, value As Object)
        DirectCast(target, NewTextBox).HintText = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetTextBoxMultiline(target As Object, value As Boolean)
        DirectCast(target, TextBox).Multiline = value
    End Sub

    Friend Shared Sub SetTextBoxMultilineNewLook(target As Object, value As Boolean)
        DirectCast(target, NewTextBox).MultilineNewLook = value
    End Sub

    ''' <summary>
    ''' A value of ControlChars.NullChar turns masking off. PasswordChar has no effect while Multiline is True, so
    ''' a masked box must stay single-line.
    ''' </summary>
    Friend Shared Sub SetTextBoxPasswordChar(target As Object, value As Char)
        DirectCast(target, TextBox).PasswordChar = value
    End Sub

    Friend Shared Sub SetTextBoxReadOnly(target As Object, value As Boolean)
        DirectCast(target, TextBoxBase).ReadOnly = value
    End Sub

    Friend Shared Sub SetTextBoxReadOnlyNewLook(target As Object, value As Boolean)
        DirectCast(target, NewTextBox).ReadOnlyNewLook = value
    End Sub

    ''' <summary>
    ''' False leaves the control out of keyboard tab order, but it can still be clicked.
    ''' </summary>
    Friend Shared Sub SetControlTabStop(target As Object, value As Boolean)
        DirectCast(target, Control).TabStop = value
    End Sub

    Friend Shared Sub SetTextBoxUsePasswordChar(target As Object, value As Boolean)
        DirectCast(target, NewTextBox).UsePasswordChar = value
    End Sub

    Friend Shared Function GetNewLabel2(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel2
    End Function

    Friend Shared Sub SetTextBoxEditMask(target As Object, value As Object)
        DirectCast(target, NewTextBox).EditMaskActual = DirectCast(value, String)
    End Sub

    Friend Shared Function GetInsertBreaksCheckBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).nckInsertBreaks
    End Function

    Friend Shared Function GetBreakLongerNumeric(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).nudBreakLonger
    End Function

    Friend Shared Function GetBreakMinsNumeric(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).nudBreakMins
    End Function

    ''' <summary>
    ''' This helper and SetGroupCheckText cast to different types, NewGroupCheck here and
    ''' uctGroupCheck there, so an object passed to both must be castable to each.
    ''' </summary>
    Friend Shared Sub SetGroupCheckHideContainer(target As Object, value As Boolean)
        DirectCast(target, NewGroupCheck).HideContainer = value
    End Sub

    Friend Shared Sub SetGroupCheckText(target As Object, value As Object)
        DirectCast(target, uctGroupCheck).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' UpDownBase covers both NumericUpDown and DomainUpDown.
    ''' </summary>
    Friend Shared Sub SetUpDownBorderStyle(target As Object, value As BorderStyle)
        DirectCast(target, UpDownBase).BorderStyle = value
    End Sub

    Friend Shared Sub SetNumericUpDownFont(target As Object, value As Object)
        DirectCast(target, NewNumericUpDown).Font = DirectCast(value, Font)
    End Sub

    Friend Shared Sub SetControlMargin(target As Object, value As Padding)
        DirectCast(target, Control).Margin = value
    End Sub

    Friend Shared Sub SetNumericUpDownMaximum(target As Object, value As Decimal)
        DirectCast(target, NewNumericUpDown).Maximum = value
    End Sub

    Friend Shared Sub SetNumericUpDownMinimum(target As Object, value As Decimal)
        DirectCast(target, NewNumericUpDown).Minimum = value
    End Sub

    ''' <summary>
    ''' Minimum and Maximum are set before this call, because NumericUpDown rejects a Value outside
    ''' that range with ArgumentOutOfRangeException; for example, with Minimum 0 and Maximum 60, a
    ''' Value of 90 throws.
    ''' </summary>
    Friend Shared Sub SetNumericUpDownValue(target As Object, value As Decimal)
        DirectCast(target, NumericUpDown).Value = value
    End Sub

    Friend Shared Sub SetControlVisible(target As Object, value As Boolean)
        DirectCast(target, Control).Visible = value
    End Sub

    Friend Shared Sub SetButtonBackColor(target As Object, value As Color)
        DirectCast(target, ButtonBase).BackColor = value
    End Sub

    Friend Shared Sub SetControlForeColor(target As Object, value As Color)
        DirectCast(target, Control).ForeColor = value
    End Sub

    ''' <summary>
    ''' Needs a NewCheckBox, whereas GetCheckBoxChecked reads any CheckBox, so a plain check box can
    ''' be read but not highlighted through these helpers.
    ''' </summary>
    Friend Shared Sub SetCheckBoxHighlight(target As Object, value As Boolean)
        DirectCast(target, NewCheckBox).Highlight = value
    End Sub

    Friend Shared Sub SetButtonText(target As Object, value As Object)
        DirectCast(target, ButtonBase).Text = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetButtonUseVisualStyleBackColor(target As Object, value As Boolean)
        DirectCast(target, ButtonBase).UseVisualStyleBackColor = value
    End Sub

    Friend Shared Sub SetCheckBoxAutoSize(target As Object, value As Boolean)
        DirectCast(target, NewCheckBox).AutoSize = value
    End Sub

    ''' <summary>
    ''' Passing Color.Transparent to a BackColor setter throws ArgumentException when the target
    ''' control does not support transparent backgrounds.
    ''' </summary>
    Friend Shared Function GetTransparentColor() As Color
        Return Color.Transparent
    End Function

    Friend Shared Sub SetTabPageBackColor(target As Object, value As Color)
        DirectCast(target, TabPage).BackColor = value
    End Sub

    Friend Shared Function GetSiteMappingsGrid(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).grdSiteMappings
    End Function

    Friend Shared Function GetPanel1(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).Panel1
    End Function

    ''' <summary>
    ''' Takes the grid library's own border enum, not the Windows Forms BorderStyle used by the text
    ''' box and up-down setters.
    ''' </summary>
    Friend Shared Sub SetScrollableBorderStyle(target As Object, value As C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum)
        DirectCast(target, C1.Win.C1FlexGrid.Util.BaseControls.ScrollableControl).BorderStyle = value
    End Sub

    ''' <summary>
    ''' The grid parses the string into its column layout, so it must be in the grid's own
    ''' ColumnInfo format.
    ''' </summary>
    Friend Shared Sub SetGridColumnInfo(target As Object, value As Object)
        DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).ColumnInfo = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Returns the grid's row collection, which SetRowColDefaultSize then takes as its target
    ''' instead of the grid.
    ''' </summary>
    Friend Shared Function GetGridRows(target As Object) As Object
        Return DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).Rows
    End Function

    ''' <summary>
    ''' ResourceManager.GetString returns Nothing when no resource has that name, and that Nothing
    ''' is passed back unchanged; the name must be a String.
    ''' </summary>
    Friend Shared Function GetResourceString(resources As Object, name As Object) As Object
        Return DirectCast(resources, System.Resources.ResourceManager).GetString(DirectCast(name, String))
    End Function

    ''' <summary>
    ''' The Integer argument selects this overload, which looks text up by numeric id through
    ''' StringTable.GetMessageText instead of by resource name.
    ''' </summary>
    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' The tree object returned here is the target that SetGridTreeLineColor and
    ''' SetGridTreeLineStyle expect; passing the grid itself to them throws InvalidCastException.
    ''' </summary>
    Friend Shared Function GetGridTree(target As Object) As Object
        Return DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).Tree
    End Function

    Friend Shared Sub SetGridTreeLineColor(target As Object, value As Color)
        DirectCast(target, C1.Win.C1FlexGrid.GridTree).LineColor = value
    End Sub

    Friend Shared Sub SetGridTreeLineStyle(target As Object, value As System.Drawing.Drawing2D.DashStyle)
        DirectCast(target, C1.Win.C1FlexGrid.GridTree).LineStyle = value
    End Sub

    Friend Shared Function GetLoadSiteGridButton(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).btnLoadSiteGrid
    End Function

    Friend Shared Function GetShowMissingCompanyIdsCheckBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).chkShowMissingCompanyIDS
    End Function

    ''' <summary>
    ''' Pairs with SetFlatAppearanceBorderSize, which casts to FlatButtonAppearance and so takes
    ''' this result, not the button.
    ''' </summary>
    Friend Shared Function GetButtonFlatAppearance(target As Object) As Object
        Return DirectCast(target, ButtonBase).FlatAppearance
    End Function

    ''' <summary>
    ''' The border size shows only while the button's FlatStyle is Flat, and a negative size is
    ''' rejected with ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Sub SetFlatAppearanceBorderSize(target As Object, value As Integer)
        DirectCast(target, FlatButtonAppearance).BorderSize = value
    End Sub

    Friend Shared Sub SetNewButtonHighlight(target As Object, value As Boolean)
        DirectCast(target, NewButton).Highlight = value
    End Sub

    Friend Shared Sub SetNewButtonInvertBorder(target As Object, value As Boolean)
        DirectCast(target, NewButton).InvertBorder = value
    End Sub

    Friend Shared Sub SetNewButtonOverrideColours(target As Object, value As Boolean)
        DirectCast(target, NewButton).OverrideButtonColours = value
    End Sub

    Friend Shared Sub SetNewButtonStyle(target As Object, value As NewButton.NewButtonStyle)
        DirectCast(target, NewButton).Style = value
    End Sub

    Friend Shared Sub SetNewButtonVeryRound(target As Object, value As Boolean)
        DirectCast(target, NewButton).VeryRound = value
    End Sub

    Friend Shared Function GetEnableToggleCheckBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).chkEnableToggle
    End Function

    Friend Shared Function GetNewLabel4(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel4
    End Function

    Friend Shared Function GetSitePanel(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).pnlSite
    End Function

    Friend Shared Sub SetTabPageLocation(target As Object, value As Point)
        DirectCast(target, TabPage).Location = value
    End Sub

    Friend Shared Function GetBridaToStaffGrid(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).grdBridaToStaff
    End Function

    Friend Shared Function GetPanel3(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).Panel3
    End Function

    Friend Shared Function GetSSStaffGrid(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).grdSSStaff
    End Function

    Friend Shared Sub SetGridBackColor(target As Object, value As Color)
        DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).BackColor = value
    End Sub

    ''' <summary>
    ''' RowColCollection is the shared base of the row and column collections, so this one helper
    ''' sets a default row height or a default column width, depending on which collection is
    ''' passed.
    ''' </summary>
    Friend Shared Sub SetRowColDefaultSize(target As Object, value As Integer)
        DirectCast(target, C1.Win.C1FlexGrid.RowColCollection).DefaultSize = value
    End Sub

    ''' <summary>
    ''' As with ColumnInfo, the grid parses the string, so it must be in the grid's own StyleInfo
    ''' format.
    ''' </summary>
    Friend Shared Sub SetGridStyleInfo(target As Object, value As Object)
        DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).StyleInfo = DirectCast(value, String)
    End Sub

    Friend Shared Function GetMatchSelectedButton(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).btnMatchSelected
    End Function

    Friend Shared Function GetManualMatchCheckBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).chkManualMatch
    End Function

    Friend Shared Function GetNewLabel17(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel17
    End Function

    Friend Shared Function GetNewLabel6(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel6
    End Function

    ''' <summary>
    ''' Disabling a container also disables every control inside it.
    ''' </summary>
    Friend Shared Sub SetControlEnabled(target As Object, value As Boolean)
        DirectCast(target, Control).Enabled = value
    End Sub

    ''' <summary>
    ''' Casts to ButtonBase, so a combo box needs SetComboFlatStyle for the same FlatStyle value.
    ''' </summary>
    Friend Shared Sub SetButtonFlatStyle(target As Object, value As FlatStyle)
        DirectCast(target, ButtonBase).FlatStyle = value
    End Sub

    Friend Shared Function GetWlSearchTextBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).txtWlSearch
    End Function

    Friend Shared Function GetNewLabel15(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel15
    End Function

    Friend Shared Function GetSsSearchTextBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).txtssSearch
    End Function

    Friend Shared Function GetNewLabel7(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).NewLabel7
    End Function

    Friend Shared Function GetClearLinksButton(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).btnClearLinks
    End Function

    Friend Shared Function GetClearMatchesButton(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).btnClearMatches
    End Function

    Friend Shared Function GetMatchPartialCheckBox(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).chkMatchPartial
    End Function

    Friend Shared Function GetSaveMatchesButton(form As Object) As Object
        Return DirectCast(form, frmLorvoNoConfig).btnSaveMatches
    End Function

    ''' <summary>
    ''' Accepts any CheckBox subclass; a Nothing target throws NullReferenceException rather than
    ''' returning False.
    ''' </summary>
    Friend Shared Function GetCheckBoxChecked(ByVal target As Object) As Boolean
        Return DirectCast(target, CheckBox).Checked
    End Function

    ''' <summary>
    ''' Despite the parameter name, target must be the form itself, as in the other control getters.
    ''' </summary>
    Friend Shared Function GetHideMatchedCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmLorvoNoConfig).chkHideMatched
    End Function

    ''' <summary>
    ''' Called with the staff grid's data source and does nothing with it: the filtering after the
    ''' call works on the grid rows alone.
    ''' </summary>
    Friend Shared Sub IgnoreGridDataSource(ByVal dataSource As Object)
    End Sub
End Class
End Namespace
