' Stand-in for SQL Server: listens on 127.0.0.1 and serves every client connection on its own
' thread. Usage: mono SqlServer.exe <port> <sqlite-db-file> [schema-script.sql ...]
' A new database file gets the scripts run into it. Port 0 takes a free port; the line
' "ready <port>" tells that the server is listening.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServer.exe <port> <sqlite-db-file> [schema-script.sql ...]")
            Return 2
        End If
        Try
            SqlBridge.Open(args(1), args.Skip(2))
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try

        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("ready " & CType(listener.LocalEndpoint, IPEndPoint).Port)
        Console.Out.Flush()
        Do
            Dim session As New TdsSession(listener.AcceptTcpClient())
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Function

End Module
