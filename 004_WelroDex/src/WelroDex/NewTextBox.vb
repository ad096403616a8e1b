' Wraps an inner C1 input box so that the outer control's text, selection, colours, length limit,
' mask and key events all read from and write to that inner box. A hint string works as a
' placeholder. While the box is empty, the hint is stored as the box's real text in grey, the Text
' getter hides it, entering the box clears it and leaving it puts it back. The shared _HintText
' field links the Text property, the HintText setter and the Enter/Leave handlers, because each of
' them compares the inner text against it. In kiosk mode, entering the box also restarts an
' external process.
Namespace WelroDex
Public Class NewTextBox

    Public Overrides Property BackColor As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackColor = value
            ' Setting ForeColor while the hint shows replaces its grey.
            ' Mono's TextBox constructor sets the colours before InitializeComponent makes the inner box.
            If Me.C1TextBox1 IsNot Nothing Then Me.C1TextBox1.BackColor = value
        End Set
    End Property

    Public Overrides Property ForeColor As System.Drawing.Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.ForeColor = value
            If Me.C1TextBox1 IsNot Nothing Then Me.C1TextBox1.ForeColor = value
        End Set
    End Property

    Private _EnableScrollBar As Boolean = False
    ''' <summary>
    ''' The outer ScrollBars stays None in both branches, so only the inner box ever scrolls, and
    ''' then only vertically.
    ''' </summary>
    Public Property EnableScrollBar As Boolean
        Get
            Return Me._EnableScrollBar
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.ScrollBars = System.Windows.Forms.ScrollBars.None
                Me.C1TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Else
                Me.ScrollBars = System.Windows.Forms.ScrollBars.None
                Me.C1TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.None
            End If
            _EnableScrollBar = value
        End Set
    End Property

    Public Overloads Sub Focus()
        Me.C1TextBox1.Focus()
    End Sub

    Private Sub C1TextBox1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        ' Each time the inner box paints, it is raised in front of the other controls in the same
        ' container.
        Me.C1TextBox1.BringToFront()
    End Sub

    Private Sub SyncReadOnlyWithEnabled(sender As Object, e As System.EventArgs)
        ' The inner box follows Enabled through ReadOnly: disabling the outer control makes the
        ' inner one read-only, and enabling it makes it editable again.
        Me.C1TextBox1.ReadOnly = Not Me.Enabled
    End Sub

    Public Overrides Property Text As String
        Get
            ' While a hint is set, inner text equal to the hint reads as empty, so a user entry
            ' identical to the hint also reads back as "".
            If Not Me._HintText = "" Then
                If Me.C1TextBox1.Text = Me._HintText Then
                    Return ""
                End If
            End If
            Return Me.C1TextBox1.Text
        End Get
        Set(ByVal value As String)
            ' With hint "Name", setting "" stores "Name" in grey, while setting "Bob" restores the
            ' outer ForeColor; without a hint the inner colour is left unchanged.
            If value = "" Then
                If Not Me._HintText = "" Then
                    value = Me._HintText
                    Me.C1TextBox1.ForeColor = Color.FromArgb(255, 127, 127, 127)
                End If
            ElseIf Not Me._HintText = "" Then
                Me.C1TextBox1.ForeColor = Me.ForeColor
            End If
            Me.C1TextBox1.Text = value
        End Set
    End Property

    ''' <summary>
    ''' This property is Shadows, not Overrides, so code holding this control through a base-class
    ''' reference gets the base SelectionStart instead of the inner box's.
    ''' </summary>
    Public Shadows Property SelectionStart As Integer
        Get
            Return Me.C1TextBox1.SelectionStart()
        End Get
        Set(value As Integer)
            Me.C1TextBox1.SelectionStart() = value
        End Set
    End Property

    Public Overrides Property SelectionLength As Integer
        Get
            Return Me.C1TextBox1.SelectionLength
        End Get
        Set(value As Integer)
            Me.C1TextBox1.SelectionLength = value
        End Set
    End Property

    Public Overrides Property SelectedText As String
        Get
            Return Me.C1TextBox1.SelectedText
        End Get
        Set(ByVal value As String)
            Me.C1TextBox1.SelectedText = value
        End Set
    End Property

    Public Property MultilineNewLook As Boolean
        Get
            Return Me.C1TextBox1.Multiline
        End Get
        Set(value As Boolean)
            Me.C1TextBox1.Multiline = value
            ' Multiline text starts at the top edge, while a single line sits vertically centred.
            If value Then
                Me.C1TextBox1.VerticalAlign = C1.Win.C1Input.VerticalAlignEnum.Top
            Else
                Me.C1TextBox1.VerticalAlign = C1.Win.C1Input.VerticalAlignEnum.Center
            End If
        End Set
    End Property

    Public Property ReadOnlyNewLook As Boolean
        Get
            Return Me.C1TextBox1.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Me.C1TextBox1.ReadOnly = value
        End Set
    End Property

    Public Overrides Property MaxLength As Integer
        Get
            Return Me.C1TextBox1.MaxLength
        End Get
        Set(ByVal value As Integer)
            Me.C1TextBox1.MaxLength = value
        End Set
    End Property

    Public Property UsePasswordChar As Boolean
        Get
            ' The cast throws InvalidCastException if the inner box is not a TextBox.
            Return CType(Me.C1TextBox1, System.Windows.Forms.TextBox).UseSystemPasswordChar
        End Get
        Set(value As Boolean)
            CType(Me.C1TextBox1, System.Windows.Forms.TextBox).UseSystemPasswordChar = value
        End Set
    End Property

    Dim sizing As Boolean
    Private Sub C1TextBox1_TextChanged(sender As Object, e As System.EventArgs)
        ' The Static flag keeps its value across calls and flips on each one, so the font work
        ' runs on alternate events: the first change applies it, the second only resets the flag,
        ' and the third applies it again.
        Static switch As Boolean = False
        If switch Then
            switch = False
        Else
            switch = True
            Dim f As Font
            f = Me.Font
            ' Whatever font f holds after the helper returns becomes the outer font, which is then
            ' copied to the inner box.
            AppSettings.ControlHelpers.EnsureMontserratFont(f)
            Me.Font = f
            Me.C1TextBox1.Font = Me.Font
        End If
    End Sub

    Private Sub FocusInnerTextBox(sender As Object, e As System.EventArgs)
        Me.C1TextBox1.Focus()
    End Sub

    Private Sub RestartOnScreenKeyboard()
        ' The search stops at the first matching process that is killed successfully; a failed
        ' kill is ignored and later matches are still tried.
        For Each runningProcess As Process In Process.GetProcesses()
            If runningProcess.ProcessName = StringTable.StringTable.GetMessageText(445190) Then
                Try
                    runningProcess.Kill()
                    Exit For
                Catch ex As Exception
                End Try
            End If
        Next
        ' The folder is the parent of the system folder joined with a string-table entry; the file
        ' name and arguments come from further entries.
        Dim folder As String = System.IO.Directory.GetParent(Environment.GetFolderPath(Environment.SpecialFolder.System)).FullName & StringTable.StringTable.GetMessageText(445200)
        Dim startInfo As New ProcessStartInfo()
        startInfo.RedirectStandardOutput = False
        startInfo.RedirectStandardError = False
        ' CreateNoWindow needs UseShellExecute set to False.
        startInfo.UseShellExecute = False
        ' The process starts with no window, a hidden window style and no redirected output
        ' streams.
        startInfo.CreateNoWindow = True
        startInfo.WindowStyle = ProcessWindowStyle.Hidden
        startInfo.FileName = System.IO.Path.Combine(folder, StringTable.StringTable.GetMessageText(445224))
        startInfo.Arguments = StringTable.StringTable.GetMessageText(445242)
        Dim keyboardProcess As New Process()
        keyboardProcess.StartInfo = startInfo
        keyboardProcess.EnableRaisingEvents = True
        keyboardProcess.Start()
        ' Disposing frees only this Process object's handle; the program that was started keeps
        ' running.
        keyboardProcess.Dispose()
    End Sub

    Public Overloads Sub SelectAll()
        Me.C1TextBox1.SelectAll()
    End Sub

    'Event Forwarding for Form
    Private Sub C1TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles C1TextBox1.KeyPress
        ' Raising the outer control's key events lets handlers attached to this control see keys
        ' typed into the inner box.
        Me.OnKeyPress(e)
    End Sub

    Private Sub C1TextBox1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles C1TextBox1.KeyDown
        Me.OnKeyDown(e)
    End Sub

    Private Sub C1TextBox1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles C1TextBox1.KeyUp
        Me.OnKeyUp(e)
    End Sub

    Public Property EditMaskActual As String
        Get
            Return Me.C1TextBox1.EditMask
        End Get
        Set(value As String)
            Me.C1TextBox1.EditMask = value
        End Set
    End Property

    Public ReadOnly Property EditMaskEffectiveText As String
        Get
            Return Me.C1TextBox1.MaskInfo.EffectiveText
        End Get
    End Property

    Dim _HintText As String
    Public Property HintText As String
        Get
            Return _HintText
        End Get
        Set(value As String)
            Dim tmpCurrent As String
            tmpCurrent = _HintText
            ' Comparing with Nothing treats it as "", so a hint of "   " trims to "" and is stored
            ' as "", which means no hint.
            If value Is Nothing OrElse value.Trim = Nothing Then
                value = ""
            End If
            _HintText = value
            ' Existing user text is kept; the box is replaced only when empty or still showing the
            ' old hint. For example, changing the hint from "Name" to "Surname" while the box
            ' shows "Name" makes it show "Surname". A hint put in the box is shown in grey.
            If Me.C1TextBox1.Text = "" OrElse Me.C1TextBox1.Text = tmpCurrent Then
                If value <> "" Then Me.C1TextBox1.ForeColor = Color.FromArgb(255, 127, 127, 127)
                Me.C1TextBox1.Text = value
            End If
        End Set
    End Property

    Private Sub C1TextBox1_GotFocus(sender As Object, e As System.EventArgs) Handles C1TextBox1.Enter
        ' Entering the box clears a hint that is still shown and switches to white text in dark
        ' mode, or black otherwise, so typed text no longer appears grey.
        If Not Me._HintText = "" Then
            If Me.C1TextBox1.Text = Me._HintText Then
                Me.C1TextBox1.Text = ""
                If _comodMain.UseRebrandDarkMode = True Then
                    Me.C1TextBox1.ForeColor = Color.White
                Else
                    Me.C1TextBox1.ForeColor = Color.Black
                End If
            End If
        End If
        'This is a work-around to deal with the problem of OSK stealing focus when BridaTo launches on a TouchScreen device starting up in Kiosk Mode...
        Dim bIsKiosk As Boolean = _comodMain.gbKioskMode
        ' The restart runs on every entry into the box, but only in kiosk mode, with no
        ' command-line arguments and no debugger attached.
        If bIsKiosk = True Then
            If My.Application.CommandLineArgs.Count = 0 Then
                If System.Diagnostics.Debugger.IsAttached = False Then Call Me.RestartOnScreenKeyboard()
            End If
        End If
        'This is a work-around to deal with the problem of OSK stealing focus when BridaTo launches on a TouchScreen device starting up in Kiosk Mode...
    End Sub

    Private Sub C1TextBox1_LostFocus(sender As Object, e As System.EventArgs) Handles C1TextBox1.Leave
        Try
            ' On leaving, an empty box gets the hint back in grey; any exception raised here is
            ' swallowed.
            If Not Me._HintText = "" Then
                If Me.C1TextBox1.Text = "" Then
                    C1TextBox1.Text = Me._HintText
                    Me.C1TextBox1.ForeColor = Color.FromArgb(255, 127, 127, 127)
                End If
            End If
        Catch : End Try
    End Sub

    Private Sub NewTextBox_TextChanged(sender As Object, e As System.EventArgs) Handles C1TextBox1.TextChanged
        ' Re-raising TextChanged on the outer control lets its subscribers see inner edits,
        ' including hint text put in or removed by the focus handlers.
        Call MyBase.OnTextChanged(e)
    End Sub

End Class
End Namespace
