Imports System.Net.Sockets
Module modWinsockFunctions
    ''' <summary>
    ''' Messages are framed by this marker, and DataArrival splits the incoming stream on it.
    ''' </summary>
    Public Const EOM As String = "<EOM>"
    Public nWinsock As New ArrayList
    Public lisSock As New Winsock
    Public RMT_Port As Integer = 4040
    ''' <summary>
    ''' Each accepted connection gets its own Winsock with an empty Data buffer. It is kept in
    ''' nWinsock until its state becomes Closed.
    ''' </summary>
    Public Sub ConnectionRequest(sender As Winsock, requestID As Socket)
        Dim WSock As New Winsock
        WSock.Data = ""
        WSock.Accept(requestID)
        nWinsock.Add(WSock)
        AddHandler WSock.StateChanged, AddressOf ChangeSock
        AddHandler WSock.DataArrival, AddressOf DataArrival
    End Sub
    Public Sub ChangeSock(sender As Winsock, state As WinsockStates)
        If state = WinsockStates.Closed Then
            nWinsock.Remove(sender)
        End If
    End Sub
    Public Sub DataArrival(sender As Winsock, BytesTotal As Integer)
        Dim tmp As String = ""
        sender.GetData(tmp)
        sender.Data = sender.Data & tmp
        ' InStr is 1-based. For Data "abc<EOM>de", i is 4, the message is "abc", and Substring(i +
        ' 4) skips the 5-character marker and keeps "de" for the next chunk.
        Dim i As Integer = InStr(sender.Data, EOM)
        Do While i > 0
            tmp = sender.Data.Substring(0, i - 1)
            sender.Data = sender.Data.Substring(i + 4)
            ReciveData(sender, tmp)
            i = InStr(sender.Data, EOM)
        Loop
    End Sub
    Public Sub ReciveData(sender As Winsock, SendLine As String)

    End Sub
    Public Sub SendData(sender As Winsock, SendLine As String)

        ' The marker is appended so the receiving side can split messages the way DataArrival
        ' does.
        sender.Send(SendLine & EOM)
    End Sub
End Module
