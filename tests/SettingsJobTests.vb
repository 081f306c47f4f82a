''' <summary>The jobs on the settings database, run as the program runs them.</summary>
Public Class SettingsJobTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        If My.Forms.frmMain IsNot Nothing Then My.Forms.frmMain.Dispose()
        My.Forms.frmMain = Nothing
    End Sub

    <Fact>
    Public Sub FirstStart_MakesTheSchemaAndAsksTheNewPasswordUntilBothMatch()
        NewSettings()
        Assert.Equal("3", GetSysValue("Fix_Id"))
        Assert.Equal(0, Query("SELECT Bk_id,BK_UseMDB,Bk_Table FROM Tasks").Rows.Count)
        Answer(Password("abc", "abd"), CloseIt(), Password("abc", "abc"))
        Assert.True(My.Forms.frmMain.Chek_App_Password())
        Assert.Equal("abc", GetSysValue("App_password"))
        Assert.NotEqual("abc", Query("SELECT Sys_Value FROM SystemValue WHERE Sys_Key='App_password'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub Login_AcceptsOnlyThePasswordAndCancelEnds()
        NewSettings()
        SetSysValue("App_password", Encrypt("abc"))
        Dim f As New frmMain
        Answer(Password("bad"), Password("abc"), Password(Nothing))
        Assert.Equal(0, f.ChekLogin())
        Assert.Equal(1, f.ChekLogin())
        Assert.Equal(-1, f.ChekLogin())
    End Sub

    <Fact>
    Public Sub ChangePassword_AsksTheCurrentOneThenTheNewOneTwice()
        NewSettings()
        Dim f As frmMain = StartMain("abc")
        Answer(Password("abc"), Password("new", "new"))
        f.ChangePasswordToolStripMenuItem.PerformClick()
        Assert.Equal("new", GetSysValue("App_password"))
    End Sub

    <Fact>
    Public Sub Upgrade_FromFixId2_AddsUseMDBAndTheSignatureTask()
        NewSettings()
        Task_Type = 1
        Save_Task(0, "ABC_20", "", "Main", "c:\bk", Encrypt("dbpw"), "", 4, 1, 2, 1, 0, 0, "", 0)
        ExecuteNonQuery("ALTER TABLE Tasks DROP COLUMN BK_UseMDB", mdb_SettingCnn)
        SetSysValue("Fix_Id", 2)

        Fix_Setting_DB()

        Assert.Equal("3", GetSysValue("Fix_Id"))
        Dim sg As DataTable = Query("SELECT * FROM Tasks WHERE BK_Type=3")
        Assert.Equal(1, sg.Rows.Count)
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
        Dim src As String = NewFile(root, bk)
        Dim f As frmMain = StartMain()
        Dim savedWhenAsked As Integer = -1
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

        f.DataGridView1.CurrentCell = f.DataGridView1(4, 0)
        Answer(Sub(m) m.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
        f.butRemove.PerformClick()
        Assert.Equal(0, Query("SELECT * FROM Tasks").Rows.Count)
    End Sub
End Class
