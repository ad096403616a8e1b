' Builds and shows a themed modal message box that takes the standard MessageBoxButtons,
' MessageBoxIcon and MessageBoxDefaultButton values and returns a DialogResult. Show creates the
' form, trims overlong text, binds the form to itself, then calls ConfigureButtons and
' ConfigureIcon before choosing colours according to the owner and showing the form modally.
' ConfigureButtons records in SelectedIndex how many buttons it revealed and stores the requested
' default in DefaultButton. FocusDefaultButton later reads both values to focus one visible button
' and then makes the form fully opaque. Clicked links in the message are passed to Process.Start.
Imports WelroDex.NewLook.Colours

Namespace WelroDex.MessageBox
Partial Public Module modMessageBox

    Partial Private Class MessageBoxHost

        Partial Public Class MessageBoxForm
            Inherits Form

            ''' <summary>
            ''' Requested default button, stored by ConfigureButtons and read by FocusDefaultButton
            ''' when it picks the button to focus.
            ''' </summary>
            Private DefaultButton As MessageBoxDefaultButton
            ''' <summary>
            ''' Number of buttons ConfigureButtons makes visible (1, 2 or 3); FocusDefaultButton
            ''' uses it as the upper limit for the focus position.
            ''' </summary>
            Private SelectedIndex As Integer
            Private Caption As String
            Private MessageBody As String

            ''' <summary>
            ''' Buttons fill from the right: one button uses TertiaryButton, two use SecondButton
            ''' and TertiaryButton, and three use all of them. For each case SelectedIndex is set to
            ''' that count. Where a cancel-like result exists, it is assigned to CancelButton so Esc
            ''' returns it. AbortRetryIgnore and YesNo assign no CancelButton and hide the control
            ''' box instead.
            ''' </summary>
            Private Shared Sub ConfigureButtons(form As MessageBoxForm, buttons As MessageBoxButtons, defaultSelection As MessageBoxDefaultButton)
                Select Case buttons
                    Case MessageBoxButtons.OK
                        ' Any value not listed below falls to Case Else, which builds the same
                        ' single OK button.
                        form.SelectedIndex = 1
                        form.TertiaryButton.Visible = True
                        SetButtonHighlight(form.TertiaryButton, True)
                        form.TertiaryButton.InvertBorder = True
                        form.TertiaryButton.Text = form.GetButtonText(ButtonTextId.OK)
                        form.TertiaryButton.DialogResult = DialogResult.OK
                        form.CancelButton = form.TertiaryButton
                    Case MessageBoxButtons.OKCancel
                        form.SelectedIndex = 2
                        form.SecondButton.Visible = True
                        form.SecondButton.Style = NewButton.NewButtonStyle.CANCEL
                        form.SecondButton.Text = form.GetButtonText(ButtonTextId.Cancel)
                        form.SecondButton.InvertBorder = True
                        form.SecondButton.DialogResult = DialogResult.Cancel
                        form.TertiaryButton.Visible = True
                        form.TertiaryButton.Text = form.GetButtonText(ButtonTextId.OK)
                        SetButtonHighlight(form.TertiaryButton, True)
                        form.TertiaryButton.InvertBorder = True
                        form.TertiaryButton.DialogResult = DialogResult.OK
                        form.CancelButton = form.SecondButton
                    Case MessageBoxButtons.AbortRetryIgnore
                        form.SelectedIndex = 3
                        form.FirstButton.Visible = True
                        form.FirstButton.Text = form.GetButtonText(ButtonTextId.Abort)
                        form.FirstButton.Style = NewButton.NewButtonStyle.CANCEL
                        form.FirstButton.InvertBorder = True
                        form.FirstButton.DialogResult = DialogResult.Abort
                        form.SecondButton.Visible = True
                        form.SecondButton.Text = form.GetButtonText(ButtonTextId.Retry)
                        form.SecondButton.DialogResult = DialogResult.Retry
                        SetButtonHighlight(form.SecondButton, True)
                        form.SecondButton.InvertBorder = True
                        form.TertiaryButton.Visible = True
                        form.TertiaryButton.InvertBorder = True
                        form.TertiaryButton.Text = form.GetButtonText(ButtonTextId.Ignore)
                        form.TertiaryButton.DialogResult = DialogResult.Ignore
                        ' With no cancel-style result in this set, the control box is hidden, so
                        ' the dialog can only be closed through one of the three buttons.
                        form.ControlBox = False
                    Case MessageBoxButtons.YesNoCancel
                        form.SelectedIndex = 3
                        form.FirstButton.Visible = True
                        form.FirstButton.InvertBorder = True
                        form.FirstButton.Text = form.GetButtonText(ButtonTextId.Yes)
                        form.FirstButton.DialogResult = DialogResult.Yes
                        form.SecondButton.Visible = True
                        form.SecondButton.InvertBorder = True
                        form.SecondButton.Text = form.GetButtonText(ButtonTextId.No)
                        form.SecondButton.DialogResult = DialogResult.No
                        form.TertiaryButton.Visible = True
                        form.TertiaryButton.Text = form.GetButtonText(ButtonTextId.Cancel)
                        form.TertiaryButton.InvertBorder = True
                        form.TertiaryButton.Style = NewButton.NewButtonStyle.CANCEL
                        form.TertiaryButton.DialogResult = DialogResult.Cancel
                        form.CancelButton = form.TertiaryButton
                    Case MessageBoxButtons.YesNo
                        form.SelectedIndex = 2
                        form.SecondButton.Visible = True
                        form.SecondButton.Text = form.GetButtonText(ButtonTextId.Yes)
                        form.SecondButton.InvertBorder = True
                        form.SecondButton.DialogResult = DialogResult.Yes
                        form.TertiaryButton.Visible = True
                        form.TertiaryButton.Text = form.GetButtonText(ButtonTextId.No)
                        form.TertiaryButton.InvertBorder = True
                        form.TertiaryButton.DialogResult = DialogResult.No
                        ' Yes/No has no cancel result, so the control box is hidden here as well.
                        form.ControlBox = False
                    Case MessageBoxButtons.RetryCancel
                        form.SelectedIndex = 2
                        form.SecondButton.Visible = True
                        form.SecondButton.Text = form.GetButtonText(ButtonTextId.Cancel)
                        form.SecondButton.InvertBorder = True
                        form.SecondButton.Style = NewButton.NewButtonStyle.CANCEL
                        form.SecondButton.DialogResult = DialogResult.Cancel
                        form.TertiaryButton.Visible = True
                        form.TertiaryButton.Text = form.GetButtonText(ButtonTextId.Retry)
                        SetButtonHighlight(form.TertiaryButton, True)
                        form.TertiaryButton.InvertBorder = True
                        form.TertiaryButton.DialogResult = DialogResult.Retry
                        form.CancelButton = form.SecondButton
                    Case Else
                        form.SelectedIndex = 1
                        form.TertiaryButton.Visible = True
                        SetButtonHighlight(form.TertiaryButton, True)
                        form.TertiaryButton.InvertBorder = True
                        form.TertiaryButton.Text = form.GetButtonText(ButtonTextId.OK)
                        form.TertiaryButton.DialogResult = DialogResult.OK
                        form.CancelButton = form.TertiaryButton
                End Select

                '/////////////////////////////////////////////////////////////////////
                ' Select which button will be default button.
                '/////////////////////////////////////////////////////////////////////
                form.DefaultButton = defaultSelection
            End Sub

            ''' <summary>
            ''' Maps Button1 to Button3 onto positions 1 to 3 and clamps the position to
            ''' SelectedIndex. It then builds a list of the visible buttons in First, Second,
            ''' Tertiary order and focuses the entry at that position. Example: OKCancel with
            ''' Button3 gives a position of 3, clamped to 2. The list is [SecondButton,
            ''' TertiaryButton], so index 1 focuses the OK button.
            ''' </summary>
            Private Sub FocusDefaultButton(sender As Object, e As EventArgs)
                Dim currentFocus As Integer = 1

                Select Case DefaultButton
                    Case MessageBoxDefaultButton.Button1
                        currentFocus = 1
                    Case MessageBoxDefaultButton.Button2
                        currentFocus = 2
                    Case MessageBoxDefaultButton.Button3
                        currentFocus = 3
                    Case Else
                        currentFocus = 1
                End Select

                ' Clamping keeps the list index in range when the default asks for a button the
                ' chosen layout does not show.
                If currentFocus > SelectedIndex Then currentFocus = SelectedIndex

                Dim buttonsList = New List(Of Button)()

                If FirstButton.Visible Then buttonsList.Add(FirstButton)
                If SecondButton.Visible Then buttonsList.Add(SecondButton)
                If TertiaryButton.Visible Then buttonsList.Add(TertiaryButton)

                buttonsList(currentFocus - 1).Focus()
                ' Opacity is raised to 1 only after focus has been placed.
                Me.Opacity = 1
            End Sub

            ''' <summary>
            ''' Shows the wait cursor while Process.Start opens the clicked link text. If Start
            ''' throws, the exception is rethrown to the caller, and the Finally block still
            ''' restores the default cursor.
            ''' </summary>
            Private Sub OnLinkClicked(sender As Object, e As LinkClickedEventArgs)
                Try
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    Process.Start(e.LinkText)
                Catch ex As Exception
                    Throw
                Finally
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                End Try
            End Sub

            ''' <summary>
            ''' Plain wrapper over the Caption field, so the dialog's binding source can reach the
            ''' caption as a property.
            ''' </summary>
            Public Property CaptionText As String
                Get
                    Return Caption
                End Get
                Set(value As String)
                    Caption = value
                End Set
            End Property

            ''' <summary>
            ''' Plain wrapper over the MessageBody field; Show sets it before the binding source is
            ''' pointed at the dialog.
            ''' </summary>
            Public Property MessageText As String
                Get
                    Return MessageBody
                End Get
                Set(value As String)
                    MessageBody = value
                End Set
            End Property

            ''' <summary>
            ''' Displays the specified message.
            ''' </summary>
            ''' <param name="owner">Window that own of this message</param>
            ''' <param name="text">Message text</param>
            ''' <param name="caption">Message caption title</param>
            ''' <param name="buttons">Dialog box Buttons</param>
            ''' <param name="icon">Message box icon to display</param>
            ''' <param name="defaultButton">Message box default button</param>
            Public Overloads Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
                ' The Using block disposes the form on every return path below, including the
                ' early return when there is no owner.
                Using dialog As New MessageBoxForm
                dialog.ShowInTaskbar = False
                dialog.Padding = New Padding(5)

                ' An empty or null caption is replaced by message-table entry 4832, and that entry
                ' is also appended to whatever caption is used.
                If String.IsNullOrEmpty(caption) Then caption = StringTable.StringTable.GetMessageText(4832)
                dialog.CaptionText = caption & StringTable.StringTable.GetMessageText(4832)

                If text IsNot Nothing Then
                    ' Text of 32001 characters or more is cut to its first 31985 characters, and
                    ' message text 1056926 is appended. Example: 40000 characters become 31985
                    ' characters plus that suffix. Null text skips this check and is stored
                    ' unchanged.
                    If text.Length >= 32001 Then
                        text = text.Substring(0, 31985)
                        text = text & GetText(1056926)
                    End If
                End If

                dialog.MessageText = text
                ' The binding source points at the dialog itself, after MessageText is set, so
                ' bound controls can read CaptionText and MessageText from it.
                dialog.MessageBindingSource.DataSource = dialog

                ' Buttons are configured before the icon and fonts, and before any ShowDialog call
                ' below, so SelectedIndex and DefaultButton are set before FocusDefaultButton can
                ' read them.
                ConfigureButtons(dialog, buttons, defaultButton)
                ConfigureIcon(dialog, icon)

                ' EnsureMontserratFont is called on the shared heading font before MessageText2 is
                ' given that font and the rebrand colours.
                AppSettings.ControlHelpers.EnsureMontserratFont(MessageBoxHost.HeadingFont)
                dialog.MessageText2.Font = MessageBoxHost.HeadingFont
                dialog.MessageText2.BackColor = GetRebrandBackground()
                dialog.MessageText2.ForeColor = modNewLookColours.REBRAND_FG
                ' The form's Text, which is its window title, is set to the same possibly trimmed
                ' message text.
                dialog.Text = text
                ShowFormOwned(dialog, owner)

                ' With no owner, the dialog is made top-most, made 15 pixels taller and given the
                ' rebrand colours, then shown modally without a parent.
                If owner Is Nothing Then
                    dialog.ControlBox = False
                    dialog.TopMost = True
                    dialog.Height = dialog.Height + 15
                    dialog.BackColor = GetRebrandBackground()
                    dialog.ForeColor = modNewLookColours.REBRAND_FG
                    Return dialog.ShowDialog()
                End If

                dialog.ControlBox = False
                ' Only an owner that is a Form can be recoloured; other IWin32Window owners go
                ' straight to the final ShowDialog.
                Dim ownerForm As Form = TryCast(owner, Form)

                If ownerForm IsNot Nothing Then
                    ' A white owner form is switched to the grid alternate-row colour while the
                    ' dialog is open. After the dialog closes, the owner is given the rebrand
                    ' background and foreground, and the result is returned. In this path the
                    ' dialog's own colours are not set here.
                    If ownerForm.BackColor = Color.White Then
                        ownerForm.BackColor = GetGridAltRowColor()
                        Dim result As DialogResult = dialog.ShowDialog(owner)
                        ownerForm.BackColor = Color.White
                        ownerForm.BackColor = GetRebrandBackground()
                        ownerForm.ForeColor = modNewLookColours.REBRAND_FG
                        Return result
                    End If
                End If

                ' Remaining cases, where the owner is not a white Form, give the dialog the
                ' rebrand colours and show it modally over the owner.
                dialog.BackColor = GetRebrandBackground()
                dialog.ForeColor = modNewLookColours.REBRAND_FG
                Return dialog.ShowDialog(owner)
                End Using
            End Function

        End Class
    End Class

End Module
End Namespace
