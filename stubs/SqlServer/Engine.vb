' Stand-in for Microsoft SQL Server (see Program.vb): the T-SQL that the program sends, run on the
' SQLite file of each database.
Class SqlError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public ReadOnly Severity As Byte

    Public Sub New(ByVal number As Integer, ByVal severity As Byte, ByVal message As String)
        MyBase.New(message)
        Me.Number = number
        Me.Severity = severity
    End Sub
End Class

Module Engine
    Class Column
        Public Name As String
        Public TdsType As Byte
        ''' <summary>Bytes: 4 or 8 for integers, 2 per character for nvarchar, &amp;HFFFF for max.</summary>
        Public Size As Integer
        Public Precision As Byte
        Public Scale As Byte
    End Class

    Class Result
        ''' <summary>Nothing when the statement returns no rows.</summary>
        Public Columns As List(Of Column)
        Public Rows As New List(Of Object())
        ''' <summary>Rows read or changed; -1 when none are counted.</summary>
        Public Count As Long = -1
    End Class

    Private Const SystemDatabases As String = "master,tempdb,model,msdb"
    Private ReadOnly DbLock As New Object

    ''' <summary>The user databases in the data folder, without their .db.</summary>
    Function UserDatabases() As List(Of String)
        Return Directory.GetFiles(DataFolder, "*.db").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n).ToList()
    End Function

    Function OpenDatabase(ByVal name As String) As SqliteConnection
        name = name.Trim("["c, "]"c)
        Dim file As String = UserDatabases().FirstOrDefault(Function(n) n.Equals(name, StringComparison.OrdinalIgnoreCase))
        If file Is Nothing Then Throw New SqlError(911, 16, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        Dim cnn As New SqliteConnection("Data Source=" & Path.Combine(DataFolder, file & ".db"))
        cnn.Open()
        Return cnn
    End Function

    Function SplitStatements(ByVal sql As String) As List(Of String)
        ' SqlClient appends " SET FMTONLY OFF;" to a schema-only query without a semicolon
        sql = Regex.Replace(sql, "\s+SET\s+FMTONLY\s+", ";SET FMTONLY ", RegexOptions.IgnoreCase)
        Dim list As New List(Of String)
        Dim current As New StringBuilder
        Dim quoted As Boolean = False
        For Each ch As Char In sql
            If ch = "'"c Then quoted = Not quoted
            If ch = ";"c AndAlso Not quoted Then
                list.Add(current.ToString()) : current.Clear()
            Else
                current.Append(ch)
            End If
        Next
        list.Add(current.ToString())
        Return list.Where(Function(s) s.Trim() <> "").ToList()
    End Function

    ''' <summary>Runs one statement. fmtOnly is SET FMTONLY: rows are described, not read.</summary>
    Function Run(ByVal sql As String, ByVal params As List(Of KeyValuePair(Of String, Object)), ByRef fmtOnly As Boolean) As Result
        Dim m As Match = Regex.Match(sql, "^\s*SET\s+(\w+)\s+(.*?)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If m.Success Then
            ' Every SET other than FMTONLY is accepted and ignored here, unlike SQL Server, which
            ' applies options such as NOCOUNT to the session.
            If m.Groups(1).Value.ToUpper() = "FMTONLY" Then fmtOnly = m.Groups(2).Value.ToUpper() = "ON"
            Return New Result
        End If
        m = Regex.Match(sql, "^\s*BACKUP\s+DATABASE\s+(\S+)\s+TO\s+DISK\s*=\s*'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
        If m.Success Then Return Backup(m.Groups(1).Value, m.Groups(2).Value.Replace("''", "'"))

        ' db.dbo.table names: the database picks the file, the table keeps its name
        Dim database As String = Nothing
        sql = Regex.Replace(sql, "(\[[^\]]+\]|\w+)\.dbo\.(\[[^\]]+\]|\w+)",
                            Function(n)
                                database = n.Groups(1).Value.Trim("["c, "]"c)
                                Dim table As String = n.Groups(2).Value.Trim("["c, "]"c)
                                If table.Equals("sysobjects", StringComparison.OrdinalIgnoreCase) Then
                                    ' sysobjects here lists only the tables, each with just name
                                    ' and xtype 'U'; SQL Server's has more columns and also lists
                                    ' views, procedures and other objects.
                                    Return "(SELECT name, 'U' AS xtype FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%')"
                                End If
                                Return "[" & table & "]"
                            End Function)
        sql = Regex.Replace(sql, "CONVERT\s*\(\s*DATETIME\s*,\s*('[^']*')\s*,\s*\d+\s*\)", "$1", RegexOptions.IgnoreCase)
        ' A statement with no db.dbo name runs against master here, whatever database the login
        ' chose, unlike SQL Server, which uses the session's current database.
        If database Is Nothing Then database = "master"

        SyncLock DbLock
            Using cnn As SqliteConnection = If(SystemDatabases.Split(","c).Contains(database.ToLower()), SystemCatalog(), OpenDatabase(database))
                Using cmd As New SqliteCommand(sql, cnn)
                    If params IsNot Nothing Then
                        For Each p As KeyValuePair(Of String, Object) In params
                            cmd.Parameters.AddWithValue(p.Key, p.Value)
                        Next
                    End If
                    Using reader As SqliteDataReader = cmd.ExecuteReader()
                        Dim result As New Result
                        If reader.FieldCount = 0 Then
                            result.Count = reader.RecordsAffected
                            Return result
                        End If
                        result.Columns = New List(Of Column)
                        For i As Integer = 0 To reader.FieldCount - 1
                            result.Columns.Add(ColumnOf(reader.GetName(i), reader.GetDataTypeName(i)))
                        Next
                        If Not fmtOnly Then
                            While reader.Read()
                                Dim row(reader.FieldCount - 1) As Object
                                For i As Integer = 0 To row.Length - 1
                                    row(i) = If(result.Columns(i).TdsType = &H6F AndAlso Not reader.IsDBNull(i), reader.GetDateTime(i), reader.GetValue(i))
                                Next
                                result.Rows.Add(row)
                            End While
                        End If
                        result.Count = result.Rows.Count
                        Return result
                    End Using
                End Using
            End Using
        End SyncLock
    End Function

    ''' <summary>master's catalog: sysdatabases, where dbid 1 to 4 are the system databases.</summary>
    Private Function SystemCatalog() As SqliteConnection
        Dim cnn As New SqliteConnection("Data Source=:memory:")
        cnn.Open()
        ' sysdatabases here has only name and dbid and is built anew in memory for each statement
        ' that reads a system database; SQL Server's has more columns.
        Using cmd As New SqliteCommand("CREATE TABLE sysdatabases (name nvarchar(128), dbid int)", cnn)
            cmd.ExecuteNonQuery()
            cmd.CommandText = "INSERT INTO sysdatabases (name, dbid) VALUES (@name, @dbid)"
            Dim names As List(Of String) = SystemDatabases.Split(","c).Concat(UserDatabases()).ToList()
            For i As Integer = 0 To names.Count - 1
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@name", names(i))
                cmd.Parameters.AddWithValue("@dbid", i + 1)
                cmd.ExecuteNonQuery()
            Next
        End Using
        Return cnn
    End Function

    ''' <summary>BACKUP DATABASE: a consistent copy of the database written to the file.</summary>
    Private Function Backup(ByVal database As String, ByVal target As String) As Result
        target = target.Replace("\"c, "/"c)
        If Not Directory.Exists(Path.GetDirectoryName(target)) Then
            Throw New SqlError(3201, 16, "Cannot open backup device '" & target & "'. Operating system error 3(The system cannot find the path specified.).")
        End If
        SyncLock DbLock
            Using cnn As SqliteConnection = OpenDatabase(database)
                ' An existing backup file is replaced here and the copy is a SQLite file, whereas
                ' SQL Server writes its own backup format and appends to existing media unless
                ' WITH INIT is given.
                If File.Exists(target) Then File.Delete(target)
                Using cmd As New SqliteCommand("VACUUM INTO @target", cnn)
                    cmd.Parameters.AddWithValue("@target", target)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End SyncLock
        Return New Result
    End Function

    ''' <summary>The TDS column for a declared SQL Server type.</summary>
    Private Function ColumnOf(ByVal name As String, ByVal declared As String) As Column
        Dim m As Match = Regex.Match(If(declared, "").ToLower(), "^\s*([a-z0-9]*)\s*(?:\(\s*(\w+)\s*(?:,\s*(\d+))?\s*\))?")
        Dim type As String = m.Groups(1).Value
        Dim size As String = m.Groups(2).Value
        Dim c As New Column With {.Name = name}
        Select Case type
            Case "bigint" : c.TdsType = &H26 : c.Size = 8
            Case "int", "integer", "smallint", "tinyint" : c.TdsType = &H26 : c.Size = 4
            Case "bit", "boolean" : c.TdsType = &H68 : c.Size = 1
            Case "datetime", "date", "smalldatetime", "datetime2" : c.TdsType = &H6F : c.Size = 8
            Case "float", "real", "double" : c.TdsType = &H6D : c.Size = 8
            Case "decimal", "numeric", "money"
                c.TdsType = &H6A
                c.Precision = If(size = "", 18, CByte(size))
                c.Scale = If(m.Groups(3).Value = "", If(type = "money", 4, 0), CByte(m.Groups(3).Value))
            Case "varbinary", "binary", "image", "blob"
                c.TdsType = &HA5 : c.Size = If(size = "" OrElse size = "max", &HFFFF, CInt(size))
            Case Else
                c.TdsType = &HE7
                c.Size = If(size = "max" OrElse type.EndsWith("text"), &HFFFF, If(size = "", 4000, CInt(size)) * 2)
        End Select
        Return c
    End Function

    ''' <summary>A SQLite error as SQL Server words it.</summary>
    Function AsSqlError(ByVal ex As Exception) As SqlError
        Dim m As Match = Regex.Match(ex.Message, "no such (table|column): (\S+)")
        If m.Success AndAlso m.Groups(1).Value = "table" Then Return New SqlError(208, 16, "Invalid object name '" & m.Groups(2).Value & "'.")
        If m.Success Then Return New SqlError(207, 16, "Invalid column name '" & m.Groups(2).Value & "'.")
        ' Any error other than a missing table or column becomes error 102 here, whereas SQL
        ' Server reports each kind under its own number.
        Return New SqlError(102, 15, "Incorrect syntax: " & ex.Message.Replace(vbCrLf, " ").Replace(vbLf, " "))
    End Function

    ''' <summary>The start script: blocks split by GO lines.</summary>
    Sub RunScript(ByVal script As String)
        Dim current As String = Nothing
        script = Regex.Replace(script, "^\s*--.*$", "", RegexOptions.Multiline)
        For Each block As String In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            Dim m As Match = Regex.Match(block, "^\s*(CREATE\s+DATABASE|USE)\s+(\w+)\s*$", RegexOptions.IgnoreCase)
            If m.Success Then
                current = m.Groups(2).Value
                Dim file As String = Path.Combine(DataFolder, current & ".db")
                If m.Groups(1).Value.ToUpper().StartsWith("CREATE") Then
                    ' CREATE DATABASE on an existing name deletes and recreates the file here,
                    ' unlike SQL Server, which fails with error 1801.
                    If IO.File.Exists(file) Then IO.File.Delete(file)
                    Using cnn As New SqliteConnection("Data Source=" & file) : cnn.Open() : End Using
                End If
            ElseIf block.Trim() <> "" Then
                Using cnn As SqliteConnection = OpenDatabase(current)
                    Using cmd As New SqliteCommand(block, cnn)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            End If
        Next
    End Sub
End Module
