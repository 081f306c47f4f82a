' Upgrades the settings database in place, one numbered step at a time, and records the last
' finished step under the key Fix_Id in the SystemValue table. Fix_Setting_DB reads that number
' once and runs each later step in order. Each step first calls CreateMainTables so the Tasks and
' SystemValue tables and columns exist, then changes the schema or data, then stores its own step
' number. Errors in single statements are skipped by On Error Resume Next, so statements that no
' longer apply, such as adding a column that already exists, do no harm. The last step also calls
' Temp_Creat_SG_Task to rebuild one derived task.
Imports System.Data.OleDb
Module modFixDB
    Public Sub Fix_Setting_DB()
        On Error Resume Next
        ' If the stored value is empty or cannot be converted to Integer, the assignment fails and
        ' is skipped, so Fix_Id stays 0 and every step runs.
        Dim Fix_Id As Integer = GetSysValue("Fix_Id")
        ' The steps compare against the value read at the start, not against what SetSysValue
        ' writes, so a database at 0 passes through steps 1, 2 and 3 in one call.
        If Fix_Id < 1 Then
            CreateMainTables()
            ' These ALTERs widen columns that already exist to TEXT(255), so old rows keep their
            ' data.
            ExecuteNonQuery("ALTER Table SystemValue ALTER Sys_Key TEXT(255);", mdb_SettingCnn)
            ExecuteNonQuery("ALTER Table SystemValue ALTER Sys_Value TEXT(255);", mdb_SettingCnn)

            ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Table TEXT(255)", mdb_SettingCnn)
            ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Delete_Table_BeforeRestore Integer", mdb_SettingCnn)

            ExecuteNonQuery("ALTER Table Tasks ALTER Bk_Desc TEXT(255);", mdb_SettingCnn)
            ExecuteNonQuery("ALTER Table Tasks ALTER Bk_Backup_Trigger_Day TEXT(255);", mdb_SettingCnn)
            ExecuteNonQuery("ALTER Table Tasks ALTER Bk_DB_Password TEXT(255);", mdb_SettingCnn)
            ExecuteNonQuery("ALTER Table Tasks ALTER Bk_Backup_Path TEXT(255);", mdb_SettingCnn)

            ExecuteNonQuery("ALTER Table Tasks ALTER Bk_Zip_Password TEXT(255);", mdb_SettingCnn)
            ExecuteNonQuery("ALTER Table Tasks ALTER Bk_SQL_Password TEXT(255);", mdb_SettingCnn)

            ExecuteNonQuery("ALTER Table Tasks ALTER Bk_Tag TEXT(255);", mdb_SettingCnn)
            ExecuteNonQuery("ALTER Table Tasks ALTER Bk_System_Path TEXT(255);", mdb_SettingCnn)

            ' Trigger-day values of '-1' are rewritten to '0'.
            ExecuteNonQuery("UPDATE Tasks SET Bk_Backup_Trigger_Day='0' WHERE Bk_Backup_Trigger_Day='-1'", mdb_SettingCnn)
            SetSysValue("Fix_Id", 1)
        End If

        ' Dropping Bk_Trigger_Repeat fails harmlessly once the column is gone, because errors are
        ' skipped.
        If Fix_Id < 2 Then
            CreateMainTables()
            ExecuteNonQuery("ALTER TABLE Tasks DROP COLUMN Bk_Backup_Trigger_Repeat", mdb_SettingCnn)
            SetSysValue("Fix_Id", 2)
        End If
        If Fix_Id < 3 Then
            CreateMainTables()
            ExecuteNonQuery("ALTER Table Tasks ADD COLUMN BK_UseMDB Integer", mdb_SettingCnn)
            ' The new column is NULL in the tasks that already exist; they get 0, as new tasks do.
            ExecuteNonQuery("UPDATE Tasks SET BK_UseMDB=0 WHERE BK_UseMDB IS NULL", mdb_SettingCnn)
            SetSysValue("Fix_Id", 3)
            ' Fix_Id is set to 3 before this call, so if the call fails it is still not repeated
            ' on the next start.
            Temp_Creat_SG_Task()
        End If
    End Sub
    ''' <summary>
    ''' Each statement is attempted on its own, so a fresh file gets the full schema and an existing
    ''' one only gains the columns it lacks.
    ''' </summary>
    Private Sub CreateMainTables()
        On Error Resume Next
        ExecuteNonQuery("CREATE TABLE Tasks ;", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_id COUNTER", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN BK_Type Integer", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Desc TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Database TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Backup_Trigger Integer", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Backup_Trigger_Day TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Backup_Method TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Start_Time Integer", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_End_Time Integer", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_DB_Password TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Backup_Path TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Zip_Password TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_System_Path TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_LastRun DATETIME", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_SQL_Server TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_SQL_UserName TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_SQL_Password TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_TSQL_Before Memo", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_TSQL_After Memo", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_CMD_Before Memo", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_CMD_After Memo", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN BK_SQL_Result Memo", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Tag TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Active Integer", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN BK_Mezan_Factor Integer", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN BK_Attrib TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN BK_Order Integer", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_ConterOK Integer", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_ConterError Integer", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Table TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table Tasks ADD COLUMN Bk_Delete_Table_BeforeRestore Integer", mdb_SettingCnn)

        ExecuteNonQuery("CREATE TABLE SystemValue ;", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table SystemValue ADD COLUMN Id COUNTER", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table SystemValue ADD COLUMN Sys_Key TEXT(255)", mdb_SettingCnn)
        ExecuteNonQuery("ALTER Table SystemValue ADD COLUMN Sys_Value TEXT(255)", mdb_SettingCnn)

    End Sub
    ''' <summary>
    ''' Replaces any task whose database name ends in "sg" with one built from the first type-1 task
    ''' whose database name ends in "20".
    ''' </summary>
    Sub Temp_Creat_SG_Task()
        ' Through OLE DB, % matches any run of characters and _ matches exactly one, so this
        ' matches names of three or more characters ending in "sg". The delete runs even when no
        ' source task is found later.
        ExecuteNonQuery("delete FROM Tasks WHERE Bk_Database Like '%_sg'", mdb_SettingCnn)
        Dim dt As DataTable = FillTable("SELECT * FROM Tasks WHERE Bk_Database Like '%_20' AND BK_Type=1", mdb_SettingCnn)
        ' With no matching row nothing is saved, and the old tasks stay deleted.
        If dt.Rows.Count > 0 Then
            ' The module-wide Task_Type is set to 3 before Save_Task is called, and it stays 3
            ' afterwards.
            Task_Type = 3
            Dim Database_Name As String = dt.Rows(0).Item("Bk_Database").ToString.Trim
            Dim BK_Backup_Path As String = dt.Rows(0).Item("Bk_Backup_Path").ToString.Trim
            Dim BK_DB_Password As String = dt.Rows(0).Item("Bk_DB_Password").ToString.Trim
            ' The LIKE pattern guarantees at least three characters, so Substring never gets a
            ' negative length. For example, "acc_20" has length 6, Substring(0, 4) gives "acc_",
            ' and the result is "ACC_SG".
            Dim sgDatabase As String = Database_Name.Substring(0, Database_Name.Length - 2).ToUpper & "SG"
            ' The new task uses the backup path and database password of the source row.
            Save_Task(0, sgDatabase, "DORDANOR_Signature", "Sign", BK_Backup_Path, BK_DB_Password, "", 5, 1, 13, 2, 4, 0, "SG_Date>=%StartPrevYear%", 1)
        End If
        dt.Dispose()
    End Sub
End Module
