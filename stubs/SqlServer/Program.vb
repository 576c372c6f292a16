' Stand-in for Microsoft SQL Server, which cannot be had here. It listens on 127.0.0.1, speaks as
' much TDS 7.4 as Mono's System.Data.SqlClient needs for LanlaTro's calls, and hands the SQL to
' SQLite (Microsoft.Data.Sqlite), one database file a database name in the folder it is given.
' Usage: SqlServer PORT FOLDER (port 0 takes a free one); it prints the port it listens on.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServer PORT FOLDER")
            Return 2
        End If
        Dim klasor = IO.Path.GetFullPath(args(1))
        IO.Directory.CreateDirectory(klasor)
        Dim dinleyici As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        dinleyici.Start()
        Console.WriteLine("listening on 127.0.0.1," & CType(dinleyici.LocalEndpoint, IPEndPoint).Port)
        Do
            Dim oturum As New Oturum(dinleyici.AcceptTcpClient(), klasor)
            Dim parcacik As New Thread(AddressOf oturum.Calis) With {.IsBackground = True}
            parcacik.Start()
        Loop
    End Function
End Module
