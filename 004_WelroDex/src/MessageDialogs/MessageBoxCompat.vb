Option Explicit On
Option Infer Off

Imports System.Windows.Forms

Namespace MessageDialogs
    ''' <summary>
    ''' Maps classic MsgBoxStyle flags onto the Windows Forms message box enums, so callers can keep
    ''' passing VB-style styles.
    ''' </summary>
    Friend Module MessageBoxCompat


        ''' <summary>
        ''' Displays a message box with specified text, caption, buttons, icon, and default button. 
        ''' Uses icons and buttons defined in the <see cref="System.Windows.Forms.MessageBoxButtons" />, <see cref="System.Windows.Forms.MessageBoxIcon" />.
        ''' </summary>
        ''' <param name="owner">The top-level window that owns the modal dialog box.</param>
        ''' <param name="text">The text to display in the message box.</param>
        ''' <param name="Style">A combination of <see cref="Microsoft.VisualBasic.MsgBoxStyle" /> values that specifies the buttons, the icon and the default button. <see cref="Microsoft.VisualBasic.MsgBoxStyle.OkOnly" /> is used by default.</param>
        ''' <param name="caption">The text to display in the title bar of the message box. The assembly name is used by default.</param>
        ''' <returns>One of the <see cref="System.Windows.Forms.DialogResult" /> values</returns>
        Public Function ShowMessage(owner As IWin32Window, text As String, Optional ByVal Style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal caption As Object = Nothing) As DialogResult
            Dim buttons As MessageBoxButtons
            Dim defaultButton As MessageBoxDefaultButton
            Dim icon As MessageBoxIcon

            ' When Style is left at OkOnly (0), no bit matches, so the dialog shows OK only, with
            ' no icon and the first button as default.
            buttons = MessageBoxButtons.OK
            defaultButton = MessageBoxDefaultButton.Button1
            icon = MessageBoxIcon.None

            If (Style And MsgBoxStyle.Critical) = MsgBoxStyle.Critical Then
                icon = MessageBoxIcon.Exclamation
            End If
            If (Style And MsgBoxStyle.Exclamation) = MsgBoxStyle.Critical Then
                icon = MessageBoxIcon.Error
            End If
            If (Style And MsgBoxStyle.Exclamation) = MsgBoxStyle.Question Then
                icon = MessageBoxIcon.Question
            End If
            If (Style And MsgBoxStyle.Information) = MsgBoxStyle.Information Then
                icon = MessageBoxIcon.Information
            End If

            ' DefaultButton2 (256) and DefaultButton3 (512) are separate bits. If both are set,
            ' Button3 wins because it is checked last.
            If (Style And MsgBoxStyle.DefaultButton2) = MsgBoxStyle.DefaultButton2 Then
                defaultButton = MessageBoxDefaultButton.Button2
            End If
            If (Style And MsgBoxStyle.DefaultButton3) = MsgBoxStyle.DefaultButton3 Then
                defaultButton = MessageBoxDefaultButton.Button3
            End If

            ' Button styles are small numbers that share bits, so these checks must stay in
            ' ascending order for the last match to win. For example, RetryCancel (5) also matches
            ' OkCancel (1) and YesNo (4) before ending on RetryCancel.
            If (Style And MsgBoxStyle.OkCancel) = MsgBoxStyle.OkCancel Then
                buttons = MessageBoxButtons.OKCancel
            End If
            If (Style And MsgBoxStyle.AbortRetryIgnore) = MsgBoxStyle.AbortRetryIgnore Then
                buttons = MessageBoxButtons.AbortRetryIgnore
            End If
            If (Style And MsgBoxStyle.YesNoCancel) = MsgBoxStyle.YesNoCancel Then
                buttons = MessageBoxButtons.YesNoCancel
            End If
            If (Style And MsgBoxStyle.YesNo) = MsgBoxStyle.YesNo Then
                buttons = MessageBoxButtons.YesNo
            End If
            If (Style And MsgBoxStyle.RetryCancel) = MsgBoxStyle.RetryCancel Then
                buttons = MessageBoxButtons.RetryCancel
            End If

            ' Any caption other than Nothing is converted with CStr. Only Nothing falls back to
            ' the assembly name.
            If caption IsNot Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(owner, text, CStr(caption), buttons, icon, defaultButton)
            Return Global.WelroDex.MessageBox.modMessageBox.Show(owner, text, My.Application.Info.AssemblyName, buttons, icon, defaultButton)
        End Function

    End Module
End Namespace
