' Configures the application framework for a single-instance Windows Forms program and runs a
' gated startup before any main form exists. The constructor hooks assembly resolution to
' EmbeddedAssembly. Startup checks the upgrade state and date parsing, loads machine and location
' settings, and runs a splash or capture form in a message loop; it may also restart into the new
' look. The value of ControlHelpers.CaptureInProgress left by Startup then decides which main form
' OnCreateMainForm builds. Shutdown can blank stored API credentials, and both unhandled-exception
' paths log the error, show frmError and end the process.
Imports System.Net
Imports Microsoft.VisualBasic.ApplicationServices
Imports WelroDex
Imports App
Imports AppSettings
Imports Helpers2
Imports MessageDialogs

Namespace My
Partial Friend Class MyApplication

    <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Sub New()
        MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
        Me.IsSingleInstance = True
        Me.EnableVisualStyles = True
        Me.SaveMySettingsOnExit = False
        Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterAllFormsClose
        ' The resolve handler is registered before any form is created, so assemblies the runtime
        ' cannot bind normally are requested from EmbeddedAssembly the first time their types are
        ' touched.
        EmbeddedAssembly.Load("", "")
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
    End Sub

    <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
    Protected Overrides Sub OnCreateMainForm()
        ' This runs only if Startup finished with e.Cancel False, so the flag holds its final
        ' value, including the user's answer to the new-look prompt.
        If ControlHelpers.CaptureInProgress Then
            Me.MainForm = My.Forms.frmNewLookMain
        Else
            Me.MainForm = My.Forms.frmMain
        End If
    End Sub

    Private Function CurrentDomain_AssemblyResolve(sender As Object, args As ResolveEventArgs) As System.Reflection.Assembly
        ' The full display name is passed through unchanged; if Nothing comes back, the runtime
        ' reports the load failure in the usual way.
        Return EmbeddedAssembly.Get(args.Name)
    End Function

    Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
        If _comodMain.gfrmDebugAPI IsNot Nothing Then
            _comodMain.gfrmDebugAPI.Close()
            _comodMain.gfrmDebugAPI = Nothing
        End If
        ' When launched with two or more arguments, location settings are re-read. If both key and
        ' secret are set, the credentials are cleared, the location id is reset to 0, the username
        ' that Startup captured in sDebugMainSiteName is restored, and the result is saved.
        If My.Application.CommandLineArgs.Count > 1 Then
            _comodSerialise.ReadLocationSettings()
            If _comodFiles.AppCredentials.APIKey <> "" AndAlso _comodFiles.AppCredentials.APISecret <> "" Then
                _comodFiles.AppCredentials.APIKey = ""
                _comodFiles.AppCredentials.APISecret = ""
                _comodFiles.AppCredentials.APILocId = 0
                _comodFiles.AppCredentials.Username = _comodMain.sDebugMainSiteName
                _comodSerialise.WriteLocationSettings()
            End If
        End If
    End Sub

    Private Sub MyApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
        Dim frmLayout As RosterForms.RosterForm

        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException
        ' Cancel is set first so that every Exit Sub below stops the application; only the last
        ' line of this handler lets startup continue.
        e.Cancel = True

        Try
            ' TLS 1.2 is OR-ed into the protocols already enabled, so none are removed; a failure
            ' here is ignored and startup carries on.
            ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12
        Catch ex As Exception
        End Try
        ' If() turns a missing variable into an empty string rather than Nothing.
        _comodMain.gsApiServer = If(Environment.GetEnvironmentVariable("WELRODEX_API_SERVER"), "")

        If _comodMain.UpgradeProcessIsRunning(My.Application.Info.AssemblyName) Then
            MessageBoxCompat.ShowMessage(Nothing, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Try
            ' If this conversion throws, startup stops after a message: dates are read day first.
            Dim dTest As Date = CDate("31/12/2000")
        Catch ex As Exception
            MessageBoxCompat.ShowMessage(Nothing, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End Try

        ' If the file exists, machine settings are loaded and the new look is forced on; otherwise
        ' GetNewLookSetting decides.
        RosterHelpers.IsFortnightly = My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "")
        If RosterHelpers.IsFortnightly Then
            _comodSerialise.ReadMachineSettings()
            ControlHelpers.CaptureInProgress = True
        Else
            _comodMain.GetNewLookSetting()
        End If

        ' The username is captured before CheckMachineSetup can replace the credentials; Shutdown
        ' writes it back.
        _comodMain.sDebugMainSiteName = _comodFiles.AppCredentials.Username
        ' With exactly five arguments, the machine setup check is skipped.
        If My.Application.CommandLineArgs.Count <> 5 Then
            If Not CheckMachineSetup() Then Exit Sub
        End If

        If Not ControlHelpers.CaptureInProgress Then
            SkinModule.ActiveColors = SkinModule.ResolveColorScheme()
        End If

        If ControlHelpers.CaptureInProgress Then
            ' With arguments or an attached debugger, the user is asked: No keeps the new look,
            ' and Yes falls back to the legacy look.
            If My.Application.CommandLineArgs.Count > 0 OrElse Debugger.IsAttached Then
                ControlHelpers.CaptureInProgress = (MessageBoxCompat.ShowMessage(Nothing, "", MsgBoxStyle.YesNo, Nothing) = DialogResult.No)
            End If
        End If

        If ControlHelpers.CaptureInProgress Then
            RosterHelpers.SessionSource = New PrintLibrary.MainForm()
        Else
            RosterHelpers.SessionSource = New MessagingLibrary.SplashForm()
        End If
        RosterHelpers.SessionSource.Show()
        RosterHelpers.SessionSource.Refresh()

        ' DoEvents keeps the form responsive while this loop waits for the form to set
        ' _closeRequested; _proceedToApp then decides whether startup goes on.
        Do Until RosterHelpers.SessionSource._closeRequested
            Me.DoEvents()
        Loop

        If Not RosterHelpers.SessionSource._proceedToApp Then
            RosterHelpers.SessionSource = Nothing
            Exit Sub
        End If

        _comodSerialise.ReadMachineSettings()
        ' Machine settings follow the GarviDex flag. When legacy look becomes disabled and this
        ' machine is not yet on the new look, SwitchToNewLook saves the settings and restarts, so
        ' the write below is not needed on that path.
        If _comodFiles.GarviDex.DisableLegacyLook <> _comodFiles.Machine.LegacyLookDisabledInGarviDexSettings Then
            _comodFiles.Machine.LegacyLookDisabledInGarviDexSettings = _comodFiles.GarviDex.DisableLegacyLook
            If _comodFiles.Machine.LegacyLookDisabledInGarviDexSettings Then
                ' The flag is already updated in memory, so SwitchToNewLook's save records it
                ' along with UseNewLook.
                If Not _comodFiles.Machine.UseNewLook Then
                    SwitchToNewLook()
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            _comodSerialise.WriteMachineSettings()
        End If

        If Not ControlHelpers.CaptureInProgress Then
            ' ForceNewLook is consulted only on the legacy path; e.Cancel is set again so the
            ' current process stops while the restart takes over.
            If _comodMain.ForceNewLook() Then
                RosterHelpers.IsFortnightly = True
                SwitchToNewLook()
                e.Cancel = True
                Exit Sub
            End If
        End If

        If _comodFiles.Machine.LegacyLookDisabledInGarviDexSettings Then
            RosterHelpers.IsFortnightly = True
        End If

        ' The form is sized to the primary working area and its buttons are placed from the bottom
        ' in 52-pixel steps. For example, a height of 1040 puts Close at 954, Save at 902 and
        ' Delete at 850, and the menu panel becomes 1008 tall.
        frmLayout = New RosterForms.RosterForm()
        frmLayout.SetBounds(0, 0, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height)
        frmLayout.btnClose.SetBounds(0, frmLayout.Height - 86, 0, 0, BoundsSpecified.Location)
        frmLayout.btnSave.SetBounds(0, frmLayout.Height - 138, 0, 0, BoundsSpecified.Location)
        frmLayout.btnDelete.SetBounds(0, frmLayout.Height - 190, 0, 0, BoundsSpecified.Location)
        frmLayout.pnlMenu.Height = frmLayout.Height - 32
        frmLayout = Nothing

        e.Cancel = False
    End Sub

    Private Sub SwitchToNewLook()
        ' The setting is written before RestartMe, so the restarted process reads UseNewLook as
        ' True.
        _comodFiles.Machine.UseNewLook = True
        ControlHelpers.CaptureInProgress = True
        _comodSerialise.WriteMachineSettings()
        _comodUpgrade.RestartMe(Nothing)
    End Sub

    Private Sub MyApplication_StartupNextInstance(sender As Object, e As StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
        Dim currentProcess As Process = Process.GetCurrentProcess()
        ' This runs in the first instance when a second launch is redirected to it. Other
        ' processes with the same name and no main window handle are killed, and kill failures are
        ' ignored.
        Dim processes As Process() = Process.GetProcessesByName(currentProcess.ProcessName)
        If processes.Length > 1 Then
            For i As Integer = processes.Length - 1 To 0 Step -1
                If processes(i).Id <> currentProcess.Id Then
                    If processes(i).MainWindowHandle = CType(0, IntPtr) Then
                        Try
                            processes(i).Kill()
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next
        End If
        processes = Process.GetProcessesByName(currentProcess.ProcessName)
        ' The running instance's window is brought to the front instead of opening a second copy.
        e.BringToForeground = True
    End Sub

    Private Sub MyApplication_UnhandledException(sender As Object, e As Global.Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        Try
            ' If logging itself throws, the exception message is shown in a message box instead.
            ' frmError is always shown afterwards, and End stops the process once it closes.
            _comodMain.LogError(e.Exception, "")
        Catch ex As Exception
            MessageBoxCompat.ShowMessage(Nothing, "" & e.Exception.Message, MsgBoxStyle.Critical, Nothing)
        End Try
        Dim frm As New frmError(e.Exception)
        frm.ShowDialog()
        e.ExitApplication = frm.Quit
        End
    End Sub

    Private Sub CurrentDomain_UnhandledException(sender As Object, e As Global.System.UnhandledExceptionEventArgs)
        Dim frm As frmError
        Try
            ' This handler catches exceptions the framework handler does not see, and the logging
            ' fallback matches the framework handler's. ExceptionObject is cast to Exception for
            ' logging and for frmError.
            _comodMain.LogError(CType(e.ExceptionObject, Exception), "")
        Catch ex As Exception
            MessageBoxCompat.ShowMessage(Nothing, "" & CallByName(e.ExceptionObject, "", CallType.Get), MsgBoxStyle.Critical, Nothing)
        End Try
        frm = New frmError(CType(e.ExceptionObject, Exception))
        frm.ShowDialog()
        CallByName(e.ExceptionObject, "", CallType.Let, frm.Quit)
        End
    End Sub

    Private Function CheckMachineSetup() As Boolean
        Dim frm As frmSetupMachine
        _comodSerialise.ReadLocationSettings()
        ' Holding Ctrl and Shift at launch reopens setup even when an API key is already stored.
        If (My.Computer.Keyboard.CtrlKeyDown AndAlso My.Computer.Keyboard.ShiftKeyDown) OrElse _comodFiles.AppCredentials.APIKey = "" Then
            frm = New frmSetupMachine()
            If ControlHelpers.CaptureInProgress Then
                frm = New frmNewLookSetupMachine(_comodFiles.AppCredentials)
            Else
                frm = New frmSetupMachine(_comodFiles.AppCredentials)
            End If
            frm.ShowDialog()
            ' A cancelled dialog returns False, and Startup then exits with e.Cancel still True.
            ' Otherwise the returned location is cloned into AppCredentials and saved.
            If frm.Cancelled Then
                Return False
            End If
            _comodFiles.AppCredentials = _comodMain.Clone(Of clLocation)(frm.retLoc)
            _comodSerialise.WriteLocationSettings()
        End If
        Return True
    End Function

End Class
End Namespace
