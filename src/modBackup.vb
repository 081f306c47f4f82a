' Runs scheduled backup tasks read from the Tasks table of the settings database and records their
' outcome there. StartCopy loads the tasks and asks NeedBackup whether each is due and which dated
' name to use. It then dispatches by task type to Backup_SQL_Database, Backup_General_File, or a
' table export (BackupTable or an MDB export) followed by compression. Each backup function
' returns a pipe-separated string starting with OK_ or ERR, which StartCopy parses to update the
' task's counters, tag and last-run time. After a scheduled success, Deletefiles prunes archives
' older than the cutoff that NeedBackup computed.
Option Strict Off
Option Explicit On

Module modBackup
    ''' <summary>
    ''' When a task's BK_Mezan_Factor is 1, StartCopy uses this value in place of the task's
    ''' decrypted database password.
    ''' </summary>
    Public MezanPassword As Object
    ''' <summary>
    ''' Runs every active task in Bk_id order, or only task T_Id when it is positive. That single
    ''' task is read even if inactive, is backed up whether due or not, and never prunes old
    ''' archives.
    ''' </summary>
    Public Sub StartCopy(Optional ByVal T_Id As Integer = 0)
        ' On Error Resume Next

        Work_Path = FixPath(GetSysValue("Work_Path").ToString.Trim)

        Dim l_id As Long
        Dim Bk_Type As Long

        Dim Bk_DB As String
        Dim Bk_Path As String
        Dim Bk_SQL_Password As String
        Dim Bk_Table As String
        Dim Bk_Zip_Password As String
        Dim BK_Mezan_Factor As Integer

        Dim bk_Method As Integer

        Dim Conter_OK As Long
        Dim Conter_Error As Long
        Dim TagStr As String

        Dim Start_Time As Integer
        Dim Trigger As Integer
        Dim Trigger_Day As Integer
        Dim Bk_UseMDB As Object

        Dim netBackupFile As String
        Dim Bk_TSQL_Before As String

        Dim Copy_Result As String


        Dim SqlFrom As Integer
        Dim SqlTo As Integer
        Dim Sql As String

        Dim tbl As DataTable


        Dim InTask As Boolean = (T_Id > 0)

        SqlFrom = -1
        Sql = "SELECT Bk_id,Bk_Desc,Bk_Database,Bk_Backup_Method,Bk_DB_Password,Bk_Backup_Path,Bk_ConterOK,Bk_ConterError,Bk_Tag,Bk_Backup_Trigger,Bk_Backup_Trigger_Day,Bk_LastRun,BK_Type,Bk_Zip_Password,Bk_Table,BK_Mezan_Factor,Bk_Start_Time,Bk_TSQL_Before,Bk_UseMDB FROM Tasks WHERE Bk_Active=1 ORDER BY Bk_id"
        If InTask Then
            SqlFrom = 0
            Sql = String.Format("SELECT * FROM Tasks WHERE Bk_id={0}", T_Id)
        End If

        tbl = FillTable(Sql, mdb_SettingCnn)


        ' With T_Id = 0 the outer loop runs twice, m = -1 then m = 0, because SqlTo keeps its
        ' default of 0. The first pass checks the trigger schedule (daily, weekly, monthly), and
        ' the second checks a backup dated today after the start hour. A single task runs only the
        ' m = 0 pass.
        For m As Integer = SqlFrom To SqlTo
            For t As Integer = 0 To tbl.Rows.Count - 1
                l_id = tbl.Rows(t)("Bk_id")

                Bk_Type = tbl.Rows(t)("BK_Type")

                Bk_DB = tbl.Rows(t)("Bk_Database").ToString.Trim
                Bk_Path = tbl.Rows(t)("Bk_Backup_Path").ToString.Trim
                Bk_SQL_Password = ""
                If Not IsDBNull(tbl.Rows(t)("Bk_DB_Password")) Then Bk_SQL_Password = tbl.Rows(t)("Bk_DB_Password").ToString.Trim
                ' Stored passwords go through Decrypt, and a blank or NULL value stays empty.
                If Bk_SQL_Password <> "" Then Bk_SQL_Password = Decrypt(Bk_SQL_Password)

                BK_Mezan_Factor = tbl.Rows(t)("BK_Mezan_Factor")

                If BK_Mezan_Factor = 1 Then
                    Bk_SQL_Password = MezanPassword
                End If

                Bk_Zip_Password = ""
                If Not IsDBNull(tbl.Rows(t)("Bk_Zip_Password")) Then Bk_Zip_Password = tbl.Rows(t)("Bk_Zip_Password").ToString.Trim
                If Bk_Zip_Password <> "" Then Bk_Zip_Password = Decrypt(Bk_Zip_Password)


                Bk_Table = tbl.Rows(t)("Bk_Table").ToString.Trim

                bk_Method = tbl.Rows(t)("Bk_Backup_Method")

                Conter_OK = 0
                If Not IsDBNull(tbl.Rows(t)("Bk_ConterOK")) Then Conter_OK = tbl.Rows(t)("Bk_ConterOK")

                Conter_Error = 0
                If Not IsDBNull(tbl.Rows(t)("Bk_ConterError")) Then Conter_Error = tbl.Rows(t)("Bk_ConterError")

                TagStr = ""
                If Not IsDBNull(tbl.Rows(t)("Bk_Tag")) Then TagStr = tbl.Rows(t)("Bk_Tag").ToString.Trim

                Start_Time = tbl.Rows(t)("Bk_Start_Time")

                Trigger = tbl.Rows(t)("Bk_Backup_Trigger")
                ' A trigger of 0 is treated as daily.
                If Trigger = 0 Then Trigger = 1
                Trigger_Day = tbl.Rows(t)("Bk_Backup_Trigger_Day")

                Bk_TSQL_Before = tbl.Rows(t)("Bk_TSQL_Before").ToString.Trim
                Bk_UseMDB = tbl.Rows(t)("Bk_UseMDB")

                Copy_Result = ""
                netBackupFile = ""
                Dim deleteFiles As String = ""
                ' check for backup date and time
                Dim NeedB As Boolean = NeedBackup(m, bk_Type, Bk_DB, Bk_Table, Trigger, Trigger_Day, bk_Method, Start_Time, Bk_Path, netBackupFile, deleteFiles, InTask)
                ' NeedBackup has filled netBackupFile with the dated name and deleteFiles with the
                ' pruning cutoff name. deleteFiles stays empty when the task is not due.
                Dim Backup_NetFile_Name As String = Get_Backup_Net_File_Name(netBackupFile)
                Dim deleteBackup_File_Name As String = ""
                If NeedB Or InTask Then

                    If deleteFiles <> "" Then
                        ' This assumes deleteFiles starts with Bk_Path plus one separator
                        ' character, so only the file-name part is passed to Deletefiles.
                        deleteBackup_File_Name = deleteFiles.Substring(Bk_Path.Length + 1)
                    End If

                    If bk_Type = 1 Then
                        Copy_Result = Backup_SQL_Database(Bk_DB, Bk_Path, Backup_NetFile_Name, Bk_Zip_Password, Bk_SQL_Password)

                    ElseIf bk_Type = 2 Then
                        Copy_Result = Backup_General_File(Bk_DB, Bk_Path, Backup_NetFile_Name, Bk_Zip_Password)

                    ElseIf bk_Type = 3 Then
                        Dim File_FileName As String = ""

                        ' Table tasks export to a work file in Work_Path, compress it into
                        ' Bk_Path, then delete the work file. Here the task's database password,
                        ' not its zip password, is passed as the archive password.
                        If Bk_UseMDB = 1 Then
                            File_FileName = modMDBvb.Create_MDB(Bk_DB, Bk_Table, Work_Path, Backup_NetFile_Name, Bk_TSQL_Before)
                        Else
                            File_FileName = BackupTable(Bk_DB, Bk_Table, Work_Path, Backup_NetFile_Name, Bk_TSQL_Before)
                        End If
                        If File_FileName <> "" Then
                            Copy_Result = Backup_General_File(File_FileName, Bk_Path, Backup_NetFile_Name, Bk_SQL_Password)
                            Application.DoEvents()
                            Kill(File_FileName)
                        End If
                    End If

                End If

                If Copy_Result <> "" Then


                    Dim OK_Cmd As String = ""

                    ' Padding with "|||" guarantees at least four fields, so a(1) and a(2) exist
                    ' for short results. For example, "OK_|X" splits into OK_, X, and three empty
                    ' fields.
                    Dim a() As String = Split(Copy_Result & "|||", "|")

                    Dim ltag As String = a(1)
                    If a(0) = "ERR" Then
                        OK_Cmd = ""
                        ' An error is logged and counted only when its tag (the archive name)
                        ' differs from the stored Bk_Tag. A task that keeps failing under the same
                        ' archive name is therefore reported once until the tag changes.
                        If ltag <> TagStr Then
                            WriteIn_to_Event_Log("Backup " & Bk_DB & " Error" & ControlChars.CrLf & a(2), EventLogEntryType.Error, 0)
                            Conter_Error += 1
                            OK_Cmd = String.Format("UPDATE Tasks SET Bk_ConterError={0},Bk_Tag='{1}' WHERE Bk_id={2}", Conter_Error, Replace(ltag, "'", "''"), l_id)
                        End If
                    Else
                        Dim tmp As String = Format(Now, "yyyy-MM-dd HH:mm:ss")

                        Conter_OK += 1
                        ' Bk_LastRun is written as a #-delimited date literal, and the counter is
                        ' the value read at load time plus one.
                        OK_Cmd = String.Format("UPDATE Tasks SET Bk_ConterOK={0},Bk_LastRun = #{1}# WHERE Bk_id={2}", Conter_OK, tmp, l_id)

                        ' Pruning happens only after a successful scheduled run.
                        If deleteFiles <> "" And Not InTask Then
                            ' delete old files
                            modBackup.Deletefiles(Bk_Path, deleteBackup_File_Name)

                        End If

                    End If

                    If OK_Cmd <> "" Then ExecuteNonQuery(OK_Cmd, mdb_SettingCnn)

                End If

            Next t
        Next m


    End Sub
    ''' <summary>
    ''' Backs up a SQL Server database into Work_Path and compresses it into dPath. Returns
    ''' "OK_|archive" or "ERR|archive|message"; errors are trapped by On Error Resume Next and read
    ''' from Err.
    ''' </summary>
    Public Function Backup_SQL_Database(ByVal database As String, ByVal dPath As String, ByVal B_Filename As String, _
           Optional ByVal ZipPassword As String = "", Optional ByVal DBPassword As String = "") As String


        On Error Resume Next
        Dim Backup_result As String = ""
        MkDir(FixPath(dPath))

        Dim Compress_Result As String = ""
        ' The raw .bak path is used by the SQL Server instance in BACKUP TO DISK; only the
        ' compressed copy goes to dPath.
        Dim BFileName As Object = FixPath(Work_Path) & (B_Filename) & ".bak"
        Dim Backup_File As Object = FixPath(dPath) & (B_Filename) & ".bak"

        MkDir(Work_Path)

        Dim cmd As String = ""
        If DBPassword <> "" Then
            ' The database name is inserted unquoted, and the media password has single quotes
            ' doubled. WITH INIT overwrites any existing backup set in the file.
            cmd = "BACKUP DATABASE " & database & " TO DISK = '" & BFileName & "' WITH INIT , MEDIAPASSWORD='" & DBPassword.Trim.Replace("'", "''") & "'"
        Else
            cmd = "BACKUP DATABASE " & database & " TO DISK = '" & BFileName & "' WITH INIT"
        End If


        ' A leftover .bak from an earlier run is removed first; a Kill error when no file exists
        ' is ignored.
        Kill(BFileName)
        Application.DoEvents()
        ' The shared connection is closed and reopened with Get_SQL_Server_Connection(15) before
        ' each backup.
        SQL_Server_Cnn.Close()
        SQL_Server_Cnn.ConnectionString = Get_SQL_Server_Connection(15)
        SQL_Server_Cnn.Open()

        ' Clearing here means errors from MkDir, Kill or reconnecting are not reported themselves.
        ' Only the BACKUP command and compression decide the result.
        Err.Clear()
        Dim Sql_Error As String = ""
        ' The timeout is 360 seconds; a longer backup is reported as an SQL error.
        Dim Backup_Cmd As New SqlClient.SqlCommand(cmd, SQL_Server_Cnn) With {.CommandTimeout = 360}
        Backup_Cmd.ExecuteNonQuery()

        If Err.Number = 0 Then
            Compress_Result = CompressFile(BFileName, Backup_File, ZipPassword)

            If Err.Number Then

                Sql_Error = "Zip Error " & Err.Description
            Else


                ' The raw .bak is deleted only after compression succeeds; on a zip error it stays
                ' in the work folder.
                Kill(BFileName)
            End If
        Else
            Sql_Error = "SQL Error " & Err.Description
            ' The archive's name tags the error, as after a failed compression.
            Compress_Result = Backup_File
        End If

        If Sql_Error = "" Then
            Backup_result = "OK_|" & Compress_Result
        Else
            Backup_result = "ERR|" & Compress_Result & "|" & Sql_Error
        End If
        Return Backup_result


    End Function

    ''' <summary>
    ''' Compresses genFileName into dPath under Backup_File_Name plus an extension from
    ''' Get_Backup_Ext. The source file is left in place. The result uses the same format as
    ''' Backup_SQL_Database.
    ''' </summary>
    Public Function Backup_General_File(ByVal genFileName As String, ByVal dPath As String, ByVal Backup_File_Name As String, _
            Optional ByVal ZipPassword As String = "") As String

        On Error Resume Next
        Dim Backup_result As String = ""

        MkDir(FixPath(dPath))
        Dim BFileName As Object = FixPath(dPath) & Backup_File_Name
        ' Get_Backup_Ext picks the archive extension from the source file name. The archive name
        ' in the result is whatever CompressFile returns.
        Dim ext As String = Get_Backup_Ext(genFileName)

        ' Clearing here keeps any error left by MkDir out of the result, so only CompressFile
        ' decides between OK_ and ERR.
        Err.Clear()
        Dim Compress_Result As String = CompressFile(genFileName, BFileName & ext, ZipPassword)
        If Err.Number = 0 Then
            Backup_result = "OK_|" & Compress_Result
        Else
            Backup_result = "ERR|" & Compress_Result & "|Zip Error " & Err.Description
        End If
        Return Backup_result


    End Function

    ''' <summary>
    ''' Removes archives in BackupPath that share Delete_File_Name's prefix and whose date, per
    ''' Get_Backup_File_Date, is earlier than its own. Delete_File_Name must end in a ten-character
    ''' yyyy-MM-dd date as NeedBackup builds it. Dropping that date leaves the prefix, e.g.
    ''' Sales~Backup-yyyy-MM-dd becomes Sales~Backup-.
    ''' </summary>
    Public Sub Deletefiles(ByVal BackupPath As String, ByVal Delete_File_Name As String)
        ' On Error Resume Next

        Dim Z_Temp As String = Delete_File_Name.Substring(0, Delete_File_Name.Length - 10)
        Dim fDate As Date = Get_Backup_File_Date(Delete_File_Name)
        ' The pattern matches files with that prefix whose extension contains a z. A file dated
        ' exactly at the cutoff is kept, because the comparison is strictly earlier.
        Dim filenames() As String = IO.Directory.GetFiles(BackupPath, Z_Temp & "*.*z*")

        For x As Integer = 0 To filenames.Length - 1
            Dim fPath As String = filenames(x)
            Dim Last_Mod_date As Date = Get_Backup_File_Date(filenames(x))
            If Last_Mod_date < fDate Then
                Kill(fPath)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Create Backup file as Database table
    ''' </summary>
    ''' <param name="Database">SQL Server dataBase</param>
    ''' <param name="Table">SQL Server Table</param>
    ''' <param name="W_Path">Temp Work_Path</param>
    ''' <param name="net_Backup_File_Name">Backup file Name</param>
    ''' <param name="Where">T-SQL Where clouse</param>
    Public Function BackupTable(ByVal Database As String, ByVal Table As String, ByVal W_Path As String, ByVal net_Backup_File_Name As String, _
                    Optional ByVal Where As String = "") As String

        On Error Resume Next
        BackupTable = ""

        ' The export always goes to the same .tbl name in W_Path. Any previous copy is deleted
        ' first, and an error from a missing file is ignored.
        Dim Backup_File As String = FixPath(W_Path) & (net_Backup_File_Name) & ".tbl"
        Kill(Backup_File)
        Application.DoEvents()

        Err.Clear()

        ' Database and table names are placed in the query as given. Where comes from the task's
        ' Bk_TSQL_Before through StartCopy and passes through FixWhere.
        Dim SqlStr As String = String.Format("Select * FROM  {0}.dbo.{1}", Database, Table)

        Where = FixWhere(Where)
        If Where <> "" Then SqlStr = SqlStr & " Where " & Where

        Err.Clear()
        Dim tbl As System.Data.DataTable = FillTable(SqlStr, SQL_Server_Cnn)
        Dim sqlError As String = Err.Description
        Dim tRows As Integer = tbl.Rows.Count
        If Err.Number = 0 Then
            ' The header holds a version line, an info line with database, table and row count, a
            ' fields line of Name As Type pairs, and a Delete = all line.
            Dim FieldsString As String = "Version = 2.0" & vbCrLf
            FieldsString = FieldsString & "info = " & Database & "," & Table & "," & tRows.ToString.Trim & vbCrLf
            FieldsString = FieldsString & "fields = "
            For t As Integer = 0 To tbl.Columns.Count - 1
                Dim ftype As String = "String"
                If tbl.Columns(t).DataType.Name = "Boolean" Then ftype = "Boolean"
                If tbl.Columns(t).DataType.Name = "DateTime" Then ftype = "DateTime"

                ' The type written is the column's .NET type name, such as Int32 or DateTime.
                ftype = tbl.Columns(t).DataType.Name
                FieldsString = FieldsString & tbl.Columns(t).ColumnName & " As " & ftype & ","
            Next t
            ' Drops the comma after the last field.
            FieldsString = FieldsString.Substring(0, FieldsString.Length - 1) & vbCrLf

            FieldsString = FieldsString & "Delete = all"

            ' With zero rows this is an empty array, so only the header is written.
            Dim Txt(tRows - 1) As String


            For t As Integer = 0 To tRows - 1
                Dim TEXTLine As String = ""

                For i As Integer = 0 To tbl.Columns.Count - 1
                    Dim cellText As String = ""
                    ' Each cell becomes NULL, 1 or 0 for Boolean, or a quoted string with single
                    ' quotes doubled. DateTime values use MMM d yyyy HH:mm:ss.
                    If IsDBNull(tbl.Rows(t)(i)) Then
                        cellText = "NULL"
                    Else
                        If tbl.Columns(i).DataType.Name = "Boolean" Then
                            If tbl.Rows(t)(i) = "True" Then
                                cellText = "1"
                            Else
                                cellText = "0"
                            End If
                        Else
                            If tbl.Columns(i).DataType.Name = "DateTime" Then
                                cellText = String.Format("{0:MMM d yyyy HH:mm:ss}", tbl.Rows(t)(i))
                            Else
                                cellText = tbl.Rows(t)(i).ToString.Trim
                            End If

                            cellText = cellText.Replace("'", "''")
                            ' The „ character separates cells on a line, so any occurrence inside
                            ' a value is replaced by an escape sequence before quoting.
                            cellText = cellText.Replace("„", "ƒ‡ƒ")
                            cellText = "'" & cellText.Trim & "'"
                        End If


                    End If
                    TEXTLine = TEXTLine & cellText & "„"
                Next i
                ' Removes the trailing separator.
                If TEXTLine.Length > 0 Then TEXTLine = TEXTLine.Substring(0, TEXTLine.Length - 1)
                Txt(t) = TEXTLine
            Next t

            tbl.Dispose()


            Using sw As IO.StreamWriter = New IO.StreamWriter(System.IO.File.Open(Backup_File, IO.FileMode.Create))
                sw.WriteLine(FieldsString)

                For a As Integer = 0 To Txt.Length - 1
                    If Txt(a).Trim <> "" Then
                        sw.WriteLine(Txt(a))
                    End If
                Next a

            End Using
        Else
            ' On a query failure the .tbl file holds Error, the query and the message instead. The
            ' caller still gets a file to compress, and StartCopy records a success.
            Using sw As IO.StreamWriter = New IO.StreamWriter(System.IO.File.Open(Backup_File, IO.FileMode.Create))
                sw.WriteLine("Error")
                sw.WriteLine(SqlStr)
                sw.WriteLine(sqlError)
            End Using
        End If

        ' Returns the path if the file exists, otherwise an empty string, which makes StartCopy
        ' skip compression.
        If Dir(Backup_File) <> "" Then
            BackupTable = Backup_File
        Else
            BackupTable = ""
        End If

    End Function

    ''' <summary>
    ''' Decides whether a task is due and builds its names. BackupFile is the prefix up to ~Backup-
    ''' plus a yyyy-MM-dd date. DeleteFile is the same prefix with a cutoff date, set only when due
    ''' and Keep_Method &gt; 0.
    ''' </summary>
    Public Function NeedBackup(ByVal Dy As Integer, ByVal Bk_Tye As Integer, _
                               ByVal Database As String, ByVal Table As String, _
                               ByVal Trigger As Integer, ByVal Trigger_Day As Integer, ByVal Keep_Method As Integer, _
                               ByVal Start_Time As Integer, ByVal Backup_Path As String, _
                               ByRef BackupFile As String, ByRef DeleteFile As String, _
                               Optional ByVal Force As Boolean = False) As Boolean

        Dim retVal As Boolean = True
        Dim N_hour As Integer = Format(Now, "HH")
        Dim CurrentDate As Date = Now
        Dim Delete_Date As Date = Nothing
        Dim Date_str As String = ""
        BackupFile = ""
        DeleteFile = ""

        ' Type 1 uses the database name, and type 2 the file path passed through
        ' Get_Backup_Net_File_Name. Type 3 uses database-table.tbl passed through the same
        ' function.
        If Bk_Tye = 1 Then
            Date_str = Get_Backup_File_Name(Database, Backup_Path, CurrentDate)

        ElseIf Bk_Tye = 2 Then
            Date_str = Get_Backup_File_Name(Get_Backup_Net_File_Name(Database), Backup_Path, CurrentDate)

        ElseIf Bk_Tye = 3 Then
            Date_str = Get_Backup_File_Name(Get_Backup_Net_File_Name(Database & "-" & Table & ".tbl"), Backup_Path, CurrentDate)

        End If

        ' InStr is 1-based, so adding 7 to the position of the "~" makes Substring keep everything
        ' through "~Backup-". For example, "...\Sales~Backup-x" becomes "...\Sales~Backup-". If
        ' the marker is absent, only the first seven characters are kept.
        Dim Ps As Integer = InStr(Date_str, "~Backup-") + 7
        Date_str = Date_str.Substring(0, Ps)

        If Dy = -1 Then

            ' Daily tasks are dated yesterday. Weekday counts from Sunday as 1, so Trigger_Day 1
            ' skips a Friday and Trigger_Day 2 skips Friday or Saturday.
            If Trigger = 1 Then ' Each Day
                CurrentDate = Now.AddDays(-1)

                If Trigger_Day = 1 And Weekday(CurrentDate) = 6 Then Date_str = "" ' it is Friday
                If Trigger_Day = 2 And (Weekday(CurrentDate) = 6 Or Weekday(CurrentDate) = 7) Then Date_str = "" ' it is Friday or Saturday

            End If

            If Trigger = 2 Then ' Each Week
                ' Trigger_Day 0–6 becomes Weekday's 1–7 (Sunday first). The search looks back one
                ' to seven days, so if today is that weekday the date is a week ago.
                Trigger_Day += 1
                Dim Wd As Integer = 0
                For t As Integer = -1 To -7 Step -1
                    If Weekday(Now.AddDays(t)) = Trigger_Day Then
                        Wd = t
                        Exit For
                    End If
                Next t
                CurrentDate = Now.AddDays(Wd)

            End If

            If Trigger = 3 Then ' Each Month
                ' Trigger_Day + 1 is a day of the month, and the latest such day in the past 31
                ' days is used. If none is found, Md stays 0, leaving today.
                Trigger_Day += 1
                Dim Md As Integer = 0
                For t As Integer = -1 To -31 Step -1
                    If Val(Format(Now.AddDays(t), "dd")) = Trigger_Day Then
                        Md = t
                        Exit For
                    End If
                Next t
                CurrentDate = Now.AddDays(Md)
            End If
            If CurrentDate > Now AndAlso Not Force Then Date_str = ""


        Else
            ' Same-day mode runs only once the hour reaches Start_Time. With Start_Time 22, a
            ' check at 21:xx leaves the task waiting.
            If Start_Time > N_hour AndAlso Not Force Then Date_str = ""
        End If
        If Date_str <> "" Then BackupFile = Date_str & Format(CurrentDate, "yyyy-MM-dd")
        ' An existing file starting with BackupFile means this date was already backed up. In that
        ' case the result is False even when forced.
        If Date_str = "" Or Dir(BackupFile & "*.*") <> "" Then retVal = False
        If retVal Then
            If Keep_Method > 0 Then
                Dim Mt As Integer = 1
                If Trigger = 2 Then Mt = 7
                If Trigger = 3 Then Mt = 30

                ' The cutoff lies (MethodsArray value − 1) periods back, with a period of 1, 7 or
                ' 30 days for daily, weekly or monthly. For example, a value of 3 on a weekly task
                ' gives n = −14.
                Dim n As Integer = (((MethodsArray(Keep_Method, 0) - 1) * Mt) * -1)

                Delete_Date = CurrentDate.AddDays(n)
                DeleteFile = Date_str & Format(Delete_Date, "yyyy-MM-dd")
            End If
        End If
        Return retVal
    End Function

End Module
