' Stands in for SQL Server: a test stand-in that speaks TDS and hands SQL to SQLite.
' Arguments: <port> <dataFolder> <user> <password>. Each connection is served on its own task.
Module Program
    Sub Main(args As String())
        Directory.CreateDirectory(args(1))
        Dim l As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        l.Start()
        Console.WriteLine("listening on 127.0.0.1:" & args(0))
        Console.Out.Flush()
        Do
            Dim s As New Session(l.AcceptTcpClient().GetStream(), args)
            Task.Run(AddressOf s.Serve)
        Loop
    End Sub
End Module
