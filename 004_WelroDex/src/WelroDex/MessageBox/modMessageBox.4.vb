' Gives the message box form its keyboard shortcuts and keeps its layout in step with the form. A
' key press becomes a looked-up message string, which picks a button by its caption. Other
' handlers size the content panel, copy the caption to the title bar and turn off
' BringToFrontTimer when the form closes.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D

Namespace WelroDex.MessageBox
    Partial Public Module modMessageBox
        Partial Private Class MessageBoxHost
            Partial Public Class MessageBoxForm
                Inherits Form

                ''' <summary>
                ''' The buttons are checked in a fixed order, so if two captions match, only the
                ''' earlier button is focused and clicked. If none matches, nothing happens.
                ''' </summary>
                Private Sub ActivateButtonByText(ByVal sText As String)
                    Select Case True
                        Case FirstButton.Text = sText
                            FirstButton.Select()
                            FirstButton.PerformClick()
                        Case SecondButton.Text = sText
                            SecondButton.Select()
                            SecondButton.PerformClick()
                        Case TertiaryButton.Text = sText
                            TertiaryButton.Select()
                            TertiaryButton.PerformClick()
                    End Select
                End Sub

                Private Sub HandleFormKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
                    ' Each letter fetches a message string by number and passes it on for caption
                    ' matching. Any other key is ignored.
                    Select Case e.KeyCode
                        Case Keys.C
                            ActivateButtonByText(Global.StringTable.StringTable.GetMessageText(35348))
                        Case Keys.Y
                            ActivateButtonByText(Global.StringTable.StringTable.GetMessageText(345198))
                        Case Keys.O
                            ActivateButtonByText(Global.StringTable.StringTable.GetMessageText(16086))
                        Case Keys.N
                            ActivateButtonByText(Global.StringTable.StringTable.GetMessageText(685214))
                    End Select
                End Sub

                Private Sub LayoutContentPanel(ByVal sender As Object, ByVal e As EventArgs)
                    ' This runs before the panel's width is set.
                    PrepareContentPanel()
                    _contentPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                    ' For example, a 400 width, a left of 50 and padding of 10 on each side give a
                    ' panel width of 330.
                    _contentPanel.Width = Me.Width - (_contentPanel.Left + Me.Padding.Left + Me.Padding.Right)
                End Sub

                Private Sub CenterTitleBar(ByVal sender As Object, ByVal e As EventArgs)
                    ' The title bar gets whatever text the form has at that moment.
                    _titleBar.Text = Me.Text
                End Sub

                Private Sub HandleFormClosingTimer(ByVal sender As Object, ByVal e As FormClosingEventArgs)
                    ' This stops the timer from ticking once closing begins.
                    BringToFrontTimer.Enabled = False
                End Sub
            End Class
        End Class
    End Module
End Namespace
