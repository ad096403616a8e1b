Imports ObsaTo

''' <summary>What several test classes share.</summary>
Module TestSupport

    ''' <summary>Runs body against the vendor API stand-in (stubs/ApiServer) on a free port with empty data, signed in as the cafe's key.</summary>
    Friend Sub WithApi(body As Action(Of Core))
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim root = IO.Path.GetDirectoryName(GetType(TestSupport).Assembly.Location)
        Do Until IO.File.Exists(IO.Path.Combine(root, "stubs/ApiServer/start.sh"))
            root = IO.Path.GetDirectoryName(root)
            If root Is Nothing Then Throw New Exception("stubs/ApiServer/start.sh not found above the test assembly")
        Loop
        Dim data = IO.Path.Combine(IO.Path.GetTempPath, "api-" & Guid.NewGuid.ToString("N"))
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
