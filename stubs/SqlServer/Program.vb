' Stand-in for Microsoft SQL Server, for the program's SQL jobs on a machine without one. It listens
' on a loopback port, speaks the part of TDS 7.4 that Mono's SqlClient uses, checks one SQL login,
' and keeps each database as a SQLite file (name.db) in its data folder.
'   mono SqlServer.exe PORT DATA_FOLDER LOGIN PASSWORD [SCRIPT.sql]
' The script, run at start, holds blocks split by GO lines: CREATE DATABASE x, USE x, or SQL for
' the current database.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Public DataFolder As String
    Public Login As String
    Public Password As String

    Function Main(ByVal args() As String) As Integer
        If args.Length < 4 Then
            Console.Error.WriteLine("usage: SqlServer.exe PORT DATA_FOLDER LOGIN PASSWORD [SCRIPT.sql]")
            Return 2
        End If
        DataFolder = Path.GetFullPath(args(1))
        Login = args(2)
        Password = args(3)
        Directory.CreateDirectory(DataFolder)
        If args.Length > 4 Then Engine.RunScript(File.ReadAllText(args(4)))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," & args(0))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New TdsSession(client)
            Call New Thread(AddressOf session.Run) With {.IsBackground = True}.Start()
        Loop
    End Function
End Module
