Imports System.Data.OleDb

Module modMDBvb
    Dim MDB_Conn As New OleDbConnection
    Dim cls As New clsSchemaTable
    '===========================================================
    Public Function Create_MDB(Database As String, Table As String, W_Path As String, net_Backup_File_Name As String, Optional ByVal Where As String = "") As String
        On Error Resume Next
        Dim MDB_FILE As String = ""
        ' The file path is FixPath(W_Path) followed by "Database-Table.mdb"; with Database "Sales"
        ' and Table "Orders" the name ends in "Sales-Orders.mdb".
        Dim MDB As String = FixPath(W_Path) & Database & "-" & Table & ".mdb"
        cls.Open(SQL_Server_Cnn, Database & ".dbo." & Table)

        ' Any earlier file at this path is deleted, and the embedded db resource is written in its
        ' place as a new, empty database. Under On Error Resume Next, a failed Kill is skipped
        ' when no file exists yet.
        Kill(MDB)
        Application.DoEvents()
        IO.File.WriteAllBytes(MDB, My.Resources.db)

        MDB_Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & MDB
        Err.Clear()
        MDB_Conn.Open()
        ' The table is created with no columns. Each column is then added with its own ALTER
        ' statement, so a column that fails is skipped on its own and the rest are still added.
        ExecuteNonQuery(String.Format("CREATE TABLE {0} ;", Table), MDB_Conn)
        For I As Integer = 0 To cls.Count - 1
            ' The padding keeps the fixed-length Substring calls below from throwing on short type
            ' names. "SYSTEM.STRING" has 13 characters, so Substring(0, 14) would fail without it.
            Dim F_TYP As String = (cls.GetField(I).DataType.ToUpper.Trim & "                                 ")
            Dim typ As String = "Text(255)"
            ' The prefix matches every "System.Int..." name. A ColumnSize of 8 gives Double and a
            ' size of 4 gives integer.
            If (F_TYP.Substring(0, 10) = "SYSTEM.INT") Then
                If cls.GetField(I).ColumnSize >= 8 Then
                    typ = "Double"
                Else
                    typ = "integer"
                End If
            End If
            ' The prefix matches both "System.Byte" and "System.Byte[]". Only ColumnSize decides
            ' between IMAGE and Integer.
            If (F_TYP.Substring(0, 11) = "SYSTEM.BYTE") Then
                If (cls.GetField(I).ColumnSize > 8) Then
                    typ = "IMAGE"
                Else
                    typ = "Integer"
                End If
            End If
            If F_TYP.Trim = "SYSTEM.DATETIME" Then
                typ = "DATETIME"
            End If
            If (F_TYP.Substring(0, 14) = "SYSTEM.BOOLEAN") Then
                typ = "BIT"
            End If

            ' A size of 50 gives Text(50) and 4000 gives Memo. Any type matched by none of these
            ' tests keeps the default Text(255).
            If F_TYP.Trim = "SYSTEM.STRING" Then
                If cls.GetField(I).ColumnSize <= 255 Then
                    typ = "Text(" & cls.GetField(I).ColumnSize & ")"
                Else
                    typ = "Memo"
                End If
            End If
            If F_TYP.Trim = "SYSTEM.DECIMAL" Then
                typ = "DECIMAL(18,5)"
            End If
            ExecuteNonQuery(String.Format("ALTER Table {0} ADD COLUMN {1} {2}", Table, cls.GetField(I).ColumnName, typ), MDB_Conn)
        Next
        ' FillMDB writes through the shared MDB_Conn, so it must run before the connection is
        ' closed.
        FillMDB(Database, Table, Where)
        MDB_Conn.Close()

        ' Errors are swallowed, so the result is the path only if the file exists at the end;
        ' otherwise it is an empty string.
        If Dir(MDB, vbNormal) <> "" Then MDB_FILE = MDB

        Return MDB_FILE
    End Function


    Public Sub FillMDB(Dbase As String, Tbl As String, Where As String)
        On Error Resume Next
        Dim SQL As String = String.Format("Select * FROM  {0}.dbo.{1}", Dbase, Tbl)
        ' FixWhere expands the date tokens and strips a leading "Where", so the keyword is never
        ' doubled here.
        Where = FixWhere(Where)
        If Where <> "" Then
            SQL &= " Where " & Where
        End If

        Dim Tmp As DataTable
        Err.Clear()
        Tmp = FillTable(SQL, SQL_Server_Cnn)

        If Err.Number = 0 Then
            For R As Integer = 0 To Tmp.Rows.Count - 1
                Dim Cmd As New OleDbCommand
                Cmd.Connection = MDB_Conn
                Dim V_Str As String = ""
                Dim v As String = ""

                ' Null columns are left out of both the column list and the parameters, so those
                ' fields keep the Access default. Parameters are added in the same order as their
                ' placeholders, which is how OleDb binds them.
                For col As Integer = 0 To Tmp.Columns.Count - 1
                    If IsDBNull(Tmp.Rows(R)(col)) = False Then
                        v &= Tmp.Columns(col).ColumnName & ","
                        V_Str &= "@" & Tmp.Columns(col).ColumnName & ","
                        Dim n As String = Tmp.Columns(col).ColumnName
                        Cmd.Parameters.AddWithValue("@" & n, Tmp.Rows(R)(col))
                    End If
                Next
                ' Each loop leaves a trailing comma; this removes it.
                If v <> "" Then v = v.Substring(0, v.Length - 1)
                If V_Str <> "" Then V_Str = V_Str.Substring(0, V_Str.Length - 1)
                Cmd.CommandText = "Insert into " & Tbl & " (" & v & ") Values(" & V_Str & ")"
                Cmd.ExecuteNonQuery()
                Cmd.Dispose()
                ' The caption shows progress before the row counter moves on. Row 50 of 200 shows
                ' "25.0", and the last row shows less than 100.
                frmMain.Text = Format(((100 * R) / Tmp.Rows.Count), "0.0")
                Application.DoEvents()
            Next
            Tmp.Dispose()
        Else
            ' The description is copied first because the On Error statement inside Create_Error
            ' resets Err.
            Dim txt As String = Err.Description
            Create_Error(Tbl, "SQL", SQL)
            Create_Error(Tbl, "Error", txt)
        End If
    End Sub

    Sub Restore_MDB_Table(MDB As String, Dbase As String, Tbl As String, Optional ByVal WithDelete As Boolean = False)
        On Error Resume Next
        ' The target SQL Server table is fixed. Tbl only names the source table inside the MDB.
        Dim Tbl_Name As String = Dbase & ".dbo.DORDANOR_Signature2"


        MDB_Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & MDB
        Err.Clear()

        Dim SQL As String = "SELECT * FROM " & Tbl
        Dim tmp As DataTable
        Err.Clear()
        tmp = FillTable(SQL, MDB_Conn)
        ' The table is emptied only after the MDB's rows were read; else it stays as it was.
        If Err.Number <> 0 Then Exit Sub
        If WithDelete = True Then
            ExecuteNonQuery("Delete from " & Tbl_Name, SQL_Server_Cnn, 30, 0)
        End If

        For R As Integer = 0 To tmp.Rows.Count - 1
            Dim Cmd As New SqlClient.SqlCommand
            Cmd.Connection = SQL_Server_Cnn
            Dim V_Str As String = ""
            Dim v As String = ""

            For col As Integer = 0 To tmp.Columns.Count - 1
                If IsDBNull(tmp.Rows(R)(col)) = False Then
                    v &= tmp.Columns(col).ColumnName & ","
                    V_Str &= "@" & tmp.Columns(col).ColumnName & ","
                    Dim n As String = tmp.Columns(col).ColumnName
                    Cmd.Parameters.AddWithValue("@" & n, tmp.Rows(R)(col))
                End If
            Next
            If v <> "" Then v = v.Substring(0, v.Length - 1)
            If V_Str <> "" Then V_Str = V_Str.Substring(0, V_Str.Length - 1)
            ' IDENTITY_INSERT is turned on in the same batch, so the identity values read from the
            ' MDB are inserted unchanged.
            Cmd.CommandText = "SET IDENTITY_INSERT " & Tbl_Name & " ON;Insert into " & Tbl_Name & " (" & v & ") Values(" & V_Str & ")"
            Cmd.ExecuteNonQuery()
            Cmd.Dispose()
        Next
    End Sub

    Public Sub Create_Error(tbl As String, Desc As String, txt As String)
        On Error Resume Next
        ' These statements run on every call. Once Table_Error exists, the CREATE and ALTER
        ' statements fail and are skipped, and only the insert takes effect.
        ExecuteNonQuery("CREATE TABLE Table_Error ;", MDB_Conn)
        ExecuteNonQuery("ALTER Table Table_Error ADD COLUMN Id COUNTER", MDB_Conn)
        ExecuteNonQuery("ALTER Table Table_Error ADD COLUMN Tbl TEXT(255)", MDB_Conn)
        ExecuteNonQuery("ALTER Table Table_Error ADD COLUMN Descreption TEXT(255)", MDB_Conn)
        ExecuteNonQuery("ALTER Table Table_Error ADD COLUMN Err Memo", MDB_Conn)
        Dim Sql As String = "insert into Table_Error(Tbl,Descreption,Err)values('{0}','{1}','{2}')"
        ' Single quotes become backticks so the values cannot end the SQL string literals early.
        ExecuteNonQuery(String.Format(Sql, tbl.Replace("'", "`"), Desc.Replace("'", "`"), txt.Replace("'", "`")), MDB_Conn)
    End Sub

    Public Function FixWhere(Where As String)
        On Error Resume Next
        Dim t As String = " CONVERT(DATETIME, '" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "', 102) "
        Dim sy As String = " CONVERT(DATETIME, '" & Format(Now, "yyyy") & "-01-01 00:00:00', 102) "
        Dim ey As String = " CONVERT(DATETIME, '" & Format(Now, "yyyy") & "-12-31 00:00:00', 102) "
        ' Format returns a string, which the minus turns into a number: when the current year is
        ' Y, this gives Y-1.
        Dim spy As String = " CONVERT(DATETIME, '" & Format(Now, "yyyy") - 1 & "-01-01 00:00:00', 102) "
        Where = Replace(Where, "%Now%", t, , , CompareMethod.Text)
        Where = Replace(Where, "%StartYear%", sy, , , CompareMethod.Text)
        Where = Replace(Where, "%EndYear%", ey, , , CompareMethod.Text)
        Where = Replace(Where, "%StartPrevYear%", spy, , , CompareMethod.Text)
        ' A leading "Where" is removed regardless of case, so "where x=1" becomes "x=1".
        Where = System.Text.RegularExpressions.Regex.Replace(Where, "^\s*Where\b", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Return Where.Trim
    End Function
End Module
