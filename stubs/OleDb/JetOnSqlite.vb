' Stand-in for the Jet OLE DB provider (Provider=Microsoft.Jet.OLEDB.4.0), which Mono does not have:
' OleDbConnection, OleDbCommand and OleDbDataAdapter with only the members that the program calls,
' compiled into the program so that its Imports System.Data.OleDb bind to them. Each "mdb" file is a
' SQLite database (Mono.Data.Sqlite); the Jet SQL that the program sends is turned into SQLite's.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String = ""
        Friend Sqlite As SqliteConnection

        Public ReadOnly Property DataSource As String
            Get
                Return Regex.Match(ConnectionString, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
            End Get
        End Property

        Public Sub Open()
            If Sqlite IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim cnn As New SqliteConnection("Data Source=" & JetSql.LocalPath(DataSource))
            cnn.Open()
            Sqlite = cnn
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
            Sqlite = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly Inner As New SqliteCommand()
        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""

        Public ReadOnly Property Parameters As SqliteParameterCollection
            Get
                Return Inner.Parameters
            End Get
        End Property

        ''' <summary>The SQLite command for CommandText on the connection, which must be open.</summary>
        Friend Function Bind(ByVal Sql As String) As SqliteCommand
            If Connection Is Nothing OrElse Connection.Sqlite Is Nothing Then Throw New InvalidOperationException("ExecuteNonQuery requires an open and available Connection.")
            Inner.Connection = Connection.Sqlite
            Inner.CommandText = Sql
            Return Inner
        End Function

        Public Function ExecuteNonQuery() As Integer
            Dim m As Match = Regex.Match(CommandText, "^\s*CREATE\s+TABLE\s+(\S+)\s*;?\s*$", RegexOptions.IgnoreCase)
            If m.Success Then Return Bind(String.Format("CREATE TABLE {0} ({1})", m.Groups(1).Value, JetSql.Placeholder)).ExecuteNonQuery()
            m = Regex.Match(CommandText, "^\s*ALTER\s+TABLE\s+(\S+)\s+(ADD|ALTER)\s+(?:COLUMN\s+)?(\S+)\s+(.+?)\s*;?\s*$", RegexOptions.IgnoreCase)
            If m.Success Then
                JetSql.AlterColumn(Me, m.Groups(1).Value, m.Groups(2).Value.ToUpper() = "ADD", m.Groups(3).Value, m.Groups(4).Value)
                Return 0
            End If
            Return Bind(JetSql.Translate(CommandText)).ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Public Property SelectCommand As OleDbCommand

        ''' <summary>Opens a closed connection for the fill and closes it again, as ADO.NET does.</summary>
        Public Function Fill(ByVal DataSet As DataSet, ByVal srcTable As String) As Integer
            Dim cnn As OleDbConnection = SelectCommand.Connection
            Dim opened As Boolean = cnn.Sqlite Is Nothing
            If opened Then cnn.Open()
            Try
                Using da As New SqliteDataAdapter(SelectCommand.Bind(JetSql.Translate(SelectCommand.CommandText)))
                    Return da.Fill(DataSet, srcTable)
                End Using
            Finally
                If opened Then cnn.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Jet SQL in SQLite's words.</summary>
    Friend Module JetSql
        ''' <summary>SQLite has no table without columns: CREATE TABLE x ; makes this one, and the first added column replaces it.</summary>
        Friend Const Placeholder As String = "Jet_No_Column"

        Friend Function Translate(ByVal Sql As String) As String
            Sql = Regex.Replace(Sql, "#(\d{4}-\d{1,2}-\d{1,2}[ 0-9:]*)#", "'$1'")
            Return Regex.Replace(Sql, "@@IDENTITY", "last_insert_rowid()", RegexOptions.IgnoreCase)
        End Function

        ''' <summary>A Windows path on this machine: \ as / and each part matched without regard to case, as Jet does.</summary>
        Friend Function LocalPath(ByVal WinPath As String) As String
            Dim result As String = "/"
            For Each part As String In Path.GetFullPath(WinPath.Replace("\"c, "/"c)).Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim exact As String = Path.Combine(result, part)
                If Not File.Exists(exact) AndAlso Not Directory.Exists(exact) AndAlso Directory.Exists(result) Then
                    exact = If(Directory.GetFileSystemEntries(result).FirstOrDefault(Function(e) String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase)), exact)
                End If
                result = exact
            Next
            Return result
        End Function

        ''' <summary>ADD COLUMN c type, or ALTER c type, where COUNTER is the autonumber key.</summary>
        Friend Sub AlterColumn(ByVal Cmd As OleDbCommand, ByVal Table As String, ByVal Add As Boolean, ByVal Column As String, ByVal JetType As String)
            Dim cols As New List(Of String())
            Using r As SqliteDataReader = Cmd.Bind("PRAGMA table_info(" & Table & ")").ExecuteReader()
                While r.Read()
                    cols.Add({r("name").ToString(), If(CLng(r("pk")) = 1, "INTEGER PRIMARY KEY AUTOINCREMENT", r("type").ToString())})
                End While
            End Using
            If cols.Count = 0 Then Throw New SqliteException("no such table: " & Table)
            Dim existing As String() = cols.FirstOrDefault(Function(c) String.Equals(c(0), Column, StringComparison.OrdinalIgnoreCase))
            If Add AndAlso existing IsNot Nothing Then Throw New SqliteException("duplicate column name: " & Column)
            If Not Add AndAlso existing Is Nothing Then Throw New SqliteException("no such column: " & Column)
            Dim decl As String = If(JetType.Trim().ToUpper() = "COUNTER", "INTEGER PRIMARY KEY AUTOINCREMENT", JetType.Trim())
            If Add Then cols.Add({Column, decl}) Else existing(1) = decl
            Dim kept As List(Of String()) = cols.Where(Function(c) c(0) <> Placeholder).ToList()
            Dim names As String = String.Join(",", kept.Where(Function(c) c IsNot cols.Last() OrElse Not Add).Select(Function(c) "[" & c(0) & "]"))
            Dim sql As String = String.Format("CREATE TABLE Jet_Rebuild ({0});", String.Join(",", kept.Select(Function(c) "[" & c(0) & "] " & c(1))))
            If names <> "" Then sql &= String.Format("INSERT INTO Jet_Rebuild ({0}) SELECT {0} FROM [{1}];", names, Table)
            sql &= String.Format("DROP TABLE [{0}];ALTER TABLE Jet_Rebuild RENAME TO [{0}];", Table)
            Using tr As SqliteTransaction = Cmd.Connection.Sqlite.BeginTransaction()
                Cmd.Bind(sql).ExecuteNonQuery()
                tr.Commit()
            End Using
        End Sub
    End Module
End Namespace
