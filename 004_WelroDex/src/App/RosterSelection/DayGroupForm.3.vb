' Gives late-bound callers typed access to DayGroupForm and its WinForms controls. Most helpers
' take their target as Object, cast it with DirectCast to the expected form or control type, and
' read or write one field or property. The getters return form fields from two parallel sets:
' grpDays, btnCancel and chkDay_N on one side, and nlgrpDays, nlbtnCancel and DayCheckN on the
' other. A caller can fetch a control, style it through the Set helpers, and attach it with
' GetControlControls plus AddControlToCollection. The helpers keep no state of their own;
' everything lives on the objects passed in.
Namespace App.RosterSelection
Partial Class DayGroupForm
    Inherits ReportLibrary.DayRosterForm

    ''' <summary>
    ''' Stores value in DayCheck3. Value must be a WelroDex.NewCheckBox or Nothing, and target must
    ''' be a DayGroupForm; otherwise DirectCast throws InvalidCastException. The setters that follow
    ''' use the same pattern.
    ''' </summary>
    Friend Shared Sub SetDay3CheckBox(target As Object, value As Object)
        DirectCast(target, DayGroupForm).DayCheck3 = DirectCast(value, WelroDex.NewCheckBox)
    End Sub

    Friend Shared Sub SetDay2CheckBox(target As Object, value As Object)
        DirectCast(target, DayGroupForm).DayCheck2 = DirectCast(value, WelroDex.NewCheckBox)
    End Sub

    Friend Shared Sub SetDay1CheckBox(target As Object, value As Object)
        DirectCast(target, DayGroupForm).DayCheck1 = DirectCast(value, WelroDex.NewCheckBox)
    End Sub

    ''' <summary>
    ''' GetDay0CheckBox returns whatever was last stored here in DayCheck0.
    ''' </summary>
    Friend Shared Sub SetDay0CheckBox(target As Object, value As Object)
        DirectCast(target, DayGroupForm).DayCheck0 = DirectCast(value, WelroDex.NewCheckBox)
    End Sub

    ''' <summary>
    ''' Writes nllbDept, the field GetDeptLabel reads. Value must be a plain WinForms Label, not a
    ''' WelroDex type.
    ''' </summary>
    Friend Shared Sub SetDeptLabel(target As Object, value As Object)
        DirectCast(target, DayGroupForm).nllbDept = DirectCast(value, Label)
    End Sub

    ''' <summary>
    ''' Sets OkButton. GetBaseOkButton reads a different field, btnOK, so neither helper reads back
    ''' what the other sees.
    ''' </summary>
    Friend Shared Sub SetOkButton(target As Object, value As Object)
        DirectCast(target, DayGroupForm).OkButton = DirectCast(value, WelroDex.NewButton)
    End Sub

    ''' <summary>
    ''' Stores the button in nlbtnCancel, which is a separate field from the btnCancel that
    ''' GetBaseCancelButton returns.
    ''' </summary>
    Friend Shared Sub SetCancelButton(target As Object, value As Object)
        DirectCast(target, DayGroupForm).nlbtnCancel = DirectCast(value, WelroDex.NewButton)
    End Sub

    ''' <summary>
    ''' Returns grpDays as Object with no further cast, so the receiving typed helper decides which
    ''' cast must succeed. GetDaysGroup returns the parallel nlgrpDays.
    ''' </summary>
    Friend Shared Function GetBaseDaysGroup(target As Object) As Object
        Return DirectCast(target, DayGroupForm).grpDays
    End Function

    Friend Shared Function GetBaseListGroup(target As Object) As Object
        Return DirectCast(target, DayGroupForm).grpList
    End Function

    ''' <summary>
    ''' Suspending layout stops each later property set from triggering its own layout pass. Layout
    ''' stays suspended until a matching ResumeLayout call on the same control, and nested suspends
    ''' need as many resumes.
    ''' </summary>
    Friend Shared Sub SuspendFirstLayout(target As Object)
        DirectCast(target, Control).SuspendLayout()
    End Sub

    Friend Shared Function GetDaysGroup(target As Object) As Object
        Return DirectCast(target, DayGroupForm).nlgrpDays
    End Function

    ''' <summary>
    ''' Identical to SuspendFirstLayout. Each control suspended through either helper needs its own
    ''' ResumeLayout.
    ''' </summary>
    Friend Shared Sub SuspendSecondLayout(target As Object)
        DirectCast(target, Control).SuspendLayout()
    End Sub

    Friend Shared Function GetBaseCancelButton(target As Object) As Object
        Return DirectCast(target, DayGroupForm).btnCancel
    End Function

    ''' <summary>
    ''' Builds an opaque colour with alpha 255. Each channel must lie in 0 to 255:
    ''' MakeColorFromRgb(255, 255, 255) gives opaque white, while 256 for any argument throws
    ''' ArgumentException.
    ''' </summary>
    Friend Shared Function MakeColorFromRgb(red As Integer, green As Integer, blue As Integer) As Color
        Return Color.FromArgb(red, green, blue)
    End Function

    ''' <summary>
    ''' Casting to ButtonBase means this accepts buttons, check boxes and radio buttons alike.
    ''' </summary>
    Friend Shared Sub SetButtonBackColor(target As Object, value As Color)
        DirectCast(target, ButtonBase).BackColor = value
    End Sub

    ''' <summary>
    ''' Returns the FlatAppearance object, which is the target SetFlatAppearanceBorderColor and
    ''' SetFlatAppearanceMouseOverColor expect. Passing the button itself to those helpers throws
    ''' InvalidCastException.
    ''' </summary>
    Friend Shared Function GetButtonFlatAppearance(target As Object) As Object
        Return DirectCast(target, ButtonBase).FlatAppearance
    End Function

    ''' <summary>
    ''' Target is the FlatAppearance returned by GetButtonFlatAppearance, not the button.
    ''' </summary>
    Friend Shared Sub SetFlatAppearanceBorderColor(target As Object, value As Color)
        DirectCast(target, FlatButtonAppearance).BorderColor = value
    End Sub

    Friend Shared Sub SetButtonFlatStyle(target As Object, value As FlatStyle)
        DirectCast(target, ButtonBase).FlatStyle = value
    End Sub

    ''' <summary>
    ''' Color.White is a named colour, so Color equality treats it as unequal to
    ''' MakeColorFromRgb(255, 255, 255), although both draw the same white.
    ''' </summary>
    Friend Shared Function MakeWhiteColor() As Color
        Return Color.White
    End Function

    ''' <summary>
    ''' Works on any Control, unlike SetComboBoxForeColor, which requires a ComboBox.
    ''' </summary>
    Friend Shared Sub SetControlForeColor(target As Object, value As Color)
        DirectCast(target, Control).ForeColor = value
    End Sub

    ''' <summary>
    ''' Padding is a structure, so the control receives a copy and later changes to the caller's
    ''' variable do not reach it. SetControlPadding behaves the same way for inner spacing.
    ''' </summary>
    Friend Shared Sub SetControlMargin(target As Object, value As Padding)
        DirectCast(target, Control).Margin = value
    End Sub

    Friend Shared Sub SetControlSize(target As Object, value As Size)
        DirectCast(target, Control).Size = value
    End Sub

    Friend Shared Function GetBaseOkButton(target As Object) As Object
        Return DirectCast(target, DayGroupForm).btnOK
    End Function

    ''' <summary>
    ''' Sets the background shown while the pointer is over the button. Target is the FlatAppearance
    ''' from GetButtonFlatAppearance.
    ''' </summary>
    Friend Shared Sub SetFlatAppearanceMouseOverColor(target As Object, value As Color)
        DirectCast(target, FlatButtonAppearance).MouseOverBackColor = value
    End Sub

    ''' <summary>
    ''' Location is measured from the parent's client area, so its on-screen meaning depends on
    ''' which collection the control is added to through AddControlToCollection.
    ''' </summary>
    Friend Shared Sub SetControlLocation(target As Object, value As Point)
        DirectCast(target, Control).Location = value
    End Sub

    Friend Shared Sub SetControlBackColor(target As Object, value As Color)
        DirectCast(target, Control).BackColor = value
    End Sub

    ''' <summary>
    ''' Narrower cast than SetButtonFlatStyle: only a GroupBox is accepted here.
    ''' </summary>
    Friend Shared Sub SetGroupFlatStyle(target As Object, value As FlatStyle)
        DirectCast(target, GroupBox).FlatStyle = value
    End Sub

    Friend Shared Function GetBaseClearAllButton(target As Object) As Object
        Return DirectCast(target, DayGroupForm).btnClearAll
    End Function

    ''' <summary>
    ''' Pass False when a custom colour from SetButtonBackColor should be drawn. True makes the
    ''' button paint its visual-style background instead.
    ''' </summary>
    Friend Shared Sub SetButtonUseVisualStyleBackColor(target As Object, value As Boolean)
        DirectCast(target, ButtonBase).UseVisualStyleBackColor = value
    End Sub

    Friend Shared Function GetBaseSelectAllButton(target As Object) As Object
        Return DirectCast(target, DayGroupForm).btnSelectAll
    End Function

    Friend Shared Function GetBaseDeptLabel(target As Object) As Object
        Return DirectCast(target, DayGroupForm).lblDept
    End Function

    ''' <summary>
    ''' The GetBaseDay CheckBox getters return chkDay_0 through chkDay_13, fourteen check boxes
    ''' indexed from 0. The GetDay CheckBox getters further down return the separate DayCheck
    ''' fields.
    ''' </summary>
    Friend Shared Function GetBaseDay6CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_6
    End Function

    Friend Shared Function GetBaseDay5CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_5
    End Function

    Friend Shared Function GetBaseDay4CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_4
    End Function

    Friend Shared Function GetBaseDay3CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_3
    End Function

    Friend Shared Function GetBaseDay2CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_2
    End Function

    Friend Shared Function GetBaseDay1CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_1
    End Function

    Friend Shared Function GetBaseDay0CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_0
    End Function

    Friend Shared Function GetBaseCopyNamesCheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkCopyNames
    End Function

    ''' <summary>
    ''' SystemColors.Window follows the user's Windows colour scheme rather than a fixed value, as
    ''' does SystemColors.WindowText in MakeWindowTextColor.
    ''' </summary>
    Friend Shared Function MakeWindowColor() As Color
        Return SystemColors.Window
    End Function

    ''' <summary>
    ''' Requires a ListBox, although SetControlBackColor would also accept one.
    ''' </summary>
    Friend Shared Sub SetListBoxBackColor(target As Object, value As Color)
        DirectCast(target, ListBox).BackColor = value
    End Sub

    Friend Shared Function GetBaseRostersListBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).lstRosters
    End Function

    Friend Shared Function MakeWindowTextColor() As Color
        Return SystemColors.WindowText
    End Function

    Friend Shared Sub SetListBoxItemHeight(target As Object, value As Integer)
        DirectCast(target, ListBox).ItemHeight = value
    End Sub

    Friend Shared Function GetBaseDay13CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_13
    End Function

    Friend Shared Function GetBaseDay12CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_12
    End Function

    Friend Shared Function GetBaseDay11CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_11
    End Function

    Friend Shared Function GetBaseDay10CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_10
    End Function

    Friend Shared Function GetBaseDay9CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_9
    End Function

    Friend Shared Function GetBaseDay8CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_8
    End Function

    Friend Shared Function GetBaseDay7CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).chkDay_7
    End Function

    Friend Shared Function GetBaseDeptComboBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).cboDept
    End Function

    ''' <summary>
    ''' This and SetComboBoxForeColor need a ComboBox or a subclass as target.
    ''' </summary>
    Friend Shared Sub SetComboBoxFlatStyle(target As Object, value As FlatStyle)
        DirectCast(target, ComboBox).FlatStyle = value
    End Sub

    Friend Shared Sub SetComboBoxForeColor(target As Object, value As Color)
        DirectCast(target, ComboBox).ForeColor = value
    End Sub

    ''' <summary>
    ''' Returns NewTitleBar1, the object the SetTitleBar helpers below expect as their target.
    ''' </summary>
    Friend Shared Function GetTitleBar(target As Object) As Object
        Return DirectCast(target, DayGroupForm).NewTitleBar1
    End Function

    Friend Shared Sub SetTitleBarControlBoxImageColor(target As Object, value As Color)
        DirectCast(target, WelroDex.NewTitleBar).ControlBoxImageColor = value
    End Sub

    Friend Shared Sub SetTitleBarHighlightColor(target As Object, value As Color)
        DirectCast(target, WelroDex.NewTitleBar).HighlightColor = value
    End Sub

    ''' <summary>
    ''' Looks text up by numeric id through StringTable.GetMessageText, unlike GetResourceObject,
    ''' which looks up by name. The result is returned as Object, so SetTitleBarText or
    ''' SetButtonText can take it only if it is a String.
    ''' </summary>
    Friend Shared Function GetResourceObjectById(id As Integer) As Object
        Return StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Target must be a ResourceManager. GetObject returns Nothing when no resource has that name
    ''' and throws ArgumentNullException for a Nothing name. SetTitleBarIcon accepts the result only
    ''' if it is an Image or Nothing.
    ''' </summary>
    Friend Shared Function GetResourceObject(target As Object, name As Object) As Object
        Return DirectCast(target, System.Resources.ResourceManager).GetObject(DirectCast(name, String))
    End Function

    Friend Shared Sub SetTitleBarIcon(target As Object, value As Object)
        DirectCast(target, WelroDex.NewTitleBar).Icon = DirectCast(value, Image)
    End Sub

    Friend Shared Sub SetTitleBarIconStyle(target As Object, value As WelroDex.NewTitleBar.ICON_STYLE)
        DirectCast(target, WelroDex.NewTitleBar).IconStyle = value
    End Sub

    Friend Shared Sub SetTitleBarIconVisible(target As Object, value As WelroDex.NewTitleBar.ICON_VISIBLE)
        DirectCast(target, WelroDex.NewTitleBar).IconVisible = value
    End Sub

    Friend Shared Sub SetTitleBarResizable(target As Object, value As Boolean)
        DirectCast(target, WelroDex.NewTitleBar).Resizable = value
    End Sub

    Friend Shared Sub SetTitleBarRoundedCorners(target As Object, value As Boolean)
        DirectCast(target, WelroDex.NewTitleBar).RoundedCorners = value
    End Sub

    ''' <summary>
    ''' TabIndex must not be negative; WinForms rejects a negative value with
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Sub SetControlTabIndex(target As Object, value As Integer)
        DirectCast(target, Control).TabIndex = value
    End Sub

    ''' <summary>
    ''' Value is cast to String, so a non-string result from GetResourceObjectById or
    ''' GetResourceObject throws InvalidCastException here.
    ''' </summary>
    Friend Shared Sub SetTitleBarText(target As Object, value As Object)
        DirectCast(target, WelroDex.NewTitleBar).Text = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetTitleBarVisible(target As Object, value As Boolean)
        DirectCast(target, WelroDex.NewTitleBar).TitleVisible = value
    End Sub

    ''' <summary>
    ''' Despite its name, this returns the nlgrpList group box itself, not its items. Pass it to
    ''' GetControlControls to reach the controls inside it.
    ''' </summary>
    Friend Shared Function GetBaseListGroupItems(target As Object) As Object
        Return DirectCast(target, DayGroupForm).nlgrpList
    End Function

    ''' <summary>
    ''' Returns the live ControlCollection, which is the target AddControlToCollection expects.
    ''' </summary>
    Friend Shared Function GetControlControls(target As Object) As Object
        Return DirectCast(target, Control).Controls
    End Function

    Friend Shared Function GetRostersListBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).nllstrosters
    End Function

    ''' <summary>
    ''' A WinForms control has one parent at a time, so adding a control that already sits in
    ''' another collection moves it there rather than duplicating it.
    ''' </summary>
    Friend Shared Sub AddControlToCollection(target As Object, value As Object)
        DirectCast(target, Control.ControlCollection).Add(DirectCast(value, Control))
    End Sub

    Friend Shared Function GetCopyNamesCheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).nlChkcopyNames
    End Function

    ''' <summary>
    ''' Value must be a Font or Nothing. Nothing makes the control take its parent's font again.
    ''' </summary>
    Friend Shared Sub SetControlFont(target As Object, value As Object)
        DirectCast(target, Control).Font = DirectCast(value, Font)
    End Sub

    Friend Shared Sub SetControlName(target As Object, value As Object)
        DirectCast(target, Control).Name = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetGroupText(target As Object, value As Object)
        DirectCast(target, GroupBox).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' FormattingEnabled lets a ListBox or ComboBox format each item's text through its Format
    ''' event and FormatString.
    ''' </summary>
    Friend Shared Sub SetListControlFormattingEnabled(target As Object, value As Boolean)
        DirectCast(target, ListControl).FormattingEnabled = value
    End Sub

    Friend Shared Function MakeTransparentColor() As Color
        Return Color.Transparent
    End Function

    ''' <summary>
    ''' Checked and CheckState overlap. Setting Checked to True sets CheckState to Checked, and an
    ''' Indeterminate state set through SetCheckBoxCheckState still reads as Checked = True.
    ''' </summary>
    Friend Shared Sub SetCheckBoxChecked(target As Object, value As Boolean)
        DirectCast(target, CheckBox).Checked = value
    End Sub

    Friend Shared Sub SetCheckBoxCheckState(target As Object, value As CheckState)
        DirectCast(target, CheckBox).CheckState = value
    End Sub

    Friend Shared Sub SetControlPadding(target As Object, value As Padding)
        DirectCast(target, Control).Padding = value
    End Sub

    Friend Shared Sub SetButtonText(target As Object, value As Object)
        DirectCast(target, ButtonBase).Text = DirectCast(value, String)
    End Sub

    Friend Shared Function GetRosterSelectAllButton(target As Object) As Object
        Return DirectCast(target, DayGroupForm).nlbtnSelectAll
    End Function

    ''' <summary>
    ''' These return the DayCheck fields as Object. Each one reads back whatever a setter last
    ''' stored in that field.
    ''' </summary>
    Friend Shared Function GetDay13CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck13
    End Function

    Friend Shared Function GetDay12CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck12
    End Function

    Friend Shared Function GetDay11CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck11
    End Function

    Friend Shared Function GetDay10CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck10
    End Function

    Friend Shared Function GetDay9CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck9
    End Function

    Friend Shared Function GetDay8CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck8
    End Function

    Friend Shared Function GetDay7CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck7
    End Function

    Friend Shared Function GetDay6CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck6
    End Function

    Friend Shared Function GetDay5CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck5
    End Function

    Friend Shared Function GetDay4CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck4
    End Function

    Friend Shared Function GetDay2CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck2
    End Function

    Friend Shared Function GetDay0CheckBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).DayCheck0
    End Function

    ''' <summary>
    ''' Returns nlcboDept as Object; the typed helper that receives it decides which cast must
    ''' succeed.
    ''' </summary>
    Friend Shared Function GetDeptComboBox(target As Object) As Object
        Return DirectCast(target, DayGroupForm).nlcboDept
    End Function

    Friend Shared Function GetDeptLabel(target As Object) As Object
        Return DirectCast(target, DayGroupForm).nllbDept
    End Function

    Friend Shared Function GetClearAllButton(target As Object) As Object
        Return DirectCast(target, DayGroupForm).nlbtnClearAll
    End Function

    ''' <summary>
    ''' These forward straight to WelroDex.NewButton properties. The target must be that exact type,
    ''' whereas SetButtonBackColor accepts any ButtonBase.
    ''' </summary>
    Friend Shared Sub SetButtonInvertBorder(target As Object, value As Boolean)
        DirectCast(target, WelroDex.NewButton).InvertBorder = value
    End Sub

    Friend Shared Sub SetButtonOverrideColours(target As Object, value As Boolean)
        DirectCast(target, WelroDex.NewButton).OverrideButtonColours = value
    End Sub

    Friend Shared Sub SetButtonOverrideInactiveTextColour(target As Object, value As Color)
        DirectCast(target, WelroDex.NewButton).OverrideInactiveTextColour = value
    End Sub

    Friend Shared Sub SetButtonVeryRound(target As Object, value As Boolean)
        DirectCast(target, WelroDex.NewButton).VeryRound = value
    End Sub

    ''' <summary>
    ''' Reads from a WelroDex.clAccess object rather than from the form. Any other target type
    ''' throws InvalidCastException, and Nothing throws NullReferenceException.
    ''' </summary>
    Friend Shared Function GetIsSystemEngineer(ByVal target As Object) As Boolean
        Return DirectCast(target, WelroDex.clAccess).IsSystemEngineer
    End Function

    Friend Shared Function GetRestrictDepartments(ByVal target As Object) As Boolean
        Return DirectCast(target, WelroDex.clAccess).RestrictDepartments
    End Function

    ''' <summary>
    ''' Stores plain CheckBox controls into the chkDay fields that the GetBaseDay CheckBox getters
    ''' read. By contrast, the SetDay CheckBox setters at the top fill the NewCheckBox fields.
    ''' </summary>
    Friend Shared Sub SetDay12Control(ByVal target As Object, ByVal value As Object)
        DirectCast(target, DayGroupForm).chkDay_12 = DirectCast(value, CheckBox)
    End Sub

    Friend Shared Sub SetDay13Control(ByVal target As Object, ByVal value As Object)
        DirectCast(target, DayGroupForm).chkDay_13 = DirectCast(value, CheckBox)
    End Sub

    Friend Shared Sub SetDay5Control(ByVal target As Object, ByVal value As Object)
        DirectCast(target, DayGroupForm).chkDay_5 = DirectCast(value, CheckBox)
    End Sub

    ''' <summary>
    ''' Needs a WelroDex.NewButton and stores it in nlbtnSelectAll, which GetRosterSelectAllButton
    ''' reads back.
    ''' </summary>
    Friend Shared Sub SetSelectAllButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, DayGroupForm).nlbtnSelectAll = DirectCast(value, WelroDex.NewButton)
    End Sub

    ''' <summary>
    ''' Stores a ListBox in nllstrosters, which GetRostersListBox reads back.
    ''' </summary>
    Friend Shared Sub SetRosterListBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, DayGroupForm).nllstrosters = DirectCast(value, ListBox)
    End Sub

    ''' <summary>
    ''' Stores a GroupBox in nlgrpList, which GetBaseListGroupItems reads back.
    ''' </summary>
    Friend Shared Sub SetGroupList(ByVal target As Object, ByVal value As Object)
        DirectCast(target, DayGroupForm).nlgrpList = DirectCast(value, GroupBox)
    End Sub

    ''' <summary>
    ''' Index and checked pass unchanged to NewCombo.SetItemChecked, so any range check on index
    ''' happens in that method.
    ''' </summary>
    Friend Shared Sub SetComboItemChecked(ByVal combo As Object, ByVal index As Integer, ByVal checked As Boolean)
        DirectCast(combo, Global.WelroDex.NewCombo).SetItemChecked(index, checked)
    End Sub

    ''' <summary>
    ''' Same forwarding as SetComboItemChecked but for a uctComboboxChecklist. The two target types
    ''' are not interchangeable, because each cast names one class.
    ''' </summary>
    Friend Shared Sub SetChecklistItemChecked(ByVal checklist As Object, ByVal index As Integer, ByVal value As Boolean)
        DirectCast(checklist, Global.WelroDex.uctComboboxChecklist).SetItemChecked(index, value)
    End Sub
End Class
End Namespace
