Imports System.Net.Sockets

''' <summary>
''' 0 is closed; the other values follow the socket's life.
''' </summary>
Public Enum WinsockStates
    Closed = 0
    Connected = 7
End Enum

''' <summary>
''' An accepted TCP connection (modWinsockFunctions): DataArrival is raised for each block
''' received, GetData hands it over as text, and StateChanged tells when the peer closes.
''' </summary>
Public Class Winsock
    Public Data As String = ""
    Public Event StateChanged(ByVal sender As Winsock, ByVal state As WinsockStates)
    Public Event DataArrival(ByVal sender As Winsock, ByVal BytesTotal As Integer)

    Private Sock As Socket
    Private Buffer(8191) As Byte
    Private Received As String = ""

    Public Sub Accept(ByVal requestID As Socket)
        Sock = requestID
        RaiseEvent StateChanged(Me, WinsockStates.Connected)
        Sock.BeginReceive(Buffer, 0, Buffer.Length, SocketFlags.None, AddressOf OnReceive, Nothing)
    End Sub

    Private Sub OnReceive(ByVal ar As IAsyncResult)
        Dim n As Integer = 0
        Try
            n = Sock.EndReceive(ar)
        Catch ex As SocketException
        End Try
        If n = 0 Then
            Sock.Close()
            RaiseEvent StateChanged(Me, WinsockStates.Closed)
            Exit Sub
        End If
        Received &= System.Text.Encoding.UTF8.GetString(Buffer, 0, n)
        RaiseEvent DataArrival(Me, n)
        Sock.BeginReceive(Buffer, 0, Buffer.Length, SocketFlags.None, AddressOf OnReceive, Nothing)
    End Sub

    Public Sub GetData(ByRef Text As String)
        Text = Received
        Received = ""
    End Sub

    Public Sub Send(ByVal Text As String)
        Sock.Send(System.Text.Encoding.UTF8.GetBytes(Text))
    End Sub
End Class
