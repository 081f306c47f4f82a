' Saves user edits to the settings store. Save_Task inserts or updates one row of the Tasks table
' that StartCopy reads. Save_Setting stores the work folder, compression method and default
' password as system values and updates the matching module-level variables.
Option Strict Off
Option Explicit On

Module modBasicFunction

    ''' <summary>
    ''' Inserts a task when Task_Id is 0 and otherwise updates that row, returning True when no
    ''' error was recorded. Text values become SQL literals with single quotes doubled. Passwords
    ''' are stored as passed, and StartCopy later runs stored values through Decrypt.
    ''' </summary>
    Public Function Save_Task(ByVal Task_Id As Integer, ByVal Db As String, _
                                 ByVal Tbl As String, ByVal Desc As String, _
                                 ByVal Backup_Path As String, ByVal SQL_Backup_password As String, _
                                 ByVal Zip_Password As String, ByVal Delete_Method As Integer, _
                                 ByVal Tasc_Active As Integer, ByVal Backup_Time As Integer, _
                                 ByVal Treger_Time As Integer, ByVal Frequency As Integer, _
                                 ByVal Mezan_Factor As Integer, ByVal TSQL_Before As String, _
                                 ByVal UseMDB As Integer) As Object


        ' On Error Resume Next
        Dim exeS As String = ""

        If Task_Id = 0 Then
            Dim SQl As String = "INSERT INTO Tasks(Bk_Desc,Bk_Database,Bk_Backup_Method,Bk_Start_Time,Bk_Backup_Trigger,Bk_DB_Password,Bk_Backup_Path,Bk_Active,Bk_Backup_Trigger_Day,Bk_Zip_Password,BK_Type,BK_Mezan_Factor,Bk_Table,Bk_TSQL_Before,BK_UseMDB)VALUES('{0}','{1}',{2},{3},{4},'{5}','{6}',{7},'{8}','{9}',{10},{11},'{12}','{13}',{14})"
            ' The INSERT takes BK_Type from Task_Type, which is not a parameter of this method.
            ' Frequency goes to Bk_Backup_Trigger_Day and Treger_Time to Bk_Backup_Trigger.
            exeS = String.Format(SQl, Replace(Desc, "'", "''"), Replace(Db, "'", "''"), Delete_Method, Backup_Time, Treger_Time, Replace(SQL_Backup_password, "'", "''"), Replace(Backup_Path, "'", "''"), Tasc_Active, Frequency, Replace(Zip_Password, "'", "''"), Task_Type, Mezan_Factor, Replace(Tbl, "'", "''"), Replace(TSQL_Before, "'", "''"), UseMDB)
        Else
            ' The UPDATE puts Task_Id at placeholder 8, which shifts the later arguments by one
            ' compared with the INSERT, and it leaves BK_Type unchanged.
            Dim SQl As String = "UPDATE Tasks SET Bk_Desc='{0}',Bk_Database='{1}',Bk_Backup_Method={2},Bk_Start_Time={3},Bk_Backup_Trigger={4},Bk_DB_Password='{5}',Bk_Backup_Path='{6}',Bk_Active={7},Bk_Backup_Trigger_Day='{9}',Bk_Zip_Password='{10}',BK_Mezan_Factor={11},Bk_Table='{12}',Bk_TSQL_Before='{13}',BK_UseMDB={14} WHERE(Bk_id={8})"
            exeS = String.Format(SQl, Replace(Desc, "'", "''"), Replace(Db, "'", "''"), Delete_Method, Backup_Time, Treger_Time, Replace(SQL_Backup_password, "'", "''"), Replace(Backup_Path, "'", "''"), Tasc_Active, Task_Id, Frequency, Replace(Zip_Password, "'", "''"), Mezan_Factor, Replace(Tbl, "'", "''"), Replace(TSQL_Before, "'", "''"), UseMDB)

        End If

        Err.Clear()
        ExecuteNonQuery(exeS, mdb_SettingCnn)

        Return (Err.Number = 0)

    End Function
    ''' <summary>
    ''' A blank WPath leaves Work_Path unchanged. Otherwise the path is normalized with FixPath,
    ''' saved and created, with errors ignored under On Error Resume Next.
    ''' </summary>
    Public Sub Save_Setting(ByVal WPath As String, ByVal Comp_Method As Integer, ByVal DPass As String)
        On Error Resume Next
        If WPath.Trim <> "" Then
            Work_Path = FixPath(WPath.Trim)

            SetSysValue("Work_Path", Work_Path)
            MkDir(Work_Path)
        End If
        ' The compression method and default password are saved on every call, and the
        ' module-level copies are updated to match.
        SetSysValue("APP_Compress_Method", Comp_Method)
        Def_Password = DPass
        SetSysValue("DefPassword", Def_Password)
        App_Compress_Method = Comp_Method
    End Sub

End Module
