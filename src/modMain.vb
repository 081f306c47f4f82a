' Sets up the shared state the rest of the program uses: folder paths, lookup tables for retention
' methods, triggers and hour labels, and the open OLE DB connection to the Tasks.mdb settings
' file. init must run first, because it writes the embedded files to disk when they are missing
' and opens mdb_SettingCnn, which GetSysValue, SetSysValue and the upgrade code all query.
' GetSysValue and SetSysValue give a key/value store over the SystemValue table. Login and
' ChangePassword show frmPassword and read its result back from p_Password.
' Get_SQL_Server_Connection builds a connection string from the p_ fields.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.IO
Imports Ionic.Zip.ZipFile
Imports System.Data
Imports System.Data.SqlClient
Module modMain
    ''' <summary>
    ''' All three of p_Server, p_Login and p_Password are String. After a password dialog closes,
    ''' p_Password is split on "|" into the entered password and its confirmation.
    ''' </summary>
    Public p_Server, p_Login, p_Password As String, p_Type As Integer, p_savePassword As Integer, p_CurTask As Long = 0
    Public Work_Path As String
    Public MDB_Path As String
    Public Flag_RunType As Object

    Public SQL_Server_Cnn As New SqlConnection
    Public mdb_SettingCnn As New OleDbConnection
    Public App_Compress_Method As Integer

    ''' <summary>
    ''' Rows 0 to 5 hold a retention count in column 0 (stored as text) and a label in column 1.
    ''' </summary>
    Public MethodsArray(5, 2) As String
    ''' <summary>
    ''' Index 0 is left unset, and the trigger names use 1 to 3.
    ''' </summary>
    Public TriggerArray(3) As String
    ''' <summary>
    ''' init fills indexes 0 to 23 with hour labels, for example 13 gives "01 PM". Index 24 stays
    ''' Nothing.
    ''' </summary>
    Public TimeArray(24) As String
    Public Def_Password As String
    Public Task_Type As Integer = 1


    Sub init()
        On Error Resume Next
        ' If the variable is not set, the result is Nothing, and the path starts at "\Dordanor…".
        Dim MyOptionsPath As String = System.Environment.GetEnvironmentVariable("public")
        MDB_Path = MyOptionsPath & "\Dordanor\Agent\"
        ' When the folder already exists, MkDir raises an error, and On Error Resume Next skips
        ' it.
        MkDir(MDB_Path)
        MethodsArray(0, 1) = "Copy Everyday and Keep All Backup Files" : MethodsArray(0, 0) = 3650
        MethodsArray(1, 1) = "Copy Everyday and Keep Last 60 Backups Files" : MethodsArray(1, 0) = 60
        MethodsArray(2, 1) = "Copy Everyday and Keep Last 30 Backups Files" : MethodsArray(2, 0) = 30
        MethodsArray(3, 1) = "Copy Everyday and Keep Last 14 Backups Files" : MethodsArray(3, 0) = 14
        MethodsArray(4, 1) = "Copy Everyday and Keep Last 7 Backups Files" : MethodsArray(4, 0) = 7
        MethodsArray(5, 1) = "Copy Everyday and Keep Last Backup File" : MethodsArray(5, 0) = 1
        '--
        TriggerArray(1) = "Daily" : TriggerArray(2) = "Weekly" : TriggerArray(3) = "Monthly"

        Dim x As Integer = 0 : TimeArray(x) = "12 AM" : x += 1
        For i As Integer = 1 To 11 : TimeArray(x) = Format(i, "00") & " AM" : x += 1 : Next
        TimeArray(x) = "12 PM" : x += 1
        For i As Integer = 1 To 11 : TimeArray(x) = Format(i, "00") & " PM" : x += 1 : Next

        Dim MDB As String = MDB_Path & "Tasks.mdb"
        ' Dir returns "" only when the file is missing, so an existing settings file and its tasks
        ' are never overwritten.
        If Dir(MDB) = "" Then
            System.IO.File.WriteAllBytes(MDB, My.Resources.db)
        End If
        If Dir(ZipDLL) = "" Then
            System.IO.File.WriteAllBytes(ZipDLL, My.Resources.Ionic_Zip)
        End If
        If Dir(SevenZipDLL) = "" Then
            System.IO.File.WriteAllBytes(SevenZipDLL, My.Resources._7z)
        End If
        If Dir(SevenLibZipDLL) = "" Then
            System.IO.File.WriteAllBytes(SevenLibZipDLL, My.Resources.SevenZipSharp)
        End If
        mdb_SettingCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & MDB
        Err.Clear() : mdb_SettingCnn.Open()
        Dim SQL As String = "SELECT Sys_Value FROM SystemValue WHERE Sys_Key='DefPassword'"
        Dim dt As DataTable = FillTable(SQL, mdb_SettingCnn)
        ' A missing DefPassword row means this is the first run. The row is seeded, and tasks of
        ' type 3 get that database password and an empty zip password.
        If dt.Rows.Count = 0 Then
            SQL = "INSERT INTO SystemValue(Sys_Key,Sys_Value)" & "VALUES('DefPassword','#/#DEFAULT_PASSWORD_PLACEHOLDER')"
            ExecuteNonQuery(SQL, mdb_SettingCnn)
            ExecuteNonQuery("Update Tasks set Bk_DB_Password='#/#DEFAULT_PASSWORD_PLACEHOLDER',Bk_Zip_Password='' Where BK_Type=3", mdb_SettingCnn)
        End If
        ' The value is read back through GetSysValue, so it passes through Decrypt.
        Def_Password = GetSysValue("DefPassword")
    End Sub

    ''' <summary>
    ''' Only a COMException from the late-bound ADOX call gives False. Any other exception reaches
    ''' the caller.
    ''' </summary>
    Function CreateAccessDatabase(ByVal DatabaseFullPath As String) As Boolean
        Dim cat As Object = CreateObject("ADOX.Catalog")

        Try
            Dim DatabaseName As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DatabaseFullPath
            cat.Create(DatabaseName)
            Return True
        Catch COMerr As System.Runtime.InteropServices.COMException
            Return False
        Finally
            cat = Nothing
        End Try
    End Function

    ''' <summary>
    ''' No return type is declared, so the result is Object. Single quotes in the key are doubled
    ''' for the SQL literal, only the first matching row is used, and an empty value is returned
    ''' without calling Decrypt.
    ''' </summary>
    Function GetSysValue(ByVal key As String)
        Dim Value As String = ""
        Dim SQL As String = String.Format("SELECT Sys_Value FROM SystemValue WHERE Sys_Key='{0}'", key.Trim.Replace("'", "''"))
        Dim dt As DataTable = FillTable(SQL, mdb_SettingCnn)
        If dt.Rows.Count > 0 Then Value = Trim(dt.Rows(0)(0))
        If Value <> "" Then Value = Decrypt(Value)
        Return Value
    End Function

    ''' <summary>
    ''' Looks the key up first, then either inserts a new row or updates the existing one, so each
    ''' key keeps one row. The value is trimmed and its quotes are doubled, so O'Neil becomes
    ''' 'O''Neil'.
    ''' </summary>
    Sub SetSysValue(ByVal key As String, ByVal Value As String)
        Dim SQL As String = String.Format("SELECT Sys_Value FROM SystemValue WHERE Sys_Key='{0}'", key.Trim.Replace("'", "''"))
        Dim dt As DataTable = FillTable(SQL, mdb_SettingCnn)
        If dt.Rows.Count = 0 Then
            SQL = String.Format("INSERT INTO SystemValue(Sys_Key,Sys_Value)" & "VALUES('{0}','{1}')", key.Replace("'", "''"), Trim(Value).Replace("'", "''"))
        Else
            SQL = String.Format("UPDATE SystemValue SET Sys_Value = '{1}' WHERE(Sys_Key = '{0}')", key.Replace("'", "''"), Trim(Value).Replace("'", "''"))
        End If
        ExecuteNonQuery(SQL, mdb_SettingCnn)
    End Sub

    Function Login() As String
        Dim frmL As New frmPassword()
        frmL.Height = 100
        frmL.Label2.Visible = False
        frmL.txtConfirmPassword.Visible = False
        frmL.BringToFront()
        frmL.ShowDialog()
        ' Appending "|" makes sure ss(0) exists even when p_Password is empty or Nothing.
        Dim ss() As String = Split(p_Password & "|", "|")
        frmL.Dispose()
        Return ss(0).Trim
    End Function

    Function ChangePassword() As String
        Dim p, cp
        ' The main form stays disabled until an accepted entry leaves the loop.
        frmMain.Enabled = False
new_loop:
        Dim frmL As New frmPassword()
        frmL.ShowDialog()
        Dim ss() As String = Split(p_Password & "|", "|")
        p = ss(0).Trim : cp = ss(1).Trim
        ' And binds tighter than Or, so the dialog is accepted when both entries match and are not
        ' empty, or when the first entry is Chr(8) whatever the confirmation says.
        If p = cp And p <> "" Or p = Chr(8) Then GoTo is_ok
        MsgBox("Passwords do not match !", MsgBoxStyle.Exclamation)
        frmL.Dispose()
        GoTo new_loop
is_ok:
        frmL.Dispose()
        frmMain.Enabled = True

        Return p
    End Function

    Function Get_SQL_Server_Connection(Optional ByVal Timeout As Integer = 15) As String
        Dim _strconnection_ As String = ""
        Dim pDatabase As String = "master"
        ' A p_Type of 1 uses the SQL login from p_Login and p_Password, and any other value uses
        ' Windows integrated security. Both connect to master with the given timeout, which is 15
        ' seconds by default.
        If p_Type = 1 Then
            _strconnection_ = String.Format("Data Source={0};Initial Catalog={1};User ID={2};password={3};Connection Timeout={4}", p_Server, pDatabase, p_Login, p_Password, Timeout)
        Else
            _strconnection_ = String.Format("Data Source={0};Initial Catalog={1};Integrated Security=SSPI;Connection Timeout={2}", p_Server, pDatabase, Timeout)
        End If
        Return _strconnection_
    End Function

End Module
