' Presents an exception as a dialog with its message, an expandable details box holding the
' application name, version and full exception text, and buttons to carry on or quit. The
' constructor builds all displayed text and picks the starting layout, and the Shown handler then
' logs the exception unless a debugger is attached. A timer toggles TopMost on each tick; the
' Details and Quit buttons stop it while they work. Quit is public and set only when the user
' confirms quitting.
Namespace WelroDex
Public Class frmError
    Dim ShowDetails As Boolean
    Dim Err As Exception
    Public Quit As Boolean = False
    ''' <summary>
    ''' Form heights with details shown and hidden. In capture mode both grow by the found control's
    ''' height plus 10, so a 40-pixel control gives 369 and 229.
    ''' </summary>
    Dim ExpandedHeight As Integer = 319
    Dim CollapsedHeight As Integer = 179

    Sub New(ByVal e As Exception)
        Dim _controls() As Control
        Dim newSize As Size

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            AppSettings.ControlHelpers.ReplaceTitleBar(Me)

            ' Searches nested containers too, by a name taken from the string table; when a match
            ' exists it is raised and the overlay panel fills the form.
            _controls = Me.Controls.Find(StringTable.StringTable.GetMessageText(221728), True)

            If _controls IsNot Nothing AndAlso _controls.Length > 0 Then
                _controls(0).BringToFront()

                nlpnlOverlay.Visible = True

                CollapsedHeight = CollapsedHeight + _controls(0).Height + 10
                ExpandedHeight = ExpandedHeight + _controls(0).Height + 10

                ' Widens the form by 40 percent, so 400 pixels become 560, with CInt rounding any
                ' fraction.
                newSize = New Size(CInt(Me.Width * 1.4), CollapsedHeight)

                Me.Size = newSize

                nlpnlOverlay.Dock = DockStyle.Fill
                nlpnlOverlay.BringToFront()
            End If

            AppSettings.ControlHelpers.ReplaceControl(Label1, NewLabel1)
            AppSettings.ControlHelpers.ReplaceControl(Label8, NewLabel2)
            AppSettings.ControlHelpers.ReplaceControl(lblErr, nllblerr)
            AppSettings.ControlHelpers.ReplaceControl(btnDetails, nlbtnDetails)
            AppSettings.ControlHelpers.ReplaceControl(btnIgnore, nlbtnIgnore)
            AppSettings.ControlHelpers.ReplaceControl(btnQuit, nlbtnQuit)
            AppSettings.ControlHelpers.ReplaceControl(txtErr, nltxterr)
            AppSettings.ControlHelpers.ReplaceControl(grpErr, nlgrpErr)
        Else
            ' Outside capture mode the overlay stays hidden and the form starts at the collapsed
            ' height of 179.
            nlpnlOverlay.Visible = False

            Me.Height = CollapsedHeight
        End If

        Err = e

        lblErr.Text = e.Message

        ' Details read as assembly name, major.minor.build, a separator, the revision, another
        ' separator, then the exception's ToString with its stack trace.
        txtErr.Text = My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(51200) & _
                            CStr(My.Application.Info.Version.Major) & "." & _
                            CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Build) & _
                            StringTable.StringTable.GetMessageText(51208) & CStr(My.Application.Info.Version.Revision) & _
                            StringTable.StringTable.GetMessageText(4824) & e.ToString()

        ' Starts hidden to match ShowDetails being False and the collapsed height.
        grpErr.Visible = False

        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)

        Me.Text = StringTable.StringTable.GetMessageText(221752) & My.Application.Info.AssemblyName & _
                            StringTable.StringTable.GetMessageText(51200) & CStr(My.Application.Info.Version.Major) & "." & _
                            CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Build) & _
                            StringTable.StringTable.GetMessageText(51208) & CStr(My.Application.Info.Version.Revision)
    End Sub

    Private Sub frmError_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Under a debugger nothing is logged and Ignore is always offered; otherwise Ignore's
        ' visibility follows App.RosterHelpers.ShowInactive.
        If Not Debugger.IsAttached Then
            Try

                ErrorUtilsv2_0.modAPIErrorv2_1.Log(Nothing, Cloud.Session.modSession.Username, Err, True, True)

            Catch ex As Exception

                ' If the main logger throws, the second logger is tried, and only if that also
                ' throws is the logging failure shown to the user.
                Try
                    _comodMain.LogError(ex, "")
                Catch ex2 As Exception
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "CAUGHT EXCEPTION WHILE TRYING TO LOG ERROR! " & vbCrLf & ex.Message, MsgBoxStyle.Critical, Nothing)
                End Try

            End Try

            btnIgnore.Visible = App.RosterHelpers.ShowInactive
        Else
            btnIgnore.Visible = True
        End If
    End Sub

    Private Sub btnDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        tmrBF.Stop()

        ' Flips on each click, so the first click expands and shows the details group.
        ShowDetails = Not ShowDetails

        If ShowDetails = True Then
            Me.Height = Me.ExpandedHeight

            grpErr.Visible = True
        Else
            Me.Height = Me.CollapsedHeight

            grpErr.Visible = False
        End If

        tmrBF.Start()
    End Sub

    Private Sub btnIgnore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIgnore.Click
        tmrBF.Stop()

        ' Runs the startup task before the dialog closes.
        StartupHelpers.StartupTasks.RunStartupTask()

        Me.Close()
    End Sub

    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        tmrBF.Stop()

        ' No is the default button; any answer other than Yes leaves the dialog open.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Sure??", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) <> Windows.Forms.DialogResult.Yes Then Exit Sub

        Quit = True

        Me.Close()

        ' Errors from Application.Exit are ignored, and End then stops the process either way.
        Try

            Application.Exit()

        Catch ex As Exception
        End Try

        End
    End Sub

    Private Sub frmError_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Timer starts on load, before the form is skinned and fitted to the screen.
        tmrBF.Start()
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub tmrBF_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrBF.Tick
        ' Setting TopMost on and straight off raises the window above others without pinning it
        ' there.
        Me.TopMost = True

        Me.TopMost = False
    End Sub
End Class
End Namespace
