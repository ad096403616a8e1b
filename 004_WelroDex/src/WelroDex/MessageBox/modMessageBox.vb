' Routes each message box request to one of three displays: the module's own MessageBoxHost while
' a capture is in progress, ControlAccessors once the skin is ready, and otherwise the standard
' Windows Forms MessageBox. Every public Show overload first passes its owner through
' ResolveOwnerWindow. That routine fills a missing owner from the foreground window or, during a
' capture, lifts a supplied owner to its top-level control. Within each route, an owner that is
' still Nothing after resolution selects the ownerless overload.
Imports System.Runtime.InteropServices

Namespace WelroDex.MessageBox
    Partial Public Module modMessageBox

        ''' <summary>
        ''' Returns the handle of the window now in the foreground, or zero when there is none;
        ''' ResolveOwnerWindow is its only caller here.
        ''' </summary>
        <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> Private Function GetForegroundWindow() As IntPtr
        End Function

        ''' <summary>
        ''' Adjusts the owner in place through ByRef. A Nothing owner becomes the control for the
        ''' foreground handle. Control.FromHandle yields Nothing when that handle belongs to no
        ''' control of this process, so the owner can stay Nothing. A supplied owner is changed only
        ''' while a capture is in progress.
        ''' </summary>
        Private Sub ResolveOwnerWindow(ByRef owner As IWin32Window)

            If owner Is Nothing Then
                Dim curHWnd As IntPtr = IntPtr.Zero
                Try
                    curHWnd = GetForegroundWindow()
                Catch ex As EntryPointNotFoundException
                    ' No user32 under Mono: no foreground window is known, as when none is in front.
                End Try
                ' A zero handle is skipped, so an owner stays Nothing both when no window is in
                ' front and when the entry point is missing.
                If curHWnd <> IntPtr.Zero Then owner = Control.FromHandle(curHWnd)
            ElseIf AppSettings.ControlHelpers.CaptureInProgress Then
                ' Only a supplied owner reaches this branch; an owner found from the foreground
                ' window is not walked upward, even during a capture. The cast expects the
                ' supplied owner to be a Control.
                owner = FindTopLevelControl(CType(owner, Control))
            End If

        End Sub

        ''' <summary>
        ''' Climbs the Parent chain from c and returns the first control that has no parent. For
        ''' example, a button in a panel on a form yields the form, and a parentless control is
        ''' returned as is. c must not be Nothing, which holds because it is only called with a
        ''' supplied owner.
        ''' </summary>
        Private Function FindTopLevelControl(ByVal c As Control) As Control

            Dim frm As Control = c

            Do Until frm.Parent Is Nothing
                frm = CType(frm.Parent, Control)
            Loop

            Return frm

        End Function

        Partial Private Class MessageBoxHost

            Public Shared SmallScale As Double = 0.7
            Public Shared LargeScale As Double = 0.9
            ''' <summary>
            ''' Bold heading font at 9.749999 points, whose family name is message text 35298
            ''' fetched through GetResource; as a shared initializer it is built once, when the
            ''' class is first used.
            ''' </summary>
            Public Shared HeadingFont As New Font(CStr(GetResource(35298)), 9.749999!, FontStyle.Bold)

            ''' <summary>
            ''' Uses message text 4832 as the caption, so both caption-less forms share one default;
            ''' these four overloads all reach ShowForm with OK, no icon and the first button as
            ''' default.
            ''' </summary>
            Public Shared Function Show(ByVal text As String) As DialogResult
                Return ShowForm(Nothing, text, StringTable.StringTable.GetMessageText(4832), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function
            Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String) As DialogResult
                Return ShowForm(owner, text, StringTable.StringTable.GetMessageText(4832), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function

            Public Shared Function Show(ByVal text As String, ByVal caption As String) As DialogResult
                Return ShowForm(Nothing, text, caption, MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function
            Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String) As DialogResult
                Return ShowForm(owner, text, caption, MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function

            ''' <summary>
            ''' Unlike the overloads above, this one goes to MessageBoxForm.Show rather than
            ''' ShowForm, still with no icon and the first button as default.
            ''' </summary>
            Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons) As DialogResult
                Return MessageBoxForm.Show(Nothing, text, caption, buttons, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End Function

            ''' <summary>
            ''' Returns the message text for id typed as Object, so callers such as HeadingFont
            ''' convert it with CStr.
            ''' </summary>
            Friend Shared Function GetResource(ByVal id As Integer) As Object
                Return Global.StringTable.StringTable.GetMessageText(id)
            End Function
        End Class

        ''' <summary>
        ''' Because owner is ByVal, the resolution below changes only this local copy and never the
        ''' caller's variable.
        ''' </summary>
        Public Function Show(ByVal owner As IWin32Window, ByVal text As String) As DialogResult

            ResolveOwnerWindow(owner)

            ' The capture check comes first, so a capture wins even when the skin is also ready.
            If AppSettings.ControlHelpers.CaptureInProgress Then
                If owner IsNot Nothing Then
                    Return MessageBoxHost.Show(owner, text)
                End If
                Return MessageBoxHost.Show(text)
            ElseIf Helpers2.SkinModule.IsSkinReady Then
                If owner IsNot Nothing Then
                    Return ControlAccessors.Show(owner, text)
                End If
                Return ControlAccessors.Show(text)
            End If

            ' Neither custom display applies here, so the standard Windows Forms MessageBox is
            ' used.
            If owner IsNot Nothing Then
                Return System.Windows.Forms.MessageBox.Show(owner, text)
            End If

            Return System.Windows.Forms.MessageBox.Show(text)

        End Function

        ''' <summary>
        ''' Same resolution and three-way dispatch as the text-only overload, passing the caption
        ''' through unchanged.
        ''' </summary>
        Public Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String) As DialogResult

            ResolveOwnerWindow(owner)

            If AppSettings.ControlHelpers.CaptureInProgress Then
                If owner IsNot Nothing Then
                    Return MessageBoxHost.Show(owner, text, caption)
                End If
                Return MessageBoxHost.Show(text, caption)
            ElseIf Helpers2.SkinModule.IsSkinReady Then
                If owner IsNot Nothing Then
                    Return ControlAccessors.Show(owner, text, caption)
                End If
                Return ControlAccessors.Show(text, caption)
            End If

            If owner IsNot Nothing Then
                Return System.Windows.Forms.MessageBox.Show(owner, text, caption)
            End If

            Return System.Windows.Forms.MessageBox.Show(text, caption)

        End Function

        ''' <summary>
        ''' Adds the button set; each route receives it unchanged.
        ''' </summary>
        Public Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons) As DialogResult

            ResolveOwnerWindow(owner)

            If AppSettings.ControlHelpers.CaptureInProgress Then
                If owner IsNot Nothing Then
                    Return MessageBoxHost.Show(owner, text, caption, buttons)
                End If
                Return MessageBoxHost.Show(text, caption, buttons)
            ElseIf Helpers2.SkinModule.IsSkinReady Then
                If owner IsNot Nothing Then
                    Return ControlAccessors.Show(owner, text, caption, buttons)
                End If
                Return ControlAccessors.Show(text, caption, buttons)
            End If

            If owner IsNot Nothing Then
                Return System.Windows.Forms.MessageBox.Show(owner, text, caption, buttons)
            End If

            Return System.Windows.Forms.MessageBox.Show(text, caption, buttons)

        End Function

        ''' <summary>
        ''' Adds the icon; only the owner can differ from what the caller passed.
        ''' </summary>
        Public Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult

            ResolveOwnerWindow(owner)

            If AppSettings.ControlHelpers.CaptureInProgress Then
                If owner IsNot Nothing Then
                    Return MessageBoxHost.Show(owner, text, caption, buttons, icon)
                End If
                Return MessageBoxHost.Show(text, caption, buttons, icon)
            ElseIf Helpers2.SkinModule.IsSkinReady Then
                If owner IsNot Nothing Then
                    Return ControlAccessors.Show(owner, text, caption, buttons, icon)
                End If
                Return ControlAccessors.Show(text, caption, buttons, icon)
            End If

            If owner IsNot Nothing Then
                Return System.Windows.Forms.MessageBox.Show(owner, text, caption, buttons, icon)
            End If

            Return System.Windows.Forms.MessageBox.Show(text, caption, buttons, icon)

        End Function


        ''' <summary>
        ''' Fullest overload: every argument goes unchanged to the chosen display, with the owner
        ''' resolved as in the others.
        ''' </summary>
        Public Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult

            ResolveOwnerWindow(owner)

            If AppSettings.ControlHelpers.CaptureInProgress Then
                If owner IsNot Nothing Then
                    Return MessageBoxHost.Show(owner, text, caption, buttons, icon, defaultButton)
                End If
                Return MessageBoxHost.Show(text, caption, buttons, icon, defaultButton)
            ElseIf Helpers2.SkinModule.IsSkinReady Then
                If owner IsNot Nothing Then
                    Return ControlAccessors.Show(owner, text, caption, buttons, icon, defaultButton)
                End If
                Return ControlAccessors.Show(text, caption, buttons, icon, defaultButton)
            End If

            If owner IsNot Nothing Then
                Return System.Windows.Forms.MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
            End If

            Return System.Windows.Forms.MessageBox.Show(text, caption, buttons, icon, defaultButton)

        End Function

    End Module

End Namespace
