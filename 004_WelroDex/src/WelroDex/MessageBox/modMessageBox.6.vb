' Confirm-dialog form that maps the O, Y, C and N keys to button clicks and, on load, skins the
' form and stretches the content panel. A key only clicks a button when that button's caption
' equals the matching string-table message, so keys follow the captions currently shown.
Imports System.Windows.Forms

Namespace WelroDex.MessageBox
    Partial Public Module modMessageBox
        Partial Private Class ControlAccessors
            Partial Public Class ConfirmDialog
                Inherits Form

                Private btnYes As Button
                Private ContentPanel As Panel

                ''' <summary>
                ''' Only one KeyCode arrives per event, so at most one branch fires. SecondButton
                ''' answers to Y or C depending on which of two captions it carries.
                ''' </summary>
                Private Sub HandleKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
                    If e.KeyCode = Keys.O Then
                        If btnYes.Text = Global.StringTable.StringTable.GetMessageText(16086) Then
                            ' Focus moves to the button before the click is raised.
                            btnYes.Select()
                            btnYes.PerformClick()
                        End If
                    End If
                    If e.KeyCode = Keys.Y Then
                        If SecondButton.Text = Global.StringTable.StringTable.GetMessageText(23304) Then
                            SecondButton.Select()
                            SecondButton.PerformClick()
                        End If
                    End If
                    If e.KeyCode = Keys.C Then
                        If SecondButton.Text = Global.StringTable.StringTable.GetMessageText(35228) Then
                            SecondButton.Select()
                            SecondButton.PerformClick()
                        End If
                    End If
                    If e.KeyCode = Keys.N Then
                        If NoButton.Text = Global.StringTable.StringTable.GetMessageText(23166) Then
                            NoButton.Select()
                            NoButton.PerformClick()
                        End If
                    End If
                End Sub

                Private Sub HandleNoOp(ByVal sender As Object, ByVal e As EventArgs)
                End Sub

                Private Sub HandleAccessibilityHelpEmpty(ByVal sender As Object, ByVal e As QueryAccessibilityHelpEventArgs)
                End Sub

                Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As EventArgs)
                    ContentPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                    Global.Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
                    ' The text box takes its colours after skinning, so it blends into the skinned
                    ' background.
                    MessageTextBox.BackColor = Me.BackColor
                    MessageTextBox.ForeColor = Me.ForeColor
                    ' For example, Width 400, Left 10 and padding 5+5 give 400-(10+5+5)=380, using
                    ' the width left after skinning.
                    ContentPanel.Width = Me.Width - (ContentPanel.Left + Me.Padding.Left + Me.Padding.Right)
                End Sub
            End Class
        End Class
    End Module

End Namespace
