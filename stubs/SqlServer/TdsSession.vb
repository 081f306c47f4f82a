' Stand-in for Microsoft SQL Server (see Program.vb): one client connection, spoken in TDS 7.4.
Imports System.Net.Sockets

Class TdsSession
    Private ReadOnly Client As TcpClient
    Private ReadOnly Net As NetworkStream
    Private Database As String = "master"
    ''' <summary>The tokens of the reply being built.</summary>
    Private Out As New MemoryStream

    Public Sub New(ByVal client As TcpClient)
        Me.Client = client
        Net = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim msg() As Byte = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : Prelogin()
                    Case &H10 : If Not Login7(msg) Then Exit Do
                    Case &H1 : Execute(Ucs2(msg, HeadersLength(msg), msg.Length - HeadersLength(msg)), Nothing, False)
                    Case &H3 : Rpc(msg)
                    ' An attention is only acknowledged here, since each batch has already run to
                    ' its end before the next message is read, so nothing is cancelled as SQL
                    ' Server would cancel a running batch.
                    Case &H6 : Done(&HFD, &H20, 0)
                End Select
                Send(type)
            Loop
        Catch ex As IOException
        Finally
            Client.Close()
        End Try
    End Sub

    ' ---- packets ----
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Dim head(7) As Byte
        Do
            If Not ReadFull(head) Then Return Nothing
            type = head(0)
            Dim data((head(2) * 256 + head(3)) - 9) As Byte
            If Not ReadFull(data) Then Return Nothing
            body.Write(data, 0, data.Length)
            If (head(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadFull(ByVal buffer() As Byte) As Boolean
        Dim got As Integer = 0
        While got < buffer.Length
            Dim n As Integer = Net.Read(buffer, got, buffer.Length - got)
            If n = 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Sends the reply built in Out as tabular-result packets of at most 4096 bytes.</summary>
    Private Sub Send(ByVal requestType As Byte)
        Dim data() As Byte = Out.ToArray()
        Out = New MemoryStream
        If data.Length = 0 Then Exit Sub
        Dim pos As Integer = 0, id As Byte = 1
        Do
            Dim n As Integer = Math.Min(4088, data.Length - pos)
            Dim last As Boolean = pos + n = data.Length
            Dim head() As Byte = {4, If(last, 1, 0), (n + 8) \ 256, (n + 8) Mod 256, 0, 0, id, 0}
            Net.Write(head, 0, 8)
            Net.Write(data, pos, n)
            pos += n : id = (id + 1) Mod 256
            If last Then Exit Do
        Loop
    End Sub

    ' ---- writing tokens ----
    Private Sub W(ByVal ParamArray bytes() As Byte)
        Out.Write(bytes, 0, bytes.Length)
    End Sub
    Private Sub W16(ByVal v As Integer)
        W(BitConverter.GetBytes(CUShort(v And &HFFFF)))
    End Sub
    Private Sub W32(ByVal v As Integer)
        W(BitConverter.GetBytes(v))
    End Sub
    Private Sub W64(ByVal v As Long)
        W(BitConverter.GetBytes(v))
    End Sub
    Private Sub WBVarChar(ByVal s As String)
        W(CByte(s.Length)) : W(Encoding.Unicode.GetBytes(s))
    End Sub
    Private Sub WUsVarChar(ByVal s As String)
        W16(s.Length) : W(Encoding.Unicode.GetBytes(s))
    End Sub
    ''' <summary>A token whose body is written by fill, after a USHORT length.</summary>
    Private Sub Token(ByVal type As Byte, ByVal fill As Action)
        Dim outer As MemoryStream = Out
        Out = New MemoryStream
        fill()
        Dim body() As Byte = Out.ToArray()
        Out = outer
        W(type) : W16(body.Length) : W(body)
    End Sub
    Private Sub Done(ByVal type As Byte, ByVal status As Integer, ByVal count As Long)
        W(type) : W16(status) : W16(0) : W64(count)
    End Sub
    Private Sub ErrorToken(ByVal e As SqlError)
        Token(&HAA, Sub()
                        W32(e.Number) : W(1) : W(e.Severity)
                        WUsVarChar(e.Message) : WBVarChar("STANDIN") : WBVarChar("") : W32(1)
                    End Sub)
    End Sub

    ' ---- login ----
    Private Sub Prelogin()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS
        Dim data()() As Byte = {New Byte() {16, 0, 15, 160, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset As Integer = data.Length * 5 + 1
        For i As Integer = 0 To data.Length - 1
            W(CByte(i), offset \ 256, offset Mod 256, 0, data(i).Length)
            offset += data(i).Length
        Next
        W(&HFF)
        For Each d As Byte() In data : W(d) : Next
    End Sub

    Private Function Login7(ByVal msg() As Byte) As Boolean
        Dim field = Function(at As Integer) Ucs2(msg, BitConverter.ToUInt16(msg, at), BitConverter.ToUInt16(msg, at + 2) * 2)
        Dim user As String = field(40)
        Dim pwBytes() As Byte = New Byte(BitConverter.ToUInt16(msg, 46) * 2 - 1) {}
        Array.Copy(msg, BitConverter.ToUInt16(msg, 44), pwBytes, 0, pwBytes.Length)
        For i As Integer = 0 To pwBytes.Length - 1
            Dim b As Integer = pwBytes(i) Xor &HA5
            pwBytes(i) = CByte(((b And &HF) << 4) Or (b >> 4))
        Next
        If user <> Program.Login OrElse Encoding.Unicode.GetString(pwBytes) <> Program.Password Then
            ErrorToken(New SqlError(18456, 14, "Login failed for user '" & user & "'."))
            Done(&HFD, 2, 0)
            Send(&H10)
            Return False
        End If
        ' The database named at login is echoed in the ENVCHANGE token but never passed to
        ' Engine.Run, and its existence is not checked, unlike SQL Server, which fails the login
        ' for an unknown database.
        If field(68) <> "" Then Database = field(68)
        Token(&HE3, Sub()
                        W(1) : WBVarChar(Database) : WBVarChar("master")
                    End Sub)
        Token(&HE3, Sub()
                        W(7) : W(5, 9, 4, &HD0, 0, &H34) : W(0)
                    End Sub)
        Token(&HAD, Sub()
                        W(1) : W(&H74, 0, 0, 4) : WBVarChar("SQL Server stand-in") : W(16, 0, 15, 160)
                    End Sub)
        Done(&HFD, 0, 0)
        Return True
    End Function

    ' ---- requests ----
    Private Shared Function HeadersLength(ByVal msg() As Byte) As Integer
        Return BitConverter.ToInt32(msg, 0)
    End Function

    Private Shared Function Ucs2(ByVal msg() As Byte, ByVal at As Integer, ByVal count As Integer) As String
        Return Encoding.Unicode.GetString(msg, at, count)
    End Function

    ''' <summary>sp_executesql: the statement, the parameter list, then the parameters' values.</summary>
    Private Sub Rpc(ByVal msg() As Byte)
        Dim r As New TdsReader(msg, HeadersLength(msg))
        Dim nameLength As Integer = r.U16()
        Dim proc As String = If(nameLength = &HFFFF, r.U16().ToString(), r.Text(nameLength))
        r.U16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While Not r.AtEnd
            Dim name As String = r.Text(r.U8())
            r.U8()
            values.Add(New KeyValuePair(Of String, Object)(name, r.Value()))
        End While
        ' Only sp_executesql, by name or as procedure ID 10, is run here; any other procedure
        ' gives error 2812, which SQL Server raises only for procedures that do not exist.
        If proc <> "10" AndAlso Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ErrorToken(New SqlError(2812, 16, "Could not find stored procedure '" & proc & "'."))
            Done(&HFE, 2, 0)
            Exit Sub
        End If
        Execute(values(0).Value.ToString(), values.Skip(2).ToList(), True)
    End Sub

    ''' <summary>Runs each statement of a batch; the first error ends it.</summary>
    Private Sub Execute(ByVal sql As String, ByVal params As List(Of KeyValuePair(Of String, Object)), ByVal rpc As Boolean)
        Dim doneType As Byte = If(rpc, &HFF, &HFD)
        Dim statements As List(Of String) = Engine.SplitStatements(sql)
        Dim fmtOnly As Boolean = False
        For i As Integer = 0 To statements.Count - 1
            Dim more As Integer = If(i < statements.Count - 1 OrElse rpc, 1, 0)
            Try
                Dim result As Engine.Result = Engine.Run(statements(i), params, fmtOnly)
                If result.Columns IsNot Nothing Then WriteResult(result)
                Done(doneType, more Or If(result.Count >= 0, &H10, 0), Math.Max(result.Count, 0))
            Catch ex As Exception
                ErrorToken(If(TryCast(ex, SqlError), Engine.AsSqlError(ex)))
                Done(doneType, If(rpc, 1, 0) Or 2, 0)
                ' The first error ends the whole batch here, whereas SQL Server goes on with the
                ' next statement after most statement-level errors.
                Exit For
            End Try
        Next
        If rpc Then
            W(&H79) : W32(0)
            Done(&HFE, 0, 0)
        End If
    End Sub

    Private Sub WriteResult(ByVal result As Engine.Result)
        W(&H81) : W16(result.Columns.Count)
        For Each c As Engine.Column In result.Columns
            W32(0) : W16(9) : W(c.TdsType)
            Select Case c.TdsType
                Case &H6A : W(17, c.Precision, c.Scale)
                Case &HE7 : W16(c.Size) : W(9, 4, &HD0, 0, &H34)
                Case &HA5 : W16(c.Size)
                Case Else : W(CByte(c.Size))
            End Select
            WBVarChar(c.Name)
        Next
        For Each row As Object() In result.Rows
            W(&HD1)
            For i As Integer = 0 To row.Length - 1
                WriteValue(result.Columns(i), row(i))
            Next
        Next
    End Sub

    Private Sub WriteValue(ByVal c As Engine.Column, ByVal v As Object)
        Dim isNull As Boolean = v Is Nothing OrElse IsDBNull(v)
        Select Case c.TdsType
            Case &HE7, &HA5
                Dim data() As Byte = Nothing
                If Not isNull Then data = If(c.TdsType = &HE7, Encoding.Unicode.GetBytes(v.ToString()), CType(v, Byte()))
                If c.Size <> &HFFFF Then
                    If isNull Then W16(&HFFFF) Else W16(data.Length) : W(data)
                ElseIf isNull Then
                    W64(-1)
                Else
                    W64(data.Length)
                    If data.Length > 0 Then W32(data.Length) : W(data)
                    W32(0)
                End If
            Case Else
                If isNull Then W(0) : Exit Sub
                Select Case c.TdsType
                    Case &H26 : W(CByte(c.Size)) : If c.Size = 8 Then W64(Convert.ToInt64(v)) Else W32(Convert.ToInt32(v))
                    Case &H68 : W(1, If(Convert.ToBoolean(v), 1, 0))
                    Case &H6D : W(8) : W(BitConverter.GetBytes(Convert.ToDouble(v)))
                    Case &H6F
                        Dim d As Date = Convert.ToDateTime(v)
                        W(8) : W32((d.Date - #1/1/1900#).Days) : W32(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                    Case &H6A
                        Dim scaled As Decimal = Decimal.Round(Math.Abs(Convert.ToDecimal(v)) * CDec(Math.Pow(10, c.Scale)))
                        Dim bits() As Integer = Decimal.GetBits(scaled)
                        W(17, If(Convert.ToDecimal(v) < 0, 0, 1)) : W32(bits(0)) : W32(bits(1)) : W32(bits(2)) : W32(0)
                End Select
        End Select
    End Sub
End Class

''' <summary>Reads an RPC request's parameters.</summary>
Class TdsReader
    Private ReadOnly Msg() As Byte
    Private Pos As Integer

    Public Sub New(ByVal msg() As Byte, ByVal start As Integer)
        Me.Msg = msg
        Pos = start
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Msg.Length
        End Get
    End Property

    Public Function U8() As Integer
        Pos += 1
        Return Msg(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(Msg, Pos - 2)
    End Function
    Public Function Bytes(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(Msg, Pos, b, 0, n)
        Pos += n
        Return b
    End Function
    Public Function Text(ByVal chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    ''' <summary>A TYPE_INFO and the value after it.</summary>
    Public Function Value() As Object
        Dim type As Integer = U8()
        Select Case type
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim max As Integer = U16()
                Dim isText As Boolean = type <> &HA5 AndAlso type <> &HAD
                If isText Then Bytes(5)
                Dim data() As Byte
                If max = &HFFFF Then
                    Dim total As Long = BitConverter.ToInt64(Bytes(8), 0)
                    If total = -1 Then Return DBNull.Value
                    Dim all As New MemoryStream
                    Do
                        Dim n As Integer = BitConverter.ToInt32(Bytes(4), 0)
                        If n = 0 Then Exit Do
                        all.Write(Bytes(n), 0, n)
                    Loop
                    data = all.ToArray()
                Else
                    Dim n As Integer = U16()
                    If n = &HFFFF Then Return DBNull.Value
                    data = Bytes(n)
                End If
                If Not isText Then Return data
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(data), Encoding.Default.GetString(data))
            Case &H6A, &H6C
                U8()
                U8()
                Dim scale As Integer = U8()
                Dim n As Integer = U8()
                If n = 0 Then Return DBNull.Value
                Dim sign As Integer = U8()
                Dim m() As Byte = Bytes(n - 1)
                ReDim Preserve m(15)
                Dim d As New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), sign = 0, CByte(scale))
                Return d
            Case Else
                ' INTN, BITN, FLTN, DATETIMN, MONEYN: a maximum length, then the value's length
                U8()
                Dim n As Integer = U8()
                If n = 0 Then Return DBNull.Value
                Dim b() As Byte = Bytes(n)
                Select Case type
                    Case &H26 : Return If(n = 8, BitConverter.ToInt64(b, 0), If(n = 4, BitConverter.ToInt32(b, 0), If(n = 2, BitConverter.ToInt16(b, 0), CInt(b(0)))))
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(n = 8, BitConverter.ToDouble(b, 0), BitConverter.ToSingle(b, 0))
                    Case &H6F : Return #1/1/1900#.AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
                    Case Else : Return Nothing
                End Select
        End Select
    End Function
End Class
