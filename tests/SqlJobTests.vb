''' <summary>The jobs that reach SQL Server, run as the program runs them against the stand-in.</summary>
Public Class SqlJobTests
    Implements IClassFixture(Of SqlServerFixture), IDisposable

    ''' <summary>
    ''' xUnit makes one SqlServerFixture for all tests in this class and passes it to each test's
    ''' constructor.
    ''' </summary>
    Private ReadOnly Sql As SqlServerFixture
    Private ReadOnly Root As String

    ''' <summary>
    ''' Runs before each test: it makes a fresh settings folder, kept as Root, and then calls UseIt.
    ''' </summary>
    Public Sub New(ByVal sql As SqlServerFixture)
        Me.Sql = sql
        Root = NewSettings()
        sql.UseIt()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If My.Forms.frmMain IsNot Nothing Then My.Forms.frmMain.Dispose()
        My.Forms.frmMain = Nothing
    End Sub

    <Fact>
    Public Sub AddSqlTask_ListsTheServersDatabasesAndSavesTheTask()
        Dim f As frmMain = StartMain()
        ' Light green means the connection to the server works.
        Assert.Equal(Color.LightGreen, f.labConnect.BackColor)
        Dim listed As New List(Of String)
        Answer(Sub(d)
                   Dim t As frm_Backup_Task = d
                   ' The database list is read when the task form opens, before anything is
                   ' selected.
                   listed.AddRange(t.cmbDatabase.Items.Cast(Of String))
                   t.txtDesc.Text = "Shop"
                   t.cmbDatabase.SelectedItem = "Shop_20"
                   t.txtBackup_Path.Text = Root & "\bk"
                   t.butSave.PerformClick()
               End Sub)
        f.butAdd_Backup_SQLServer_Task.PerformClick()
        ' Both databases on the server are listed, in this order.
        Assert.Equal({"MT004_SG", "Shop_20"}, listed)
        Dim row As DataRow = Query("SELECT * FROM Tasks").Rows(0)
        Assert.Equal("Shop_20", row("Bk_Database"))
        Assert.Equal(1, CInt(row("BK_Type")))
    End Sub

    <Fact>
    Public Sub TestConnection_RefusedLoginTurnsRedWithTheServersMessageAndSavesNothing()
        Dim f As frmMain = StartMain()
        f.txtPassword.Text = "wrong"
        Dim msg As String = ""
        ' TestConn returns False, puts the server's refusal in msg and turns the label red. The
        ' stored SQL_Password keeps the fixture's password, because a failed test saves nothing.
        Assert.False(f.TestConn(msg))
        Assert.Contains("Login failed for user 'sa'", msg)
        Assert.Equal(Color.Red, f.labConnect.BackColor)
        Assert.Equal(SqlServerFixture.Password, GetSysValue("SQL_Password"))
    End Sub

    <Fact>
    Public Sub AddTableTask_ListsTheTablesAndSavesTheFilterAndUseMDB()
        Dim f As frmMain = StartMain()
        Dim tables As New List(Of String)
        Answer(Sub(d)
                   Dim t As frm_Backup_Task = d
                   t.txtDesc.Text = "Orders"
                   t.cmbDatabase.SelectedItem = "Shop_20"
                   ' Tables are read after Shop_20 is chosen, and Orders is its only table.
                   tables.AddRange(t.cmb_Tables.Items.Cast(Of String))
                   t.cmb_Tables.Text = "Orders"
                   ' The default password button fills in the DB password, which is then stored
                   ' encrypted as Def_Password.
                   t.botUseDefPassword1.PerformClick()
                   t.txtSQL.Text = "Ord_Date>=%StartPrevYear%"
                   t.chk_UseMDB.Checked = True
                   t.txtBackup_Path.Text = Root & "\bk"
                   t.butSave.PerformClick()
               End Sub)
        f.butAdd_Backup_Table_Task.PerformClick()
        Assert.Equal({"Orders"}, tables)
        Dim row As DataRow = Query("SELECT * FROM Tasks").Rows(0)
        Assert.Equal(3, CInt(row("BK_Type")))
        Assert.Equal("Orders", row("Bk_Table"))
        Assert.Equal("Ord_Date>=%StartPrevYear%", row("Bk_TSQL_Before"))
        Assert.Equal(1, CInt(row("BK_UseMDB")))
        Assert.Equal(Def_Password, Decrypt(row("Bk_DB_Password")))
    End Sub

    <Fact>
    Public Sub EditTask_SavesTheChangedFields()
        Task_Type = 1
        Save_Task(0, "Shop_20", "", "Before", Root & "\bk", "", Encrypt(""), 0, 1, 0, 1, 0, 0, "", 0)
        Dim f As frmMain = StartMain()
        Answer(Sub(d)
                   Dim t As frm_Backup_Task = d
                   t.txtDesc.Text = "After"
                   t.cmbMethod.SelectedIndex = 3
                   t.butSave.PerformClick()
               End Sub)
        ' Edit takes the task id from column 0 of the first grid row.
        f.Edit(f.DataGridView1(0, 0).Value)
        Dim row As DataRow = Query("SELECT * FROM Tasks").Rows(0)
        Assert.Equal("After", row("Bk_Desc"))
        Assert.Equal("Shop_20", row("Bk_Database"))
        ' Bk_Backup_Method is compared as text, so the check holds whatever the column's type.
        Assert.Equal("3", row("Bk_Backup_Method").ToString())
        ' The grid is reloaded after the save, so column 4 shows the new description.
        Assert.Equal("After", f.DataGridView1(4, 0).Value)
    End Sub

    ''' <summary>Runs the task now as the grid's Run item does, and returns the one file of its archive.</summary>
    Private Function RunNow(ByVal id As Integer, ByVal zipPassword As String) As String
        ' Zip (method 2) is used so that Ionic.Zip can open the archive; Single fails the test if
        ' the run left no archive or more than one.
        App_Compress_Method = 2
        StartCopy(id)
        Dim archive As String = Directory.GetFiles(Root & "/bk").Single()
        Dim back As String = Root & "/back"
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(archive)
            ' The archive should hold exactly one entry, and an empty password is passed for tasks
            ' that have none.
            zip.Entries.Single().ExtractWithPassword(back, zipPassword)
        End Using
        Return Directory.GetFiles(back).Single()
    End Function

    <Fact>
    Public Sub RunSqlTask_ArchivesTheDatabaseBackupAndCountsIt()
        StartMain()
        Task_Type = 1
        Save_Task(0, "Shop_20", "", "Shop", Root & "\bk", "", Encrypt("zpw"), 0, 1, 0, 1, 0, 0, "", 0)
        Dim bak As String = RunNow(1, "zpw")
        Assert.EndsWith(".bak", bak)
        ' The extracted backup opens as an SQLite database that holds the three Orders rows.
        Using cnn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & bak)
            cnn.Open()
            Assert.Equal(3L, New Mono.Data.Sqlite.SqliteCommand("SELECT count(*) FROM Orders", cnn).ExecuteScalar())
        End Using
        ' No working copy of the backup is left in Work_Path after archiving.
        Assert.Empty(Directory.GetFiles(Work_Path.Replace("\", "/"), "*.bak"))
        Dim row As DataRow = Query("SELECT * FROM Tasks").Rows(0)
        Assert.Equal(1, CInt(row("Bk_ConterOK")))
        ' A successful run adds one to Bk_ConterOK and records today in Bk_LastRun.
        Assert.Equal(Today, CDate(row("Bk_LastRun")).Date)
    End Sub

    <Fact>
    Public Sub RunTableTask_ExportsTheFilteredRowsAsText()
        StartMain()
        Task_Type = 3
        Save_Task(0, "Shop_20", "Orders", "Orders", Root & "\bk", Encrypt("tpw"), "", 0, 1, 0, 1, 0, 0, "Ord_Date>=%StartPrevYear%", 0)
        Dim lines() As String = File.ReadAllLines(RunNow(1, "tpw"))
        ' The filter keeps orders from January 1 of last year onward, so each later year drops one
        ' more of the seeded rows until none match.
        Dim expected As Integer = If(Today.Year <= 2025, 3, If(Today.Year = 2026, 2, If(Today.Year = 2027, 1, 0)))
        ' The text export begins with a version line, an info line giving the database, table and
        ' row count, and a fields line of names and types; there are four lines besides the rows.
        Assert.Equal("Version = 2.0", lines(0))
        Assert.Equal("info = Shop_20,Orders," & expected, lines(1))
        Assert.StartsWith("fields = Ord_Id As Int32,Ord_Customer As String,", lines(2))
        Assert.Equal(4 + expected, lines.Length)
        ' The .tbl working file is not left in Work_Path after archiving.
        Assert.Empty(Directory.GetFiles(Work_Path.Replace("\", "/"), "*.tbl"))
    End Sub

    <Fact>
    Public Sub RunTableTask_WithUseMDB_ExportsTheTableWithItsColumnTypes()
        StartMain()
        Task_Type = 3
        Save_Task(0, "Shop_20", "Orders", "Orders", Root & "\bk", Encrypt("tpw"), "", 0, 1, 0, 1, 0, 0, "", 1)
        Dim mdb As String = RunNow(1, "tpw")
        ' With UseMDB, the export is an .mdb file named after the database and table.
        Assert.EndsWith("Shop_20-Orders.mdb", mdb)
        Using cnn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & mdb)
            cnn.Open()
            Dim ddl As String = New Mono.Data.Sqlite.SqliteCommand("SELECT sql FROM sqlite_master WHERE name='Orders'", cnn).ExecuteScalar()
            ' Upper-casing the DDL makes the check ignore case, while the columns must still
            ' appear in this order with these types.
            Assert.Contains("[ORD_ID] INTEGER,[ORD_CUSTOMER] TEXT(50),[ORD_NOTE] MEMO,[ORD_DATE] DATETIME,[ORD_TOTAL] DECIMAL(18,5)", ddl.ToUpper())
            Assert.Contains("[ORD_PAID] BIT,[ORD_ITEMS] DOUBLE,[ORD_SCAN] IMAGE", ddl.ToUpper())
            Assert.Equal(3L, New Mono.Data.Sqlite.SqliteCommand("SELECT count(*) FROM Orders", cnn).ExecuteScalar())
            ' A note containing an apostrophe comes through unchanged.
            Assert.Equal("it's late", New Mono.Data.Sqlite.SqliteCommand("SELECT Ord_Note FROM Orders WHERE Ord_Id=3", cnn).ExecuteScalar())
        End Using
    End Sub

    <Fact>
    Public Sub RunTableTask_MissingTableIsArchivedAsTheErrorFile()
        StartMain()
        Task_Type = 3
        ' A table task on a table that does not exist still produces an archive, which holds an
        ' error file instead of data.
        Save_Task(0, "Shop_20", "Nope", "Nope", Root & "\bk", "", "", 0, 1, 0, 1, 0, 0, "", 0)
        Dim lines() As String = File.ReadAllLines(RunNow(1, ""))
        Assert.Equal("Error", lines(0))
        ' The second line is the query that failed, including its double space, and the third line
        ' is the server's message.
        Assert.Equal("Select * FROM  Shop_20.dbo.Nope", lines(1))
        Assert.Contains("Invalid object name", lines(2))
    End Sub

    <Fact>
    Public Sub RunSqlTask_RefusedBackupIsLoggedAndCountedAsAnError()
        StartMain()
        Task_Type = 1
        Save_Task(0, "Nope", "", "Nope", Root & "\bk", "", "", 0, 1, 0, 1, 0, 0, "", 0)
        ' Listing the event log files before the run lets the test find the one file that the
        ' failed run adds.
        Dim before() As String = EventLogFiles()
        StartCopy(1)
        Dim row As DataRow = Query("SELECT * FROM Tasks").Rows(0)
        Assert.Equal(1, CInt(row("Bk_ConterError")))
        ' A failed run raises Bk_ConterError, leaves Bk_ConterOK null and writes nothing to the
        ' backup folder.
        Assert.True(IsDBNull(row("Bk_ConterOK")))
        Assert.Empty(Directory.GetFiles(Root & "/bk"))
        Dim added As String = EventLogFiles().Except(before).Single()
        Assert.Contains("Database 'Nope' does not exist", File.ReadAllText(added))
    End Sub

    <Fact>
    Public Sub ServiceMode_RunsTheDueSqlAndTableTasks()
        StartMain()
        Task_Type = 1
        ' A SQL task on Shop_20 and a table task with UseMDB on the signature table, both due in
        ' service mode.
        Save_Task(0, "Shop_20", "", "Shop", Root & "\bk", "", "", 0, 1, 0, 1, 0, 0, "", 0)
        Task_Type = 3
        Save_Task(0, "MT004_SG", "DORDANOR_Signature", "Sign", Root & "\bk", "", "", 0, 1, 0, 1, 0, 0, "", 1)
        App_Compress_Method = 1
        StartCopy(0)
        Dim names As List(Of String) = Directory.GetFiles(Root & "/bk").Select(Function(n) Path.GetFileName(n)).ToList()
        ' Archive names are lower case. The table task's base name keeps .tbl while its content
        ' extension is .mdb, and method 1 adds .gz to each.
        Assert.Contains("shop_20~Backup-" & Format(Today, "yyyy-MM-dd") & ".bak.gz", names)
        Assert.Contains("mt004_sg-dordanor_signature.tbl~Backup-" & Format(Today, "yyyy-MM-dd") & ".mdb.gz", names)
        ' The folder holds four archives in all for the two tasks.
        Assert.Equal(4, names.Count)
    End Sub

    <Fact>
    Public Sub ServiceMode_RunsATableTaskOfADatabaseUpgradedFromFixId2()
        StartMain()
        Task_Type = 3
        Save_Task(0, "Shop_20", "Orders", "Orders", Root & "\bk", "", "", 0, 1, 0, 1, 0, 0, "", 0)
        ' The task is saved first, and then the column is dropped and Fix_Id set back to 2, so the
        ' upgrade has to add BK_UseMDB to an existing row before the service run reads it.
        ExecuteNonQuery("ALTER TABLE Tasks DROP COLUMN BK_UseMDB", mdb_SettingCnn)
        SetSysValue("Fix_Id", 2)
        Fix_Setting_DB()
        App_Compress_Method = 1
        StartCopy(0)
        ' Without UseMDB, the table export is archived as .tbl.gz and counted as a success.
        Assert.Contains("shop_20-orders.tbl~Backup-" & Format(Today, "yyyy-MM-dd") & ".tbl.gz", Directory.GetFiles(Root & "/bk").Select(Function(n) Path.GetFileName(n)))
        Assert.Equal(1, CInt(Query("SELECT Bk_ConterOK FROM Tasks").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Closing_WithAnActiveSqlTaskAndTheServerUp_Closes()
        Task_Type = 1
        Save_Task(0, "Shop_20", "", "Shop", Root & "\bk", "", "", 0, 1, 0, 1, 0, 0, "", 0)
        Dim f As frmMain = StartMain()
        ' With the server reachable, closing asks nothing and the form is disposed.
        f.butClose.PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub Closing_WithAnActiveSqlTaskAndTheServerDown_AsksBeforeExit()
        Task_Type = 1
        Save_Task(0, "Shop_20", "", "Shop", Root & "\bk", "", "", 0, 1, 0, 1, 0, 0, "", 0)
        Dim f As frmMain = StartMain()
        ' An unreachable address makes the close ask before exiting; answering No keeps the form
        ' open with the connection label red.
        f.txtServer.Text = "127.0.0.1,1"
        Answer(Sub(m) m.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "No").PerformClick())
        f.Close()
        Assert.False(f.IsDisposed)
        Assert.Equal(Color.Red, f.labConnect.BackColor)
    End Sub

    <Fact>
    Public Sub ToolsPanel_ExportsRestoresAndWritesTheSignatures()
        ' The tools panel is shown for this computer name, and the variable is cleared right after
        ' start so it does not reach other tests.
        Environment.SetEnvironmentVariable("ComputerName", "TORROTO-7")
        Dim f As frmMain = StartMain()
        Environment.SetEnvironmentVariable("ComputerName", Nothing)
        Assert.True(f.Panel_Torroto.Visible)
        ' A D: folder left from an earlier run is removed so the export starts from nothing.
        If Directory.Exists("D:") Then Directory.Delete("D:", True)
        ' Mono makes a folder named D: of a relative D:\ path, but its MkDir does not map D:\gh
        Directory.CreateDirectory("D:/gh")

        ' Button1 exports the signature table to an .mdb in D:, which is copied to t.mdb for
        ' Button2 to restore into DORDANOR_Signature2. Button3 writes each signature to a file in
        ' D:/gh named by account number followed by tmp.jpg.
        f.Button1.PerformClick()
        File.Copy("D:/MT004_SG-DORDANOR_Signature.mdb", "D:/t.mdb")
        f.Button2.PerformClick()
        f.Button3.PerformClick()

        Dim restored As DataTable = FillTable("SELECT SG_Id, SG_AcNum FROM MT004_SG.dbo.DORDANOR_Signature2 ORDER BY SG_Id", SQL_Server_Cnn)
        Assert.Equal({"1000-01", "1000-02", "1000-03"}, restored.Rows.Cast(Of DataRow).Select(Function(r) r("SG_AcNum").ToString()))
        ' The file for account 1000-02 must hold exactly these bytes.
        Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47, &HD, &HA, &H1A, &HA, 2}, File.ReadAllBytes("D:/gh/1000-02tmp.jpg"))

        ' without an MDB to read, the restore leaves the table as it was
        File.Delete("D:/t.mdb")
        f.Button2.PerformClick()
        ' The three rows come from the earlier restore, so the second click neither cleared nor
        ' added any rows.
        Assert.Equal(3, FillTable("SELECT SG_Id FROM MT004_SG.dbo.DORDANOR_Signature2", SQL_Server_Cnn).Rows.Count)
    End Sub
End Class
