''' <summary>The jobs on the settings database, run as the program runs them.</summary>
Public Class SettingsJobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so each test starts
    ''' without a default frmMain left over from the previous one.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If My.Forms.frmMain IsNot Nothing Then My.Forms.frmMain.Dispose()
        My.Forms.frmMain = Nothing
    End Sub

    <Fact>
    Public Sub FirstStart_MakesTheSchemaAndAsksTheNewPasswordUntilBothMatch()
        NewSettings()
        ' A new settings database is at Fix_Id 3, and its Tasks table already has the BK_UseMDB
        ' column even though it has no rows.
        Assert.Equal("3", GetSysValue("Fix_Id"))
        Assert.Equal(0, Query("SELECT Bk_id,BK_UseMDB,Bk_Table FROM Tasks").Rows.Count)
        ' Answer takes replies in the order the dialogs are expected to open: a mismatched pair,
        ' then closing the message that the mismatch brings, then a matching pair.
        Answer(Password("abc", "abd"), CloseIt(), Password("abc", "abc"))
        Assert.True(My.Forms.frmMain.Chek_App_Password())
        Assert.Equal("abc", GetSysValue("App_password"))
        ' GetSysValue yields the plain password, while the stored column holds something else.
        Assert.NotEqual("abc", Query("SELECT Sys_Value FROM SystemValue WHERE Sys_Key='App_password'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub FirstStart_SeedsTheDefaultPasswordSoTheNextStartKeepsATableTasksPassword()
        NewSettings()
        ' First start seeds exactly one default password row.
        Assert.Equal(1, Query("SELECT Sys_Value FROM SystemValue WHERE Sys_Key='DefPassword'").Rows.Count)
        Task_Type = 3
        ' Across these tests, the sixth Save_Task argument is the encrypted DB password and the
        ' seventh the encrypted zip password. The ninth is 1 for an active task and 0 for an
        ' inactive one, the second to last is the filter, and the last is UseMDB.
        Save_Task(0, "Shop_20", "Orders", "Orders", "c:\bk", Encrypt("tpw"), "", 0, 1, 0, 1, 0, 0, "", 0)
        ' Closing the settings connection and running init and Fix_Setting_DB again repeats a
        ' program start on the same database. The table task's DB password must still decrypt to
        ' tpw afterwards.
        mdb_SettingCnn.Close()
        init()
        Fix_Setting_DB()
        Assert.Equal("tpw", Decrypt(Query("SELECT Bk_DB_Password FROM Tasks").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Login_AcceptsOnlyThePasswordAndCancelEnds()
        NewSettings()
        SetSysValue("App_password", Encrypt("abc"))
        Dim f As New frmMain
        Answer(Password("bad"), Password("abc"), Password(Nothing))
        ' A wrong password returns 0, the right one returns 1, and a cancelled dialog (Nothing)
        ' returns -1.
        Assert.Equal(0, f.ChekLogin())
        Assert.Equal(1, f.ChekLogin())
        Assert.Equal(-1, f.ChekLogin())
    End Sub

    <Fact>
    Public Sub ChangePassword_AsksTheCurrentOneThenTheNewOneTwice()
        NewSettings()
        Dim f As frmMain = StartMain("abc")
        ' The current password is asked first and the new one twice; when both new entries are
        ' equal, the stored value changes.
        Answer(Password("abc"), Password("new", "new"))
        f.ChangePasswordToolStripMenuItem.PerformClick()
        Assert.Equal("new", GetSysValue("App_password"))
    End Sub

    <Fact>
    Public Sub Upgrade_FromFixId2_AddsUseMDBAndTheSignatureTask()
        NewSettings()
        Task_Type = 1
        Save_Task(0, "ABC_20", "", "Main", "c:\bk", Encrypt("dbpw"), "", 4, 1, 2, 1, 0, 0, "", 0)
        ' Dropping BK_UseMDB and setting Fix_Id back to 2 makes the database look like one made
        ' before the upgrade.
        ExecuteNonQuery("ALTER TABLE Tasks DROP COLUMN BK_UseMDB", mdb_SettingCnn)
        SetSysValue("Fix_Id", 2)

        Fix_Setting_DB()

        Assert.Equal("3", GetSysValue("Fix_Id"))
        Dim sg As DataTable = Query("SELECT * FROM Tasks WHERE BK_Type=3")
        Assert.Equal(1, sg.Rows.Count)
        ' For the SQL task on ABC_20, the added task uses ABC_SG. It takes that task's backup path
        ' and gets the previous-year filter and UseMDB set to 1.
        Assert.Equal("ABC_SG", sg.Rows(0)("Bk_Database"))
        Assert.Equal("DORDANOR_Signature", sg.Rows(0)("Bk_Table"))
        Assert.Equal("c:\bk", sg.Rows(0)("Bk_Backup_Path"))
        Assert.Equal("SG_Date>=%StartPrevYear%", sg.Rows(0)("Bk_TSQL_Before"))
        Assert.Equal(1, CInt(sg.Rows(0)("BK_UseMDB")))
    End Sub

    <Fact>
    Public Sub AddFileTask_ChecksTheDescriptionThenSavesAndRemoveDeletesIt()
        Dim root As String = NewSettings()
        Dim bk As String = ""
        ' NewFile makes the source file under root and sets bk to the backup folder, which the run
        ' test reads as root/bk.
        Dim src As String = NewFile(root, bk)
        Dim f As frmMain = StartMain()
        Dim savedWhenAsked As Integer = -1
        ' The first save has no description, so a message opens. The second handler counts the
        ' rows at that moment (expected 0) and closes the message. The third fills in the
        ' description, picks the default zip password and saves again.
        Answer(Sub(d)
                   Dim t As frm_Backup_Task = d
                   t.txtFilePath.Text = src
                   t.txtBackup_Path.Text = bk
                   t.butSave.PerformClick()
               End Sub,
               Sub(m)
                   savedWhenAsked = Query("SELECT * FROM Tasks").Rows.Count
                   m.Close()
               End Sub,
               Sub(d)
                   Dim t As frm_Backup_Task = d
                   t.txtDesc.Text = "My file"
                   t.botUseDefPassword2.PerformClick()
                   t.butSave.PerformClick()
               End Sub)
        f.butAdd_Backup_File_Task.PerformClick()

        Assert.Equal(0, savedWhenAsked)
        Dim row As DataRow = Query("SELECT * FROM Tasks").Rows(0)
        Assert.Equal("My file", row("Bk_Desc"))
        Assert.Equal(src, row("Bk_Database"))
        Assert.Equal(2, CInt(row("BK_Type")))
        Assert.Equal(Def_Password, Decrypt(row("Bk_Zip_Password")))
        Assert.Equal(1, f.DataGridView1.RowCount)

        ' Column 4 holds the description; selecting a cell in row 0 makes that task the one Remove
        ' acts on.
        f.DataGridView1.CurrentCell = f.DataGridView1(4, 0)
        ' Button captions may carry an ampersand for the access key, so it is stripped before
        ' matching "Yes".
        Answer(Sub(m) m.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
        f.butRemove.PerformClick()
        Assert.Equal(0, Query("SELECT * FROM Tasks").Rows.Count)
    End Sub

    <Fact>
    Public Sub RunFileTask_ArchivesIntoAnExistingFolderAndCountsIt()
        Dim root As String = NewSettings()
        Dim bk As String = ""
        Dim src As String = NewFile(root, bk)
        ' The backup folder is made beforehand so the run writes into a folder that already
        ' exists.
        MkDir(bk)
        Task_Type = 2
        Save_Task(0, src, "", "File", bk, "", Encrypt("fz"), 0, 1, 0, 1, 0, 0, "", 0)
        App_Compress_Method = 2

        StartCopy(1)

        Dim archive As String = Directory.GetFiles(root & "/bk").Single()
        ' With method 2, the name is the source name, "~Backup-", today's date and .zip, and the
        ' entry opens only with the task's zip password fz.
        Assert.Equal("data.txt~Backup-" & Format(Today, "yyyy-MM-dd") & ".zip", Path.GetFileName(archive))
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(archive)
            Dim content As New MemoryStream
            zip("data.txt").ExtractWithPassword(content, "fz")
            Assert.Equal("the data", System.Text.Encoding.UTF8.GetString(content.ToArray()))
        End Using
        Assert.Equal(1, CInt(Query("SELECT Bk_ConterOK FROM Tasks").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Settings_SavesWorkPathCompressionAndDefaultPasswordWhenTheFolderExists()
        Dim root As String = NewSettings()
        ' Work_Path is given a starting value, and the new folder is created first because the
        ' setting is expected to be saved only when the folder exists.
        Work_Path = FixPath(MDB_Path)
        MkDir(root & "\work")
        Answer(Sub(d)
                   Dim s As frmSetting = d
                   s.txtWorkPath.Text = root & "\work"
                   s.cmbCompress.SelectedIndex = 2
                   s.txtDefPassword.Text = "dp1"
                   s.butSave.PerformClick()
               End Sub)
        Call New frmMain().SettingToolStripMenuItem.PerformClick()
        ' The work path is stored with a trailing backslash, and the compression choice reaches
        ' the running value as well as the stored setting.
        Assert.Equal(root & "\work\", GetSysValue("Work_Path"))
        Assert.Equal("2", GetSysValue("APP_Compress_Method"))
        Assert.Equal("dp1", GetSysValue("DefPassword"))
        Assert.Equal(2, App_Compress_Method)
    End Sub

    <Fact>
    Public Sub ServiceMode_RunsADueFileTaskAndKeepsOnlyTheLastArchives()
        Dim root As String = NewSettings()
        Dim bk As String = ""
        Dim src As String = NewFile(root, bk)
        MkDir(bk)
        Task_Type = 2
        Save_Task(0, src, "", "File", bk, "", "", 4, 1, 0, 1, 0, 0, "", 0)
        ' Builds the archive name for a day offset from today, with the .txt.gz extension that
        ' method 1 gives.
        Dim name = Function(d As Integer) "data.txt~Backup-" & Format(Today.AddDays(d), "yyyy-MM-dd") & ".txt.gz"
        ' Three old archives, dated 20, 9 and 3 days back, are placed in the folder before the
        ' run.
        For Each d As Integer In {-20, -9, -3}
            File.WriteAllText(root & "/bk/" & name(d), "old")
        Next
        App_Compress_Method = 1

        ' StartCopy(0) runs the due tasks as the service does. Afterwards the archives from 20 and
        ' 9 days back are gone, the one from 3 days back stays, and yesterday's and today's
        ' archives are new.
        StartCopy(0)

        Dim names As List(Of String) = Directory.GetFiles(root & "/bk").Select(Function(n) Path.GetFileName(n)).OrderBy(Function(n) n).ToList()
        Assert.Equal({name(-3), name(-1), name(0)}, names)
    End Sub

    <Fact>
    Public Sub Login_FiveWrongPasswordsCloseWithoutTheExitQuestionOfActiveSqlTasks()
        Dim root As String = NewSettings()
        Task_Type = 1
        Save_Task(0, "Shop_20", "", "Active", root & "\bk", "", "", 0, 1, 0, 1, 0, 0, "", 0)
        SetSysValue("App_password", Encrypt("abc"))
        ' Port 1 on the loopback address makes the server unreachable, which is the condition that
        ' would bring up the exit question for an active SQL task.
        SetSysValue("SQL_Server", "127.0.0.1,1")
        Dim asked As Boolean = False
        ' Five wrong passwords are queued, then a handler that answers No if the exit question
        ' opens; asked staying False shows that the question never opened.
        Dim pending As Timer = Answer(Password("bad"), Password("bad"), Password("bad"), Password("bad"), Password("bad"),
                                      Sub(m)
                                          asked = True
                                          m.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "No").PerformClick()
                                      End Sub)
        Dim f As frmMain = My.Forms.frmMain
        f.Show()
        ' Stopping the returned Timer keeps the unused handler from firing during a later test.
        pending.Stop()
        Assert.False(asked)
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub Closing_WithoutAnActiveSqlTask_ClosesWithoutAsking()
        Dim root As String = NewSettings()
        Task_Type = 1
        ' The ninth argument 0 marks the task inactive, so closing asks nothing.
        Save_Task(0, "Shop_20", "", "Inactive", root & "\bk", "", "", 0, 0, 0, 1, 0, 0, "", 0)
        Dim f As frmMain = StartMain()
        f.Close()
        Assert.True(f.IsDisposed)
    End Sub
End Class
