' Builds and runs a modal dialog in the style of the standard Windows message box, drawn from a
' form's own buttons, icon box and rich text box. Show is the entry point: it stores caption and
' body text through SetCaptionText and SetMessageText, binds the form to itself, then calls
' ConfigureButtons and ApplyIcon before showing the form and disposing it. ConfigureButtons fills
' the button slots from the right and records _buttonCount and DefaultButton. FocusDefaultButton
' later reads those two fields to choose which visible button gets focus, so it depends on
' ConfigureButtons having run first.
Namespace WelroDex.MessageBox
    Partial Public Module modMessageBox
        Partial Private Class ControlAccessors
            Partial Public Class ConfirmDialog
                Inherits Form
                Private FirstButton As Button
                Private Bindings As BindingSource
                Private MessageTextBox As RichTextBox
                Private IconPictureBox As PictureBox
                Private SecondButton As Button
                Private NoButton As Button
                ''' <summary>
                ''' Requested default button, stored by ConfigureButtons and read by
                ''' FocusDefaultButton; it is not applied anywhere else.
                ''' </summary>
                Private DefaultButton As MessageBoxDefaultButton
                ''' <summary>
                ''' Number of buttons made visible by ConfigureButtons (1 to 3); FocusDefaultButton
                ''' clamps its index to this value.
                ''' </summary>
                Private _buttonCount As Integer
                Private _captionText As String
                Private _bodyText As String

                ''' <summary>
                ''' Shows the system icon that matches iconType, or hides the picture box and lets
                ''' the message box take over its space.
                ''' </summary>
                Private Shared Sub ApplyIcon(ByVal dialog As ConfirmDialog, ByVal iconType As MessageBoxIcon)
                    Dim textBox As RichTextBox
                    dialog.IconPictureBox.SizeMode = PictureBoxSizeMode.Zoom
                    ' Reads the background colour from the current parent before the picture box
                    ' is moved onto the form, so this line must stay ahead of the reparenting.
                    dialog.IconPictureBox.BackColor = dialog.IconPictureBox.Parent.BackColor
                    dialog.IconPictureBox.Parent = dialog
                    dialog.IconPictureBox.BringToFront()
                    Select Case iconType
                        Case MessageBoxIcon.Hand
                            dialog.IconPictureBox.Image = SystemIcons.Error.ToBitmap()
                        Case MessageBoxIcon.Question
                            dialog.IconPictureBox.Image = SystemIcons.Question.ToBitmap()
                        Case MessageBoxIcon.Exclamation
                            dialog.IconPictureBox.Image = SystemIcons.Warning.ToBitmap()
                        Case MessageBoxIcon.Asterisk
                            dialog.IconPictureBox.Image = SystemIcons.Information.ToBitmap()
                        Case Else
                            ' Any other icon value, including None, hides the picture.
                            dialog.IconPictureBox.Visible = False
                            'change field to span
                            textBox = dialog.MessageTextBox
                            ' Moves the text box left and widens it by the icon width so its right
                            ' edge stays put, e.g. Left 60, Width 300 with a 48-wide icon becomes
                            ' Left 12, Width 348.
                            textBox.Left = textBox.Left - dialog.IconPictureBox.Width
                            textBox.Width = textBox.Width + dialog.IconPictureBox.Width
                    End Select
                End Sub

                ''' <summary>
                ''' Buttons are filled from the right: NoButton is always the rightmost visible
                ''' slot, SecondButton is added for two choices and FirstButton only for three. So
                ''' NoButton may carry OK, Cancel, Ignore or No depending on the set.
                ''' </summary>
                Private Shared Sub ConfigureButtons(ByVal dialog As ConfirmDialog, ByVal buttonSet As MessageBoxButtons, ByVal defaultChoice As MessageBoxDefaultButton)
                    Select Case buttonSet
                        Case MessageBoxButtons.OK
                            dialog._buttonCount = 1
                            dialog.NoButton.Visible = True
                            dialog.NoButton.Text = dialog.GetButtonText(DialogArgs.OK)
                            dialog.NoButton.DialogResult = DialogResult.OK
                            dialog.CancelButton = dialog.NoButton
                        Case MessageBoxButtons.OKCancel
                            dialog._buttonCount = 2
                            dialog.SecondButton.Visible = True
                            dialog.SecondButton.Text = dialog.GetButtonText(DialogArgs.OK)
                            dialog.SecondButton.DialogResult = DialogResult.OK
                            dialog.NoButton.Visible = True
                            dialog.NoButton.Text = dialog.GetButtonText(DialogArgs.Cancel)
                            dialog.NoButton.DialogResult = DialogResult.Cancel
                            dialog.CancelButton = dialog.NoButton
                        Case MessageBoxButtons.AbortRetryIgnore
                            dialog._buttonCount = 3
                            dialog.FirstButton.Visible = True
                            dialog.FirstButton.Text = dialog.GetButtonText(DialogArgs.Abort)
                            dialog.FirstButton.DialogResult = DialogResult.Abort
                            dialog.SecondButton.Visible = True
                            dialog.SecondButton.Text = dialog.GetButtonText(DialogArgs.Retry)
                            dialog.SecondButton.DialogResult = DialogResult.Retry
                            dialog.NoButton.Visible = True
                            dialog.NoButton.Text = dialog.GetButtonText(DialogArgs.Ignore)
                            dialog.NoButton.DialogResult = DialogResult.Ignore
                            ' This set has no Cancel choice, so CancelButton is left unset and the
                            ' control box is hidden.
                            dialog.ControlBox = False
                        Case MessageBoxButtons.YesNoCancel
                            dialog._buttonCount = 3
                            dialog.FirstButton.Visible = True
                            dialog.FirstButton.Text = dialog.GetButtonText(DialogArgs.Yes)
                            dialog.FirstButton.DialogResult = DialogResult.Yes
                            dialog.SecondButton.Visible = True
                            dialog.SecondButton.Text = dialog.GetButtonText(DialogArgs.No)
                            dialog.SecondButton.DialogResult = DialogResult.No
                            dialog.NoButton.Visible = True
                            dialog.NoButton.Text = dialog.GetButtonText(DialogArgs.Cancel)
                            dialog.NoButton.DialogResult = DialogResult.Cancel
                            dialog.CancelButton = dialog.NoButton
                        Case MessageBoxButtons.YesNo
                            dialog._buttonCount = 2
                            dialog.SecondButton.Visible = True
                            dialog.SecondButton.Text = dialog.GetButtonText(DialogArgs.Yes)
                            dialog.SecondButton.DialogResult = DialogResult.Yes
                            dialog.NoButton.Visible = True
                            dialog.NoButton.Text = dialog.GetButtonText(DialogArgs.No)
                            dialog.NoButton.DialogResult = DialogResult.No
                            ' Like AbortRetryIgnore, Yes/No has no cancel result, so Escape is not
                            ' mapped and the control box is hidden.
                            dialog.ControlBox = False
                        Case MessageBoxButtons.RetryCancel
                            dialog._buttonCount = 2
                            dialog.SecondButton.Visible = True
                            dialog.SecondButton.Text = dialog.GetButtonText(DialogArgs.Retry)
                            dialog.SecondButton.DialogResult = DialogResult.Retry
                            dialog.NoButton.Visible = True
                            dialog.NoButton.Text = dialog.GetButtonText(DialogArgs.Cancel)
                            'set cancel or small x to cancel
                            dialog.NoButton.DialogResult = DialogResult.Cancel
                            dialog.CancelButton = dialog.NoButton
                        ' Unrecognised button sets fall back to a single OK button, the same as
                        ' MessageBoxButtons.OK.
                        Case Else
                            dialog._buttonCount = 1
                            dialog.NoButton.Visible = True
                            dialog.NoButton.Text = dialog.GetButtonText(DialogArgs.OK)
                            dialog.NoButton.DialogResult = DialogResult.OK
                            dialog.CancelButton = dialog.NoButton
                    End Select
                    dialog.DefaultButton = defaultChoice
                End Sub

                ''' <summary>
                ''' Turns DefaultButton into a 1-based position, caps it at _buttonCount and focuses
                ''' that entry among the visible buttons, taken in left-to-right order. Example:
                ''' YesNo with Button3 gives 3, capped to 2; the visible list is SecondButton then
                ''' NoButton, so NoButton ("No") gets focus.
                ''' </summary>
                Private Sub FocusDefaultButton(ByVal sender As Object, ByVal e As System.EventArgs)
                    Dim buttonIndex As Integer
                    Dim chosenDefault As MessageBoxDefaultButton
                    Dim visibleButtons As List(Of Button)
                    buttonIndex = 1
                    chosenDefault = DefaultButton
                    If chosenDefault = MessageBoxDefaultButton.Button2 Then
                        buttonIndex = 2
                    ElseIf chosenDefault = MessageBoxDefaultButton.Button3 Then
                        buttonIndex = 3
                    Else
                        buttonIndex = 1
                    End If
                    ' Stops a default larger than the button count from indexing past the list;
                    ' this works only while _buttonCount equals the number of visible buttons.
                    If (buttonIndex > _buttonCount) Then
                        buttonIndex = _buttonCount
                    End If
                    visibleButtons = New List(Of Button)
                    If (FirstButton.Visible) Then
                        visibleButtons.Add(FirstButton)
                    End If
                    If (SecondButton.Visible) Then
                        visibleButtons.Add(SecondButton)
                    End If
                    If (NoButton.Visible) Then
                        visibleButtons.Add(NoButton)
                    End If
                    visibleButtons(buttonIndex - 1).Focus()
                End Sub

                ''' <summary>
                ''' Opens a clicked link with Process.Start, showing a wait cursor during the call.
                ''' </summary>
                Private Sub OnLinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs)
                    Try
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                        System.Diagnostics.Process.Start(e.LinkText)
                    Catch ex As Exception
                        ' The exception is rethrown unchanged; the Finally block still puts the
                        ' cursor back to default first.
                        Throw
                    Finally
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                    End Try
                End Sub

                Public Property CaptionText As String
                    Get
                        Return _captionText
                    End Get
                    Set(ByVal value As String)
                        Me._captionText = value
                    End Set
                End Property

                Public Property MessageText As String
                    Get
                        Return Me._bodyText
                    End Get
                    Set(ByVal value As String)
                        Me._bodyText = value
                    End Set
                End Property

                ''' <summary>
                ''' Builds, configures and shows one dialog modally, then disposes it and returns
                ''' the button's DialogResult. Without an owner the form is made TopMost so it is
                ''' not hidden behind other windows.
                ''' </summary>
                Public Shared Overloads Function Show(ByVal owner As System.Windows.Forms.IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal icon As System.Windows.Forms.MessageBoxIcon, ByVal defaultButton As System.Windows.Forms.MessageBoxDefaultButton) As System.Windows.Forms.DialogResult
                    Dim dialog As ConfirmDialog = New ConfirmDialog()
                    dialog.StartPosition = FormStartPosition.CenterScreen
                    dialog.ShowInTaskbar = False
                    dialog.Padding = New Padding(5)
                    ' A null or empty caption is replaced by string table entry 4832, and entry
                    ' 4832 is appended to every caption after that.
                    If (String.IsNullOrEmpty(caption)) Then
                        caption = Global.StringTable.StringTable.GetMessageText(4832)
                    End If
                    SetCaptionText(dialog, caption & GetString(4832))
                    If (text IsNot Nothing) Then
                        ' Text of 32001 characters or more is cut to its first 31985 characters
                        ' and string table entry 1056926 is appended. For example, a
                        ' 40000-character message keeps characters 0 to 31984.
                        If (text.Length >= 32001) Then
                            text = text.Substring(0, 31985) & GetString(1056926)
                        End If
                    End If
                    SetMessageText(dialog, text)
                    ' Makes the form its own binding source, so bindings through Bindings read the
                    ' CaptionText and MessageText values stored just above.
                    dialog.Bindings.DataSource = dialog
                    ConfigureButtons(dialog, buttons, defaultButton)
                    ApplyIcon(dialog, icon)
                    dialog.Font = ControlAccessors.MessageFont
                    dialog.MessageTextBox.Font = ControlAccessors.MessageFont
                    ApplyText(dialog, text)
                    ShowWithOwner(dialog, owner)
                    Dim result As DialogResult
                    If (owner IsNot Nothing) Then
                        ' The control box is hidden in both branches, after ConfigureButtons has
                        ' set it for some button sets.
                        dialog.ControlBox = False
                        result = dialog.ShowDialog(owner)
                    Else
                        dialog.ControlBox = False
                        dialog.TopMost = True
                        result = dialog.ShowDialog()
                    End If
                    ' The dialog is disposed as soon as ShowDialog returns, so no caller can reuse
                    ' it; only the result goes back.
                    dialog.Dispose()
                    Return result
                End Function

                ''' <summary>
                ''' Looks up a string table entry by id. It is typed As Object so it fits the Object
                ''' parameters of the setters below.
                ''' </summary>
                Friend Shared Function GetString(ByVal id As Integer) As Object
                    Return Global.StringTable.StringTable.GetMessageText(id)
                End Function

                ''' <summary>
                ''' Casts with DirectCast: a target that is not a ConfirmDialog, or a value that is
                ''' neither a String nor Nothing, throws InvalidCastException.
                ''' </summary>
                Friend Shared Sub SetCaptionText(ByVal target As Object, ByVal value As Object)
                    DirectCast(target, ConfirmDialog).CaptionText = DirectCast(value, String)
                End Sub

                Friend Shared Sub SetMessageText(ByVal target As Object, ByVal value As Object)
                    DirectCast(target, ConfirmDialog).MessageText = DirectCast(value, String)
                End Sub
            End Class

        End Class

    End Module
End Namespace
