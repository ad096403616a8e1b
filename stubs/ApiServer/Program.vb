' Stand-in for the vendor's cloud API that ObsaTo.Core calls (see Server.vb). Started by
' start.sh: ApiServer.exe --port N [--data FOLDER] [--config ApiData.json]; prints its address,
' which is what the program's ApiServer setting and Core.SetRoutingServer take (localhost:N).
Module Program

    Sub Main(args As String())
        Dim port As Integer = 8443
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Dim dataFolder As String = Path.Combine(here, "data")
        Dim config As String = Path.Combine(here, "ApiData.json")
        For i As Integer = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--data" : dataFolder = args(i + 1)
                Case "--config" : config = args(i + 1)
            End Select
        Next
        Dim srv As New Server(config, dataFolder)
        srv.Start(port)
        Console.WriteLine("https://localhost:" & port)
        Console.Out.Flush()
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
