Imports System.ComponentModel

Namespace WelroDex.MessageBox
    Partial Public Module modMessageBox

        ''' <summary>
        ''' Sizes a dialog to its message: the form grows by the height the text needs beyond the
        ''' text box it is shown in, up to the working area of the screen.
        ''' </summary>
        Private Sub FitDialogToText(ByVal dialog As Form, ByVal textBox As TextBoxBase, ByVal text As String)
            If String.IsNullOrEmpty(text) OrElse textBox.Width <= 0 Then Exit Sub
            Dim needed As Size = TextRenderer.MeasureText(text, textBox.Font, New Size(textBox.Width, Integer.MaxValue), TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl)
            Dim extra As Integer = needed.Height - textBox.Height
            If extra <= 0 Then Exit Sub
            Dim maxHeight As Integer = Screen.FromControl(dialog).WorkingArea.Height
            dialog.Height = Math.Min(dialog.Height + extra, maxHeight)
        End Sub

        ''' <summary>Centres a dialog on its owner form, or on the screen when it has none.</summary>
        Private Sub PlaceDialog(ByVal dialog As Form, ByVal owner As IWin32Window)
            If TypeOf owner Is Form Then
                dialog.StartPosition = FormStartPosition.CenterParent
            Else
                dialog.StartPosition = FormStartPosition.CenterScreen
            End If
        End Sub

        Partial Private Class MessageBoxHost

            Private Shared Function ShowForm(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
                Return MessageBoxForm.Show(owner, text, caption, buttons, icon, defaultButton)
            End Function

            Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons) As DialogResult
                Return ShowForm(owner, text, caption, buttons, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
                Return ShowForm(Nothing, text, caption, buttons, icon, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
                Return ShowForm(owner, text, caption, buttons, icon, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
                Return ShowForm(Nothing, text, caption, buttons, icon, defaultButton)
            End Function

            Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
                Return ShowForm(owner, text, caption, buttons, icon, defaultButton)
            End Function

            Partial Public Class MessageBoxForm

                ''' <summary>The captions a button of the box can carry.</summary>
                Friend Enum ButtonTextId
                    OK
                    Cancel
                    Abort
                    Retry
                    Ignore
                    Yes
                    No
                End Enum

                ''' <summary>
                ''' The caption for a button. OK, Cancel, Yes and No are the string-table texts the
                ''' keyboard shortcuts of this form compare against.
                ''' </summary>
                Friend Function GetButtonText(ByVal id As ButtonTextId) As String
                    Select Case id
                        Case ButtonTextId.OK
                            Return Global.StringTable.StringTable.GetMessageText(16086)
                        Case ButtonTextId.Cancel
                            Return Global.StringTable.StringTable.GetMessageText(35348)
                        Case ButtonTextId.Yes
                            Return Global.StringTable.StringTable.GetMessageText(345198)
                        Case ButtonTextId.No
                            Return Global.StringTable.StringTable.GetMessageText(685214)
                        Case ButtonTextId.Abort
                            Return "Abort"
                        Case ButtonTextId.Retry
                            Return "Retry"
                        Case Else
                            Return "Ignore"
                    End Select
                End Function

                ''' <summary>
                ''' Shows the system icon for the box type; with no icon the picture is hidden and
                ''' the message widens into its place, keeping its right edge.
                ''' </summary>
                Private Shared Sub ConfigureIcon(ByVal dialog As MessageBoxForm, ByVal icon As MessageBoxIcon)
                    dialog.IconBox.SizeMode = PictureBoxSizeMode.Zoom
                    Select Case icon
                        Case MessageBoxIcon.Hand
                            dialog.IconBox.Image = SystemIcons.Error.ToBitmap()
                        Case MessageBoxIcon.Question
                            dialog.IconBox.Image = SystemIcons.Question.ToBitmap()
                        Case MessageBoxIcon.Exclamation
                            dialog.IconBox.Image = SystemIcons.Warning.ToBitmap()
                        Case MessageBoxIcon.Asterisk
                            dialog.IconBox.Image = SystemIcons.Information.ToBitmap()
                        Case Else
                            dialog.IconBox.Visible = False
                            dialog.MessageText2.Left = dialog.MessageText2.Left - dialog.IconBox.Width
                            dialog.MessageText2.Width = dialog.MessageText2.Width + dialog.IconBox.Width
                    End Select
                End Sub

                Private Shared Sub ShowFormOwned(ByVal dialog As MessageBoxForm, ByVal owner As IWin32Window)
                    PlaceDialog(dialog, owner)
                    FitDialogToText(dialog, dialog.MessageText2, dialog.MessageText)
                End Sub

                ''' <summary>Skins the box and fits it to the screen before its panel is laid out.</summary>
                Private Sub PrepareContentPanel()
                    Global.Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
                End Sub

                Private Shared Function GetGridAltRowColor() As Color
                    Return WelroDex.NewLook.Colours.modNewLookColours.ALT_ROW
                End Function

                Friend Shared Function GetSystemHandCursor() As Cursor
                    Return Cursors.Hand
                End Function

                Friend Shared Sub SuspendBodyLayout(ByVal target As Object)
                    DirectCast(target, Control).SuspendLayout()
                End Sub

                Friend Shared Sub SuspendTitleLayout(ByVal target As Object)
                    DirectCast(target, Control).SuspendLayout()
                End Sub

                Friend Shared Sub SetTitleBarControlBoxColor(ByVal target As Object, ByVal value As Color)
                    DirectCast(target, NewTitleBar).ControlBoxImageColor = value
                End Sub

                Friend Shared Sub AddControlBinding(ByVal bindings As Object, ByVal binding As Binding)
                    DirectCast(bindings, ControlBindingsCollection).Add(binding)
                End Sub

                Friend Shared Sub AddRichTextLinkClickedHandler(ByVal target As Object, ByVal handler As LinkClickedEventHandler)
                    AddHandler DirectCast(target, RichTextBox).LinkClicked, handler
                End Sub

                Friend Shared Sub EndInitControl(ByVal target As Object)
                    DirectCast(target, ISupportInitialize).EndInit()
                End Sub
            End Class
        End Class

        Partial Private Class ControlAccessors

            ''' <summary>
            ''' Shared, so one Font is built on first use of the class and kept for the life of the
            ''' process.
            ''' </summary>
            Public Shared MessageFont As New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)

            Public Shared Function Show(ByVal text As String) As DialogResult
                Return ConfirmDialog.Show(Nothing, text, Global.StringTable.StringTable.GetMessageText(4832), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String) As DialogResult
                Return ConfirmDialog.Show(owner, text, Global.StringTable.StringTable.GetMessageText(4832), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal text As String, ByVal caption As String) As DialogResult
                Return ConfirmDialog.Show(Nothing, text, caption, MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String) As DialogResult
                Return ConfirmDialog.Show(owner, text, caption, MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons) As DialogResult
                Return ConfirmDialog.Show(Nothing, text, caption, buttons, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons) As DialogResult
                Return ConfirmDialog.Show(owner, text, caption, buttons, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
                Return ConfirmDialog.Show(Nothing, text, caption, buttons, icon, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
                Return ConfirmDialog.Show(owner, text, caption, buttons, icon, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
                Return ConfirmDialog.Show(Nothing, text, caption, buttons, icon, defaultButton)
            End Function

            Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
                Return ConfirmDialog.Show(owner, text, caption, buttons, icon, defaultButton)
            End Function

            Partial Public Class ConfirmDialog

                ''' <summary>The captions a button of the dialog can carry.</summary>
                Friend Enum DialogArgs
                    OK
                    Cancel
                    Abort
                    Retry
                    Ignore
                    Yes
                    No
                End Enum

                ''' <summary>
                ''' The caption for a button. OK, Cancel, Yes and No are the string-table texts the
                ''' keyboard shortcuts of this dialog compare against.
                ''' </summary>
                Friend Function GetButtonText(ByVal id As DialogArgs) As String
                    Select Case id
                        Case DialogArgs.OK
                            Return Global.StringTable.StringTable.GetMessageText(16086)
                        Case DialogArgs.Cancel
                            Return Global.StringTable.StringTable.GetMessageText(35228)
                        Case DialogArgs.Yes
                            Return Global.StringTable.StringTable.GetMessageText(23304)
                        Case DialogArgs.No
                            Return Global.StringTable.StringTable.GetMessageText(23166)
                        Case DialogArgs.Abort
                            Return "Abort"
                        Case DialogArgs.Retry
                            Return "Retry"
                        Case Else
                            Return "Ignore"
                    End Select
                End Function

                Private Shared Sub ApplyText(ByVal dialog As ConfirmDialog, ByVal text As String)
                    FitDialogToText(dialog, dialog.MessageTextBox, text)
                End Sub

                Private Shared Sub ShowWithOwner(ByVal dialog As ConfirmDialog, ByVal owner As IWin32Window)
                    PlaceDialog(dialog, owner)
                End Sub
            End Class
        End Class

    End Module
End Namespace
