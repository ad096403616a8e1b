Imports System.Reflection
Imports ObsaTo
Imports WelroDex

''' <summary>What several test classes share.</summary>
Module TestSupport

    Friend Const All As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance

    Friend Function Run(typeName As String, name As String, ParamArray args As Object()) As Object
        Return GetType(clStaff).Assembly.GetType(typeName, True).InvokeMember(name, All Or BindingFlags.InvokeMethod, Nothing, Nothing, args)
    End Function

    Friend Function Member(o As Object, name As String, ParamArray args As Object()) As Object
        Dim t = o.GetType
        Do While t IsNot Nothing
            Dim f = t.GetField(name, All Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(o)
            Dim p = t.GetProperty(name, All Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(o)
            Dim m = t.GetMethod(name, All Or BindingFlags.DeclaredOnly)
            If m IsNot Nothing Then Return m.Invoke(o, If(m.GetParameters.Length = 2 AndAlso args.Length = 0, {o, EventArgs.Empty}, args))
            t = t.BaseType
        Loop
        Throw New MissingMemberException(o.GetType.Name, name)
    End Function

    ''' <summary>A port of 127.0.0.1 that is free now.</summary>
    Friend Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>The data folder of the stand-in that WithApi is running.</summary>
    Friend ApiData As String

    ''' <summary>Runs body against the vendor API stand-in (stubs/ApiServer) on a free port with empty data, signed in as the cafe's key.</summary>
    Friend Sub WithApi(body As Action(Of Core))
        Dim port = FreePort()
        Dim root = IO.Path.GetDirectoryName(GetType(TestSupport).Assembly.Location)
        Do Until IO.File.Exists(IO.Path.Combine(root, "stubs/ApiServer/start.sh"))
            root = IO.Path.GetDirectoryName(root)
            If root Is Nothing Then Throw New Exception("stubs/ApiServer/start.sh not found above the test assembly")
        Loop
        Dim data = IO.Path.Combine(IO.Path.GetTempPath, "api-" & Guid.NewGuid.ToString("N"))
        ApiData = data
        Dim psi As New Diagnostics.ProcessStartInfo("bash", IO.Path.Combine(root, "stubs/ApiServer/start.sh") & " " & port & " " & data) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using server = Diagnostics.Process.Start(psi)
            Try
                Dim api As New Core("hh-cafe-7f3a", "lPiGNredCdLK918mwXqNLTsASjaWiPiOx8PWiJtdUTs=", 0)
                api.SetRoutingServer(False, server.StandardOutput.ReadLine.Replace("https://", ""))
                body(api)
            Finally
                server.Kill()
                server.WaitForExit(5000)
                If IO.Directory.Exists(data) Then IO.Directory.Delete(data, True)
                ' start.sh gave Mono's listener the certificate for this port only.
                Dim cert = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "httplistener", CStr(port))
                IO.File.Delete(cert & ".cer")
                IO.File.Delete(cert & ".pvk")
            End Try
        End Using
    End Sub

End Module
