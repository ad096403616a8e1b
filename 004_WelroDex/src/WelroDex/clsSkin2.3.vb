' Applies the current theme's colours and fonts to a form or control and then, through recursive
' calls, to the controls it holds. For a Form, SkinFormPlain suspends layout, locks window
' painting, lowers one named property by 10000, and sets padding, minimum size, colours and font.
' It then chooses a per-type branch by matching the upper-cased type name, after remapping,
' against string-table texts. Child collections are visited by calling SkinFormPlain again. A form
' then gets its border handled and its border style toggled, its Paint and Resize handlers
' re-attached, painting unlocked, and its saved location restored.
Namespace WelroDex
Partial Public Class clsSkin2
#Region "Form Skinning"
    ''' <summary>
    ''' Item is reached mostly through late-bound CallByName, so property names are resolved at run
    ''' time from string-table texts. Exceptions inside the main Try are caught and ignored, so the
    ''' location restore at the end still runs. HandleBorder decides whether DoformBorder is called
    ''' for a form and is passed on only to children in the container branch. Reskinning stops the
    ''' size growth from repeating, and IgnoreNotheme skips the no-theme checks.
    ''' </summary>
    Public Sub SkinFormPlain(ByRef Item As Object, Optional ByVal HandleBorder As Boolean = False, Optional ByVal Reskinning As Boolean = False, Optional ByVal IgnoreNotheme As Boolean = False)
        Dim SkipLabel As Boolean = False
        Dim SkipGroupBox As Boolean = False
        Dim SkipButton As Boolean = False
        Dim Existing As Object = Nothing
        Dim MyName As String = ""
        Dim bResizeable As Boolean = True
        ' The theme object is read once so every branch uses the same instance; its
        ' FormBody.ItemFont is written below, so the change is visible to anything else using that
        ' theme.
        Dim mythem As clTheme = CurrentTheme
        ' When the display style is Material, button-style controls get underlined fonts, a hidden
        ' border and material handlers, and forms get show and activate hooks.
        Dim IsMaterial As Boolean = DisplayStyle = eThemeDisplayStyle.Material
        Dim MinHeight As Size
        Dim tItem As Form
        Dim MyBorderstyle As FormBorderStyle
        Dim OldFont As Font
        Dim BtnFont As Font

        ' Both the default colours and the current theme must differ from NoTheme for skinning to
        ' go ahead. Recursive calls pass False here, so every child is checked again.
        If Not IgnoreNotheme Then
            If GetDefaultColors() = ethemeColors.NoTheme Then Exit Sub
            If CurrentThemeEnum = ethemeColors.NoTheme Then Exit Sub
        End If
        ' This test runs before any change: if the text of the named property begins with message
        ' 25222, the item and everything under it are left untouched.
        If CallByName(Item, StringResources2.StringTable.GetMessageText(26222), CallType.Get).ToString.StartsWith(StringResources2.StringTable.GetMessageText(25222)) Then Exit Sub

        Try
            If TypeOf Item Is Form Then
                ' The skinning handlers are detached while the form is restyled so they don't fire
                ' on the changes made here; they are attached again near the end of the Try.
                RemoveHandler DirectCast(Item, Form).Paint, AddressOf SkinnedForm_Paint
                RemoveHandler DirectCast(Item, Form).Resize, AddressOf SkinnedForm_Resize
                DirectCast(Item, Form).SuspendLayout()
                ' Window painting is locked using the form handle and released with
                ' LockWindowUpdate(0) once the form is finished.
                Helpers2.SkinModule.LockWindowUpdate(CInt(DirectCast(Item, Form).Handle))
                ' Existing is only filled for forms, so the location restore after the Try applies
                ' to forms alone.
                Existing = DirectCast(Item, Form).Location
                ' Reads and writes the same named property through late binding, lowering its
                ' value by 10000 while the form is restyled.
                CallByName(Item, StringResources2.StringTable.GetMessageText(28146), CallType.Let, CallByName(Item, StringResources2.StringTable.GetMessageText(28146), CallType.Get) - 10000)
                If IsMaterial Then
                    RemoveHandler DirectCast(Item, Form).Shown, AddressOf AddFormShowEvent
                    ' Each handler is removed before being added, so repeated skinning leaves a
                    ' single AddFormShowEvent subscription on Shown and on Activated.
                    AddHandler DirectCast(Item, Form).Shown, AddressOf AddFormShowEvent
                    RemoveHandler DirectCast(Item, Form).Activated, AddressOf AddFormShowEvent
                    AddHandler DirectCast(Item, Form).Activated, AddressOf AddFormShowEvent
                End If
                ' Only FormBorderStyle.Sizable counts as resizable; every other style, including
                ' SizableToolWindow, gives False.
                bResizeable = DirectCast(Item, Form).FormBorderStyle = FormBorderStyle.Sizable
                If DirectCast(Item, Form).TopLevel Then
                    If bResizeable Then
                        ' The top padding includes the hit-test offset. For example, a border
                        ' width of 4 and an offset of 20 give Padding(4, 24, 4, 4). Forms that are
                        ' not top-level keep their padding.
                        DirectCast(Item, Form).Padding = New Padding(_activeBorderWidth, _activeBorderWidth + _hitTestOffset, _activeBorderWidth, _activeBorderWidth)
                    Else
                        DirectCast(Item, Form).Padding = New Padding(3)
                    End If
                End If
                tItem = DirectCast(Item, Form)
                'Get form min size
                MinHeight = tItem.MinimumSize
                ' A MinimumSize of 0 by 0 is replaced with 100 by 100; a minimum the form already
                ' sets is kept.
                If MinHeight.IsEmpty Then
                    tItem.MinimumSize = New Size(100, 100)
                End If
                SetMaxWindowDimensions(Item)
                If _borderEnabled Then
                    ' With _borderEnabled the form background is set to red instead of the theme's
                    ' body colour.
                    tItem.BackColor = Color.Red
                Else
                    tItem.BackColor = mythem.FormBody.BackColor.Value
                End If
                tItem.ForeColor = mythem.FormBody.ForeColor.Value
                If True Or mythem.FormBody.ItemFont Is Nothing Then
                    ' The font size is read as a Double through two nested late-bound gets on the
                    ' form, and the new regular font is stored on the shared theme before being
                    ' applied to the form.
                    mythem.FormBody.ItemFont = MakeFont(CDbl(CallByName(CallByName(Item, StringResources2.StringTable.GetMessageText(28156), CallType.Get), StringResources2.StringTable.GetMessageText(28168), CallType.Get)), FontStyle.Regular, FontStyle.Regular, "")
                End If
                tItem.Font = mythem.FormBody.ItemFont
                ' Width and height grow by twice the border width, so a 400 by 300 form with
                ' border width 4 becomes 408 by 308. Reskinning skips this so repeated skinning
                ' doesn't keep enlarging the form.
                If Not Reskinning And bResizeable Then
                    tItem.Width += _activeBorderWidth * 2
                    tItem.Height += _activeBorderWidth * 2
                End If
                tItem = Nothing
            End If

            ' The upper-cased type name is normalised by four rules. A later rule overrides an
            ' earlier one when more than one matches, and the Like tests use VB pattern matching.
            MyName = Item.GetType.Name.ToUpper
            If MyName.StartsWith(StringResources2.StringTable.GetMessageText(28180)) Then
                MyName = StringResources2.StringTable.GetMessageText(28208)
            End If
            If MyName.StartsWith(StringResources2.StringTable.GetMessageText(28222)) Then
                MyName = StringResources2.StringTable.GetMessageText(28244)
            End If
            If MyName Like StringResources2.StringTable.GetMessageText(28276) Then
                MyName = StringResources2.StringTable.GetMessageText(28300)
            End If
            If MyName Like StringResources2.StringTable.GetMessageText(28322) Then
                MyName = StringResources2.StringTable.GetMessageText(28346)
            End If

            ' Only the first matching Case runs. Some Case texts are upper-cased before comparing
            ' and others are compared as stored, so those must already match MyName's upper-case
            ' form.
            Select Case MyName
                Case StringResources2.StringTable.GetMessageText(28366)
                    ' Only Label children of this collection are coloured here. If the label's
                    ' back colour can't be set, the property named by 28124 gets the form body
                    ' colour instead.
                    For Each tt As Object In CallByName(Item, StringResources2.StringTable.GetMessageText(27286), CallType.Get)
                        If TypeOf tt Is Label Then
                            Try
                                CallByName(tt, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.Label.BackColor)
                            Catch ex As Exception
                                CallByName(tt, StringResources2.StringTable.GetMessageText(28124), CallType.Let, mythem.FormBody.BackColor)
                            End Try
                            CallByName(tt, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.Label.ForeColor)
                        End If
                    Next
                Case StringResources2.StringTable.GetMessageText(28300)
                    ' This branch acts only when the remapped name also fits pattern 28276. Tab
                    ' pages then get the system text colour and the method returns, so no further
                    ' children or form steps run for this item.
                    If MyName Like StringResources2.StringTable.GetMessageText(28276) Then
                        For Each tp As TabPage In CallByName(CallByName(Item, StringResources2.StringTable.GetMessageText(28388), CallType.Get), StringResources2.StringTable.GetMessageText(28410), CallType.Get)
                            tp.ForeColor = SystemColors.ControlText
                        Next
                        Exit Sub
                    End If
                Case StringResources2.StringTable.GetMessageText(28430).ToUpper
                    ' These three branches give the item the system text colour and return at
                    ' once, so its children are not visited by the loop further down.
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, SystemColors.ControlText)
                    Exit Sub
                Case StringResources2.StringTable.GetMessageText(28454)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, SystemColors.ControlText)
                    Exit Sub
                Case StringResources2.StringTable.GetMessageText(28476)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, SystemColors.ControlText)
                    Exit Sub
                Case StringResources2.StringTable.GetMessageText(28528).ToUpper
                    ' Sets two properties from the form body colours and returns before any child
                    ' recursion.
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28124), CallType.Let, mythem.FormBody.BackColor)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(27666), CallType.Let, mythem.FormBody.ForeColor)
                    Exit Sub
                Case StringResources2.StringTable.GetMessageText(28586).ToUpper
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.FormBody.BackColor)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.FormBody.ForeColor)
                Case StringResources2.StringTable.GetMessageText(28604).ToUpper, StringResources2.StringTable.GetMessageText(28634).ToUpper
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.CheckBox.BackColor)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.CheckBox.ForeColor)
                ' Both DirectCasts expect a ComboBox here; any other type raises an exception that
                ' the outer Catch swallows, ending skinning of this item. After both assignments
                ' the FlatStyle is System.
                Case StringResources2.StringTable.GetMessageText(28666).ToUpper
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.TextBox.BackColor)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.TextBox.ForeColor)
                    DirectCast(Item, ComboBox).FlatStyle = FlatStyle.Flat
                    DirectCast(Item, ComboBox).FlatStyle = FlatStyle.System
                Case StringResources2.StringTable.GetMessageText(28686).ToUpper
                    ' With FlatStyle.System the operating system draws the control and largely
                    ' ignores BackColor and ForeColor, so the style is switched to Standard first;
                    ' a failure to switch is ignored.
                    If CallByName(Item, StringResources2.StringTable.GetMessageText(28706), CallType.Get) = FlatStyle.System Then
                        Try
                            CallByName(Item, StringResources2.StringTable.GetMessageText(28706), CallType.Let, FlatStyle.Standard)
                        Catch ex As Exception
                        End Try
                    End If
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.CheckBox.BackColor)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.CheckBox.ForeColor)
                Case StringResources2.StringTable.GetMessageText(28728).ToUpper
                    ' Radio buttons drawn as buttons are themed like buttons; all others are given
                    ' check-box colours.
                    If DirectCast(Item, RadioButton).Appearance = Appearance.Button Then
                        DirectCast(Item, RadioButton).FlatStyle = FlatStyle.Flat
                        DirectCast(Item, RadioButton).UseVisualStyleBackColor = True
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.Button.BackColor)
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.Button.ForeColor)
                        DirectCast(Item, RadioButton).FlatAppearance.BorderColor = mythem.Button.ForeColor.Value
                        DirectCast(Item, RadioButton).FlatAppearance.MouseOverBackColor = mythem.Button.HoverBackColor.Value
                        If IsMaterial Then
                            OldFont = CType(CallByName(Item, StringResources2.StringTable.GetMessageText(28754), CallType.Get), Font)
                            ' The underline is ORed into the existing style, keeping family and
                            ' size, so skinning again does not add anything new. The border is
                            ' then hidden with size 0 and the hover colour is made transparent.
                            CallByName(Item, StringResources2.StringTable.GetMessageText(28754), CallType.Let, New Font(OldFont.FontFamily, OldFont.Size, OldFont.Style Or FontStyle.Underline))
                            DirectCast(Item, RadioButton).FlatAppearance.BorderColor = mythem.FormTitle.BackColor.Value
                            DirectCast(Item, RadioButton).FlatAppearance.BorderSize = 0
                            DirectCast(Item, RadioButton).FlatAppearance.MouseOverBackColor = Color.Transparent
                            AddMaterialHandlers(DirectCast(Item, Control))
                        End If
                    Else
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.CheckBox.BackColor)
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.CheckBox.ForeColor)
                    End If
                Case StringResources2.StringTable.GetMessageText(28766)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.LinkLabel.ForeColor)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.LinkLabel.BackColor)
                    ' These three properties all copy the fore colour set just above, so every
                    ' link state shows the same colour, while hovering only adds an underline.
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28788), CallType.Let, CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Get))
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28822), CallType.Let, CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Get))
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28844), CallType.Let, CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Get))
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28880), CallType.Let, LinkBehavior.HoverUnderline)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28908), CallType.Let, mythem.LinkLabel.DisabledForeColor)
                Case StringResources2.StringTable.GetMessageText(28946).ToUpper
                    If Not SkipLabel Then
                        Try
                            ' When the label's back colour can't be set, the property named by
                            ' 28124 is set to the form body colour instead.
                            CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.Label.BackColor)
                        Catch ex As Exception
                            CallByName(Item, StringResources2.StringTable.GetMessageText(28124), CallType.Let, mythem.FormBody.BackColor)
                        End Try
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.Label.ForeColor)
                    End If
                Case StringResources2.StringTable.GetMessageText(28960).ToUpper
                    If Not SkipGroupBox Then
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.FormBody.BackColor)
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.FormBody.ForeColor)
                        ' Flat style lets the group box take the themed colours rather than the
                        ' visual-style drawing.
                        DirectCast(Item, GroupBox).FlatStyle = FlatStyle.Flat
                    End If
                Case StringResources2.StringTable.GetMessageText(28980).ToUpper, StringResources2.StringTable.GetMessageText(29000).ToUpper, StringResources2.StringTable.GetMessageText(29020).ToUpper
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.ListBox.BackColor)
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.ListBox.ForeColor)
                Case StringResources2.StringTable.GetMessageText(29038).ToUpper
                    DirectCast(Item, Control).BackColor = mythem.TextBox.BackColor.Value
                    CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.TextBox.ForeColor)
                ' Items matching this text are left uncoloured, though their children are still
                ' visited by the loop after the Select.
                Case StringResources2.StringTable.GetMessageText(29056)
                Case StringResources2.StringTable.GetMessageText(29080).ToUpper
                    If Not SkipButton Then
                        DirectCast(Item, Button).FlatStyle = FlatStyle.Flat
                        DirectCast(Item, Button).UseVisualStyleBackColor = True
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.Button.BackColor)
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.Button.ForeColor)
                        DirectCast(Item, Button).FlatAppearance.BorderColor = mythem.Button.ForeColor.Value
                        DirectCast(Item, Button).FlatAppearance.MouseOverBackColor = mythem.Button.HoverBackColor.Value
                        If IsMaterial Then
                            BtnFont = CType(CallByName(Item, StringResources2.StringTable.GetMessageText(28754), CallType.Get), Font)
                            CallByName(Item, StringResources2.StringTable.GetMessageText(28754), CallType.Let, New Font(BtnFont.FontFamily, BtnFont.Size, BtnFont.Style Or FontStyle.Underline))
                            DirectCast(Item, Button).FlatAppearance.BorderColor = mythem.FormTitle.BackColor.Value
                            DirectCast(Item, Button).FlatAppearance.BorderSize = 0
                            DirectCast(Item, Button).FlatAppearance.MouseOverBackColor = Color.Transparent
                            AddMaterialHandlers(DirectCast(Item, Control))
                        End If
                    End If
                Case StringResources2.StringTable.GetMessageText(29096).ToUpper, StringResources2.StringTable.GetMessageText(29110).ToUpper, StringResources2.StringTable.GetMessageText(29142).ToUpper, StringResources2.StringTable.GetMessageText(29160).ToUpper, StringResources2.StringTable.GetMessageText(29190)
                    ' Each child of the container is skinned recursively with this call's
                    ' HandleBorder and Reskinning. It then gets panel colours unless its named
                    ' property starts with message 25222 or MyName equals the text of 28180.
                    For Each ctl As Object In CallByName(Item, StringResources2.StringTable.GetMessageText(27632), CallType.Get)
                        SkinFormPlain(ctl, HandleBorder, Reskinning, False)
                        If Not CallByName(ctl, StringResources2.StringTable.GetMessageText(29224), CallType.Get).ToString.StartsWith(StringResources2.StringTable.GetMessageText(25222)) And Not MyName.Equals(StringResources2.StringTable.GetMessageText(28180)) Then
                            CallByName(ctl, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.Panel.BackColor)
                            CallByName(ctl, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.Panel.ForeColor)
                        End If
                        ' Child combo boxes are switched to flat style after their own skinning,
                        ' overriding whatever their branch set.
                        If TypeOf ctl Is ComboBox Then
                            DirectCast(ctl, ComboBox).FlatStyle = FlatStyle.Flat
                        End If
                    Next
                    ' The container takes panel colours under the same two conditions as its
                    ' children.
                    If Not CallByName(Item, StringResources2.StringTable.GetMessageText(29224), CallType.Get).ToString.StartsWith(StringResources2.StringTable.GetMessageText(25222)) AndAlso Not MyName.Equals(StringResources2.StringTable.GetMessageText(28180)) Then
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28080), CallType.Let, mythem.Panel.BackColor)
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.Panel.ForeColor)
                    End If
                Case StringResources2.StringTable.GetMessageText(28244)
                    If TypeOf Item Is ToolStrip Then
                        ' Real ToolStrip instances go to ApplyToolStripSkin; other types mapped to
                        ' this name only get toolstrip colours set by name.
                        ApplyToolStripSkin(Item)
                    Else
                        If Item.GetType.Name.ToUpper.StartsWith(StringResources2.StringTable.GetMessageText(29236).ToUpper) Then
                            CallByName(Item, StringResources2.StringTable.GetMessageText(28124), CallType.Let, mythem.Toolstrip.BackColor)
                            CallByName(Item, StringResources2.StringTable.GetMessageText(27666), CallType.Let, mythem.Toolstrip.ForeColor)
                        End If
                        CallByName(Item, StringResources2.StringTable.GetMessageText(28124), CallType.Let, mythem.Toolstrip.BackColor)
                    End If
                Case Else
                    ' Fallback for unmatched types: non-forms whose named property doesn't fit
                    ' pattern 29258 get text-box colours. The cast fails for non-controls, and
                    ' that error is ignored.
                    If (Not TypeOf Item Is Form) And Not (CallByName(Item, StringResources2.StringTable.GetMessageText(29224), CallType.Get) Like StringResources2.StringTable.GetMessageText(29258)) Then
                        Try
                            DirectCast(Item, Control).BackColor = mythem.TextBox.BackColor.Value
                            CallByName(Item, StringResources2.StringTable.GetMessageText(28102), CallType.Let, mythem.TextBox.ForeColor)
                        Catch ex As Exception
                        End Try
                    End If
            End Select

            ' The count is checked before the loop. Each child is skinned with HandleBorder and
            ' Reskinning both False, so nested forms neither draw a border nor skip the size
            ' growth.
            If CallByName(CallByName(Item, StringResources2.StringTable.GetMessageText(27286), CallType.Get), StringResources2.StringTable.GetMessageText(29330), CallType.Get) > 0 Then
                For Each ctl As Object In CallByName(Item, StringResources2.StringTable.GetMessageText(27286), CallType.Get)
                    SkinFormPlain(ctl, False, False, False)
                Next
            End If

            If TypeOf Item Is Form Then
                ' The first ucsizerpanel or ucTopPanel2 found among the form's controls turns off
                ' border drawing and ends the search.
                For Each d As Control In CallByName(Item, StringResources2.StringTable.GetMessageText(27632), CallType.Get)
                    If TypeOf d Is ucsizerpanel Then
                        HandleBorder = False
                        Exit For
                    ElseIf TypeOf d Is ucTopPanel2 Then
                        HandleBorder = False
                        Exit For
                    End If
                Next
                ' DoformBorder runs only when border handling is still on and the form has a
                ' visible border style.
                If HandleBorder And DirectCast(Item, Form).FormBorderStyle <> FormBorderStyle.None Then
                    DoformBorder(DirectCast(Item, Form), bResizeable)
                End If
                ' Balances the SuspendLayout made at the start, with True so pending layout runs
                ' now.
                DirectCast(Item, Form).ResumeLayout(True)
            End If

            If TypeOf Item Is Form Then
                MyBorderstyle = DirectCast(Item, Form).FormBorderStyle
                ' The border style is switched to FixedDialog and back, with DoEvents in between,
                ' so the window frame is rebuilt with the new settings. DoEvents also lets queued
                ' events run in the middle of skinning.
                DirectCast(Item, Form).FormBorderStyle = FormBorderStyle.FixedDialog
                Application.DoEvents()
                DirectCast(Item, Form).FormBorderStyle = MyBorderstyle
                DirectCast(Item, Form).Refresh()
                DirectCast(Item, Form).Activate()
                Application.DoEvents()
                ' Each handler is removed before being added again, so a form skinned many times
                ' keeps one Paint and one Resize subscription.
                RemoveHandler DirectCast(Item, Form).Paint, AddressOf SkinnedForm_Paint
                AddHandler DirectCast(Item, Form).Paint, AddressOf SkinnedForm_Paint
                RemoveHandler DirectCast(Item, Form).Resize, AddressOf SkinnedForm_Resize
                AddHandler DirectCast(Item, Form).Resize, AddressOf SkinnedForm_Resize
                ' Passing 0 releases the painting lock taken with the form handle at the start.
                Helpers2.SkinModule.LockWindowUpdate(0)
            End If
        Catch ex As Exception

        End Try

        If Existing IsNot Nothing Then
            If TypeOf Item Is Form Then
                ' The saved location is restored only when the named property reads True; for
                ' non-forms Existing is still Nothing, so nothing moves.
                If CallByName(Item, StringResources2.StringTable.GetMessageText(29344), CallType.Get) = True Then
                    DirectCast(Item, Form).Location = CType(Existing, Point)
                End If
            End If
        End If
    End Sub
#End Region
End Class
End Namespace
