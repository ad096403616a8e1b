' Builds a borderless message dialog: a custom title bar docked on top, a panel holding an icon
' and a read-only rich text box, and three hidden buttons at the bottom right that all close the
' dialog with OK. The constructor runs InitializeComponent, which creates every control, suspends
' initialization and layout, configures each control, adds it to its parent and then resumes. The
' message text and a property of the form itself are both bound to one BindingSource, so the
' object assigned as its data source supplies what is shown. The shared helpers below either
' forward a single property set to a static member elsewhere or cast the target and assign
' directly, so the setup code can pass controls around as Object.
Namespace WelroDex.MessageBox
    Partial Public Module modMessageBox
        Partial Private Class MessageBoxHost
            Partial Public Class MessageBoxForm
                Inherits Form

                ''' <summary>
                ''' Owns MessageBindingSource, which is created with this container, so disposing
                ''' the container also disposes the binding source.
                ''' </summary>
                Private _components As System.ComponentModel.IContainer
                ''' <summary>
                ''' Data source for both bindings made in InitializeComponent. It starts with no
                ''' DataSource, so the bound text and the bound form property get their values only
                ''' once one is supplied.
                ''' </summary>
                Private MessageBindingSource As System.Windows.Forms.BindingSource
                ''' <summary>
                ''' All three buttons start hidden and return DialogResult.OK.
                ''' </summary>
                Private TertiaryButton As NewButton
                Private SecondButton As NewButton
                ''' <summary>
                ''' The buttons sit at x = 16, 118 and 220, each 96 wide, which leaves 6 px gaps (16
                ''' + 96 + 6 = 118) and ends at 316 inside the 331 px client width. At y = 149 with
                ''' height 33 they end 16 px above the 198 px bottom. Bottom-right anchoring keeps
                ''' this spacing when the form is enlarged.
                ''' </summary>
                Private FirstButton As NewButton
                ''' <summary>
                ''' Read-only, borderless and vertically scrollable. It is anchored on all four
                ''' sides inside the content panel, so it grows with the form while the 32x32 icon
                ''' at (15,19) stays fixed to its left. Its binding has formatting on and updates on
                ''' property change, and clicks on detected links go to OnLinkClicked.
                ''' </summary>
                Private MessageText2 As System.Windows.Forms.RichTextBox
                ''' <summary>
                ''' Docked to the top at 65 px tall, with rounded corners and no icon. Resizable is
                ''' assigned twice during setup, and the later True is the value it keeps.
                ''' </summary>
                Private _titleBar As NewTitleBar
                Private IconBox As System.Windows.Forms.PictureBox
                ''' <summary>
                ''' Starts at (3,67), just below the title bar, at 325x65 and is anchored on all
                ''' sides. It parents IconBox and MessageText2, so their positions are relative to
                ''' the panel rather than to the form.
                ''' </summary>
                Private _contentPanel As System.Windows.Forms.Panel

                ''' <summary>
                ''' Every control is created before the BeginInit and SuspendLayout calls, and the
                ''' matching EndInit and ResumeLayout calls come only after all properties and
                ''' children are set, so layout runs once at the end. With no border, form size
                ''' equals client size, and the 331x198 minimum equals the starting size, so the
                ''' form can grow but never shrink. Opacity starts at 0, so the form stays invisible
                ''' until something raises it, and FocusDefaultButton runs on Shown.
                ''' </summary>
                Public Sub New()
                    InitializeComponent()
                End Sub

                Private Sub InitializeComponent()
                    Me.Padding = New System.Windows.Forms.Padding(3)
                    Me._components = New System.ComponentModel.Container
                    Me.FirstButton = New NewButton()
                    Me.MessageText2 = New System.Windows.Forms.RichTextBox
                    Me.MessageBindingSource = New System.Windows.Forms.BindingSource(Me._components)
                    Me._contentPanel = New System.Windows.Forms.Panel()
                    Me.IconBox = New System.Windows.Forms.PictureBox
                    Me.SecondButton = New NewButton()
                    Me.TertiaryButton = New NewButton()
                    Me._titleBar = New NewTitleBar(True)
                    BeginInitControl(Me.MessageBindingSource)
                    SuspendBodyLayout(Me._contentPanel)
                    CType(Me.IconBox, System.ComponentModel.ISupportInitialize).BeginInit()
                    SuspendTitleLayout(Me)
                    Me.KeyPreview = True
                    BringControlToFront(Me)
                    '
                    ' _titleBar
                    '
                    Me._titleBar.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
                    SetTitleBarControlBoxColor(Me._titleBar, System.Drawing.Color.DarkGray)
                    Me._titleBar.Dock = DockStyle.Top
                    SetTitleBarHighlightColor(Me._titleBar, GetDarkGrayColor())
                    SetTitleBarHighlightOnClick(Me._titleBar, True)
                    Me._titleBar.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
                    SetTitleBarIconVisible(Me._titleBar, NewTitleBar.ICON_VISIBLE.No)
                    SetControlLocation(Me._titleBar, New System.Drawing.Point(3, 3))
                    Me._titleBar.Name = CStr(GetText(443304))
                    Me._titleBar.Resizable = False
                    Me._titleBar.RoundedCorners = True
                    Me._titleBar.Size = New System.Drawing.Size(325, 65)
                    SetControlTabIndex(Me._titleBar, 61)
                    Me._titleBar.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
                    Me._titleBar.TitleVisible = True
                    Me._titleBar.Resizable = True
                    '
                    ' FirstButton
                    '
                    Me.FirstButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
                    Me.FirstButton.BackColor = GetTransparentColor()
                    Me.FirstButton.Cursor = Global.AppSettings.ControlHelpers.GetHandCursor()
                    Me.FirstButton.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.FirstButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                    SetControlFont(Me.FirstButton, New Font(CStr(GetText(35298)), 9.749999!, System.Drawing.FontStyle.Bold))
                    SetButtonHighlight(Me.FirstButton, False)
                    Me.FirstButton.InvertBorder = False
                    SetControlLocation(Me.FirstButton, New System.Drawing.Point(16, 149))
                    SetControlName(Me.FirstButton, Global.StringTable.StringTable.GetMessageText(1015506))
                    SetButtonInactiveTextColour(Me.FirstButton, GetTransparentColor())
                    Me.FirstButton.Size = New System.Drawing.Size(96, 33)
                    SetButtonStyle(Me.FirstButton, NewButton.NewButtonStyle.NORMAL)
                    SetControlTabIndex(Me.FirstButton, 2)
                    Me.FirstButton.Text = Global.StringTable.StringTable.GetMessageText(16086)
                    SetButtonVisualStyleBackColor(Me.FirstButton, True)
                    SetButtonVeryRound(Me.FirstButton, False)
                    Me.FirstButton.Visible = False
                    '
                    ' MessageText2
                    '
                    Me.MessageText2.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
                    Me.MessageText2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
                    Me.MessageText2.BackColor = GetWhiteColor()
                    SetRichTextForeColor(Me.MessageText2, System.Drawing.Color.Black)
                    SetTextBoxBorderStyle(Me.MessageText2, System.Windows.Forms.BorderStyle.None)
                    AddControlBinding(GetControlDataBindings(Me.MessageText2), New System.Windows.Forms.Binding(Global.StringTable.StringTable.GetMessageText(32438), Me.MessageBindingSource, Global.StringTable.StringTable.GetMessageText(1015524), True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
                    SetControlLocation(Me.MessageText2, New System.Drawing.Point(60, 26))
                    SetControlMargin(Me.MessageText2, New System.Windows.Forms.Padding(0))
                    SetControlName(Me.MessageText2, GetText(1015550))
                    Me.MessageText2.ReadOnly = True
                    Me.MessageText2.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
                    Me.MessageText2.Size = New System.Drawing.Size(232, 36)
                    Me.MessageText2.TabIndex = 0
                    SetRichTextText(Me.MessageText2, GetText(1015590))
                    AddRichTextLinkClickedHandler(Me.MessageText2, New System.Windows.Forms.LinkClickedEventHandler(AddressOf OnLinkClicked))
                    '
                    ' _contentPanel
                    '
                    SetControlAnchor(Me._contentPanel, AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
                    Me._contentPanel.BackColor = GetTransparentColor()
                    AddChildControl(GetControlControls(Me._contentPanel), Me.IconBox)
                    AddChildControl(Me._contentPanel.Controls, Me.MessageText2)
                    Me._contentPanel.Location = New System.Drawing.Point(3, 67)
                    SetControlName(Me._contentPanel, Global.StringTable.StringTable.GetMessageText(1015612))
                    SetControlSize(Me._contentPanel, New System.Drawing.Size(325, 65))
                    SetControlTabIndex(Me._contentPanel, 1)
                    '
                    ' IconBox
                    '
                    Me.IconBox.BackColor = System.Drawing.Color.Transparent
                    SetControlLocation(Me.IconBox, New System.Drawing.Point(15, 19))
                    SetControlName(Me.IconBox, GetText(1015628))
                    SetControlSize(Me.IconBox, New System.Drawing.Size(32, 32))
                    Me.IconBox.TabIndex = 8
                    SetPictureBoxTabStop(Me.IconBox, False)
                    '
                    ' SecondButton
                    '
                    SetControlAnchor(Me.SecondButton, System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
                    Me.SecondButton.BackColor = System.Drawing.Color.Transparent
                    SetButtonCursor(Me.SecondButton, GetSystemHandCursor())
                    SetButtonDialogResult(Me.SecondButton, System.Windows.Forms.DialogResult.OK)
                    SetButtonFlatStyle(Me.SecondButton, System.Windows.Forms.FlatStyle.Flat)
                    SetControlFont(Me.SecondButton, New Font(CStr(GetText(35298)), 9.749999!, System.Drawing.FontStyle.Bold))
                    SetButtonHighlight(Me.SecondButton, False)
                    SetButtonInvertBorder(Me.SecondButton, False)
                    SetControlLocation(Me.SecondButton, New System.Drawing.Point(118, 149))
                    SetControlName(Me.SecondButton, GetText(1015666))
                    SetButtonInactiveTextColour(Me.SecondButton, GetTransparentColor())
                    SetControlSize(Me.SecondButton, New System.Drawing.Size(96, 33))
                    SetButtonStyle(Me.SecondButton, NewButton.NewButtonStyle.NORMAL)
                    SetControlTabIndex(Me.SecondButton, 3)
                    Me.SecondButton.Text = Global.StringTable.StringTable.GetMessageText(16086)
                    Me.SecondButton.UseVisualStyleBackColor = True
                    SetButtonVeryRound(Me.SecondButton, False)
                    SetControlVisible(Me.SecondButton, False)
                    '
                    ' TertiaryButton
                    '
                    SetControlAnchor(Me.TertiaryButton, System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
                    SetButtonBackColor(Me.TertiaryButton, System.Drawing.Color.Transparent)
                    SetButtonCursor(Me.TertiaryButton, GetSystemHandCursor())
                    SetButtonDialogResult(Me.TertiaryButton, System.Windows.Forms.DialogResult.OK)
                    Me.TertiaryButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                    Me.TertiaryButton.Font = New Font(CStr(GetText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
                    SetButtonHighlight(Me.TertiaryButton, False)
                    Me.TertiaryButton.InvertBorder = False
                    SetControlLocation(Me.TertiaryButton, New System.Drawing.Point(220, 149))
                    SetControlName(Me.TertiaryButton, GetText(1015684))
                    Me.TertiaryButton.OverrideInactiveTextColour = GetTransparentColor()
                    Me.TertiaryButton.Size = New System.Drawing.Size(96, 33)
                    Me.TertiaryButton.Style = NewButton.NewButtonStyle.NORMAL
                    Me.TertiaryButton.TabIndex = 0
                    Me.TertiaryButton.Text = CStr(GetText(16086))
                    Me.TertiaryButton.UseVisualStyleBackColor = True
                    Me.TertiaryButton.VeryRound = False
                    SetControlVisible(Me.TertiaryButton, False)
                    '
                    ' MessageBoxForm
                    '
                    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
                    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
                    Me.ClientSize = New System.Drawing.Size(331, 198)
                    SetFormBackColor(Me, GetWhiteColor())
                    Me.Controls.Add(Me._titleBar)
                    AddChildControl(Me.Controls, Me.TertiaryButton)
                    AddChildControl(Me.Controls, Me.SecondButton)
                    Me.Controls.Add(Me._contentPanel)
                    Me.Controls.Add(Me.FirstButton)
                    AddControlBinding(GetFormDataBindings(Me), New System.Windows.Forms.Binding(CStr(GetText(32438)), Me.MessageBindingSource, CStr(GetText(1015702)), True))
                    SetControlDoubleBuffered(Me, True)
                    Me.Opacity = 0
                    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
                    Me.MaximizeBox = False
                    SetFormMinimizeBox(Me, False)
                    SetFormMinimumSize(Me, New System.Drawing.Size(331, 198))
                    SetFormName(Me, GetText(1015728))
                    Me.ShowIcon = False
                    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
                    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
                    SetFormText(Me, GetText(1015776))
                    AddHandler Me.Shown, AddressOf FocusDefaultButton
                    EndInitControl(Me.MessageBindingSource)
                    ResumeControlLayout(Me._contentPanel, False)
                    EndInitControl(Me.IconBox)
                    Me.ResumeLayout(False)
                    PerformControlLayout(Me)

                End Sub

                ''' <summary>
                ''' Declared WithEvents, so a handler declared with Handles on its Tick event
                ''' attaches whenever a timer is assigned. InitializeComponent does not create one.
                ''' </summary>
                Private WithEvents BringToFrontTimer As System.Windows.Forms.Timer

                ''' <summary>
                ''' Returns Object. Callers wrap it in CStr for font families and button text, while
                ''' SetFormName and SetRichTextText use DirectCast, which requires the value to
                ''' already be a String or Nothing.
                ''' </summary>
                Friend Shared Function GetText(ByVal id As Integer) As Object
                    Return Global.StringTable.StringTable.GetMessageText(id)
                End Function

                ''' <summary>
                ''' This and the other forwarders through SetTitleBarIconVisible pass their Object
                ''' arguments straight to shared members of other types, so any type checking
                ''' happens in those members.
                ''' </summary>
                Friend Shared Sub AddChildControl(ByVal collection As Object, ByVal child As Object)
                    Global.WelroDex.frmMultiSiteTimeSheets.AddChildControl(collection, child)
                End Sub

                Friend Shared Sub BeginInitControl(ByVal target As Object)
                    Global.WelroDex.frmNewLookImportAccruals.BeginInitControl(target)
                End Sub

                Friend Shared Sub BringControlToFront(ByVal control As Object)
                    Global.Availability.Dialogs.AvailabilityForm.BringControlToFront(control)
                End Sub

                Friend Shared Function GetControlControls(ByVal target As Object) As Object
                    Return Global.App.RosterSelection.DayGroupForm.GetControlControls(target)
                End Function

                Friend Shared Function GetTransparentColor() As Color
                    Return Global.WelroDex.frmLorvoNoConfig.GetTransparentColor()
                End Function

                Friend Shared Function GetWhiteColor() As Color
                    Return Global.RosterPrinting2.RosterPrintHelper.GetWhiteColor()
                End Function

                Friend Shared Sub PerformControlLayout(ByVal target As Object)
                    Global.WelroDex.frmSMSSend.PerformControlLayout(target)
                End Sub

                ''' <summary>
                ''' InitializeComponent passes False here for the content panel and then calls
                ''' PerformControlLayout on the form, so layout is computed once for the whole tree.
                ''' </summary>
                Friend Shared Sub ResumeControlLayout(ByVal target As Object, ByVal performLayout As Boolean)
                    Global.WelroDex.frmMultiSiteTimeSheets.ResumeControlLayout(target, performLayout)
                End Sub

                Friend Shared Sub SetButtonBackColor(ByVal target As Object, ByVal value As Color)
                    Global.App.RosterSelection.DayGroupForm.SetButtonBackColor(target, value)
                End Sub

                Friend Shared Sub SetButtonFlatStyle(ByVal target As Object, ByVal value As FlatStyle)
                    Global.App.RosterSelection.DayGroupForm.SetButtonFlatStyle(target, value)
                End Sub

                Friend Shared Sub SetButtonHighlight(ByVal a As Object, ByVal value As Boolean)
                    Global.WelroDex.frmNewLookSettingsLeave.SetButtonHighlight(a, value)
                End Sub

                Friend Shared Sub SetButtonInactiveTextColour(ByVal a As Object, ByVal value As Color)
                    Global.WelroDex.frmNewLookSettingsLeave.SetButtonInactiveTextColour(a, value)
                End Sub

                Friend Shared Sub SetButtonInvertBorder(ByVal target As Object, ByVal value As Boolean)
                    Global.App.RosterSelection.DayGroupForm.SetButtonInvertBorder(target, value)
                End Sub

                Friend Shared Sub SetButtonStyle(ByVal target As Object, ByVal value As NewButton.NewButtonStyle)
                    Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetButtonStyle(target, value)
                End Sub

                Friend Shared Sub SetButtonVeryRound(ByVal target As Object, ByVal value As Boolean)
                    Global.App.RosterSelection.DayGroupForm.SetButtonVeryRound(target, value)
                End Sub

                Friend Shared Sub SetControlAnchor(ByVal control As Object, ByVal anchor As AnchorStyles)
                    Global.WelroDex.Xero.modXero.SetControlAnchor(control, anchor)
                End Sub

                Friend Shared Sub SetControlDoubleBuffered(ByVal target As Object, ByVal value As Boolean)
                    Global.WelroDex.frmMultiSiteTimeSheets.SetControlDoubleBuffered(target, value)
                End Sub

                Friend Shared Sub SetControlFont(ByVal target As Object, ByVal value As Object)
                    Global.App.RosterSelection.DayGroupForm.SetControlFont(target, value)
                End Sub

                Friend Shared Sub SetControlLocation(ByVal target As Object, ByVal value As Point)
                    Global.App.RosterSelection.DayGroupForm.SetControlLocation(target, value)
                End Sub

                Friend Shared Sub SetControlMargin(ByVal target As Object, ByVal value As Padding)
                    Global.App.RosterSelection.DayGroupForm.SetControlMargin(target, value)
                End Sub

                Friend Shared Sub SetControlName(ByVal control As Object, ByVal value As Object)
                    Global.WelroDex.frmImportAccruals.SetControlName(control, value)
                End Sub

                Friend Shared Sub SetControlSize(ByVal target As Object, ByVal value As Drawing.Size)
                    Global.App.RosterSelection.DayGroupForm.SetControlSize(target, value)
                End Sub

                Friend Shared Sub SetControlTabIndex(ByVal target As Object, ByVal value As Integer)
                    Global.App.RosterSelection.DayGroupForm.SetControlTabIndex(target, value)
                End Sub

                Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
                    Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
                End Sub

                Friend Shared Sub SetFormText(ByVal target As Object, ByVal value As Object)
                    Global.WelroDex.frmMultiSiteTimeSheets.SetFormText(target, value)
                End Sub

                Friend Shared Sub SetTextBoxBorderStyle(ByVal target As Object, ByVal value As BorderStyle)
                    Global.WelroDex.frmLorvoNoConfig.SetTextBoxBorderStyle(target, value)
                End Sub

                Friend Shared Sub SetTitleBarHighlightColor(ByVal target As Object, ByVal value As Color)
                    Global.App.RosterSelection.DayGroupForm.SetTitleBarHighlightColor(target, value)
                End Sub

                Friend Shared Sub SetTitleBarIconVisible(ByVal target As Object, ByVal value As NewTitleBar.ICON_VISIBLE)
                    Global.App.RosterSelection.DayGroupForm.SetTitleBarIconVisible(target, value)
                End Sub

                ''' <summary>
                ''' Both this and GetFormDataBindings cast to Control, so either works for any
                ''' control, including the form. A non-Control argument raises InvalidCastException.
                ''' </summary>
                Friend Shared Function GetControlDataBindings(ByVal target As Object) As Object
                    Return DirectCast(target, Control).DataBindings
                End Function

                Friend Shared Function GetFormDataBindings(ByVal target As Object) As Object
                    Return DirectCast(target, Control).DataBindings
                End Function

                ''' <summary>
                ''' The setters from here down cast and assign directly. DirectCast throws
                ''' InvalidCastException when the object is not the named type or a subclass of it;
                ''' for example, SetButtonDialogResult needs a Button.
                ''' </summary>
                Friend Shared Sub SetButtonCursor(ByVal target As Object, ByVal value As Object)
                    DirectCast(target, NewButton).Cursor = DirectCast(value, Cursor)
                End Sub

                Friend Shared Sub SetButtonDialogResult(ByVal target As Object, ByVal value As DialogResult)
                    DirectCast(target, Button).DialogResult = value
                End Sub

                Friend Shared Sub SetButtonVisualStyleBackColor(ByVal target As Object, ByVal value As Boolean)
                    DirectCast(target, ButtonBase).UseVisualStyleBackColor = value
                End Sub

                Friend Shared Sub SetFormBackColor(ByVal target As Object, ByVal value As Color)
                    DirectCast(target, Form).BackColor = value
                End Sub

                Friend Shared Sub SetFormMinimizeBox(ByVal target As Object, ByVal value As Boolean)
                    DirectCast(target, Form).MinimizeBox = value
                End Sub

                Friend Shared Sub SetFormMinimumSize(ByVal target As Object, ByVal value As Drawing.Size)
                    DirectCast(target, Form).MinimumSize = value
                End Sub

                ''' <summary>
                ''' Casts to Control rather than Form, so it can also name ordinary controls.
                ''' </summary>
                Friend Shared Sub SetFormName(ByVal target As Object, ByVal value As Object)
                    DirectCast(target, Control).Name = DirectCast(value, String)
                End Sub

                Friend Shared Sub SetPictureBoxTabStop(ByVal target As Object, ByVal value As Boolean)
                    DirectCast(target, PictureBox).TabStop = value
                End Sub

                Friend Shared Sub SetRichTextForeColor(ByVal target As Object, ByVal value As Color)
                    DirectCast(target, RichTextBox).ForeColor = value
                End Sub

                Friend Shared Sub SetRichTextText(ByVal target As Object, ByVal value As Object)
                    DirectCast(target, RichTextBox).Text = DirectCast(value, String)
                End Sub

                Friend Shared Sub SetTitleBarHighlightOnClick(ByVal target As Object, ByVal value As Boolean)
                    DirectCast(target, NewTitleBar).HighlightOnClick = value
                End Sub

                ''' <summary>
                ''' Supplies the title bar highlight colour set in InitializeComponent.
                ''' </summary>
                Friend Shared Function GetDarkGrayColor() As Color
                    Return Color.DarkGray
                End Function

                Friend Shared Function GetRebrandBackground() As Color
                    Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
                End Function
            End Class
        End Class
    End Module
End Namespace
