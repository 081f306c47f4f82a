Public Class frm_Backup_Task

    Private Sub frmTask_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Task_Type selects the form layout: 1 is a database backup, 2 is a file backup and 3 is a
        ' single table backup. Only type 3 keeps the second tab page and the chk_UseMDB option.
        If Task_Type <> 3 Then
            TabControl1.TabPages.RemoveAt(1)
            chk_UseMDB.Visible = False
        Else
            labPassword.Text = "Zip Password:"
        End If

        ' For type 3 the zip password box is replaced by the table list (see the Task_Type = 3
        ' branch below), so its default-password button is hidden.
        botUseDefPassword2.Visible = Not (Task_Type = 3)

        chkMezanFactor.Visible = False
        ' The connection is opened here because fillDatabases and fillTables both query
        ' SQL_Server_Cnn.
        SQL_Server_Cnn.Open()

        For i As Integer = 0 To MethodsArray.Length - 1
            cmbMethod.Items.Add(MethodsArray(i, 1))
        Next
        cmbMethod.SelectedIndex = 0

        Fill_BackupPath()
        txtBackup_Path.SelectedIndex = 0

        ' Adds 24 entries, one per hour. The selected index (0–23) is saved directly as
        ' Start_Time.
        For i As Integer = 0 To 23
            cmbTime.Items.Add(TimeArray(i))
        Next

        cmbTrigger.Items.Clear()
        ' Starts at 1, so combo index i-1 shows TriggerArray(i). butSave_Click stores
        ' SelectedIndex + 1, which brings the saved value back to that TriggerArray position.
        For i As Integer = 1 To TriggerArray.Length - 1
            cmbTrigger.Items.Add(TriggerArray(i))
        Next

        ' Setting the index fires cmbTrigger_SelectedIndexChanged, which fills cmbFreq before any
        ' saved task is loaded.
        cmbTrigger.SelectedIndex = 0
        cmbTime.SelectedIndex = 0

        If Task_Type = 1 Then
            fillDatabases()
            GroupSQL.Visible = True
            GroupFile.Visible = False
            Me.Text = "SQL Database Backup Task"
        ElseIf Task_Type = 2 Then
            GroupFile.Top = GroupSQL.Top
            GroupFile.Left = GroupSQL.Left
            GroupSQL.Visible = False
            GroupFile.Visible = True
            Me.Text = "File Backup Task"
        ElseIf Task_Type = 3 Then
            fillDatabases()
            GroupSQL.Visible = True
            GroupFile.Visible = False
            Me.Text = "SQL Database Table Backup Task"

            Lab_Zip_Tbl.Text = "Tables:"
            cmb_Tables.Top = txtZipPassword.Top
            cmb_Tables.Visible = True
            txtZipPassword.Visible = False
        End If

        ' A positive p_CurTask means an existing task is being edited, so its stored values
        ' overwrite the defaults set above.
        If p_CurTask > 0 Then
            FillTask(p_CurTask)
        End If
        txtDBPassword.MaxLength = 20
    End Sub

    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click

        Dim Bk_Database As String = ""
        If Task_Type = 1 Or Task_Type = 3 Then
            Bk_Database = cmbDatabase.Text.Trim
        ElseIf Task_Type = 2 Then
            Bk_Database = txtFilePath.Text.Trim
        End If

        Dim Bk_Desc As String = txtDesc.Text.Trim
        Dim Bk_Path As String = txtBackup_Path.Text.Trim
        Dim Bk_DB_Password As String = ""
        ' The database password is encrypted only when one was typed. The zip password below is
        ' always passed through Encrypt, even when blank. Trim also strips the space padding that
        ' FillTask adds to the text boxes.
        If txtDBPassword.Text.Trim <> "" Then Bk_DB_Password = Encrypt(txtDBPassword.Text.Trim).Trim
        Dim Bk_Zip_Password As String = Encrypt(txtZipPassword.Text.Trim).Trim
        Dim Active As Integer = 0
        If chkActive.Checked = True Then Active = 1
        Dim Start_Time As Integer = cmbTime.SelectedIndex

        If Bk_Desc = "" Then
            MsgBox("You must enter descreption.")
            Exit Sub
        End If

        If Bk_Database = "" Then
            MsgBox("You must select database.")
            Exit Sub
        End If

        If Bk_Path = "" Then
            MsgBox("You must enter path.")
            Exit Sub
        End If

        If cmb_Tables.Text.Trim = "" And Task_Type = 3 Then
            MsgBox("You must select Table.")
            Exit Sub
        End If

        ' Stored as 1-based. For example, the first trigger entry (index 0) is saved as 1, and
        ' FillTask subtracts 1 to restore it.
        Dim Trigger As Integer = cmbTrigger.SelectedIndex + 1
        ' The meaning of this index depends on the trigger. Under the third trigger, index 0 means
        ' day 1 and index 28 means "Last day".
        Dim BK_Trigger_Day As Integer = cmbFreq.SelectedIndex
        Dim Method As Integer = cmbMethod.SelectedIndex
        Dim Mezan_Factor As Integer = 0
        If chkMezanFactor.Checked Then Mezan_Factor = 1
        Dim Table_name As String = cmb_Tables.Text.Trim

        Dim sql As String = txtSQL.Text.Trim

        ' A checked box converts to -1, and -1 * -1 gives 1. An unchecked box gives 0. This
        ' matches the "1"/"0" comparison in FillTask.
        Dim UseMDB As Integer = Math.Abs(chk_UseMDB.Checked * -1)
        If Not Save_Task(p_CurTask, Bk_Database, Table_name, Bk_Desc, Bk_Path, Bk_DB_Password, Bk_Zip_Password, Method, Active, Start_Time, Trigger, BK_Trigger_Day, Mezan_Factor, sql, UseMDB) Then
            ' Err.Description reports whatever error was last raised during the save.
            MsgBox("Error " & Err.Description)
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Ignore
            Me.Dispose()
        End If
    End Sub

    Sub fillDatabases()
        ' dbid values 1 to 4 are the SQL Server system databases, so only user databases are
        ' listed.
        Dim sql As String = "SELECT [name] FROM master.dbo.sysdatabases WHERE dbid > 4 order by [name]"
        Dim t As DataTable = fillTable(sql, SQL_Server_Cnn)
        cmbDatabase.Items.Clear()
        For i As Integer = 0 To t.Rows.Count - 1
            cmbDatabase.Items.Add(t.Rows(i)("name").ToString.Trim)
        Next
    End Sub

    Sub fillTables(ByVal db As String)
        ' Any closing bracket in the database name is doubled so the name stays inside the [ ]
        ' delimiters. The filter xtype = 'U' keeps only user tables.
        Dim sql As String = String.Format("SELECT name FROM [{0}].dbo.SYSOBJECTS WHERE(xtype = 'U')ORDER BY name", Replace(db, "]", "]]"))
        Dim t As DataTable = fillTable(sql, SQL_Server_Cnn)
        cmb_Tables.Items.Clear()
        For i As Integer = 0 To t.Rows.Count - 1
            cmb_Tables.Items.Add(t.Rows(i)("name").ToString.Trim)
        Next
    End Sub

    Sub FillTask(ByVal id As Long)

        On Error Resume Next

        ' Tasks lives in the settings database reached through mdb_SettingCnn, not on the SQL
        ' Server connection.
        Dim sql As String = "SELECT * FROM Tasks WHERE Bk_id={0}"

        Dim t As DataTable = fillTable(String.Format(sql, p_CurTask), mdb_SettingCnn)

        If t.Rows.Count > 0 Then
            txtDBPassword.MaxLength = 200
            ' Appending 100 spaces lets the later Substring(0, 30) succeed for short passwords. A
            ' 3-character password becomes that text plus 27 spaces in the box.
            Dim Bk_DB_Password As String = Decrypt(t.Rows(0)("Bk_DB_Password").ToString.Trim) & StrDup(100, " ")
            Dim Bk_Zip_Password As String = Decrypt(t.Rows(0)("Bk_Zip_Password").ToString.Trim) & StrDup(100, " ")

            txtDesc.Text = t.Rows(0)("Bk_Desc").ToString.Trim

            If Task_Type = 1 Or Task_Type = 3 Then
                cmbDatabase.Text = t.Rows(0)("Bk_Database").ToString.Trim
                If Task_Type = 3 Then
                    cmb_Tables.Text = t.Rows(0)("Bk_Table").ToString.Trim
                End If
            ElseIf Task_Type = 2 Then
                txtFilePath.Text = t.Rows(0)("Bk_Database").ToString.Trim
            End If

            ' Because of On Error Resume Next, a stored index that is outside the combo's range
            ' skips only that assignment.
            cmbMethod.SelectedIndex = t.Rows(0)("Bk_Backup_Method")
            cmbTime.SelectedIndex = t.Rows(0)("Bk_Start_Time")

            txtDBPassword.Text = Bk_DB_Password.Substring(0, 30)
            txtZipPassword.Text = Bk_Zip_Password.Substring(0, 30)

            txtBackup_Path.Text = t.Rows(0)("Bk_Backup_Path").ToString.Trim

            chkActive.Checked = t.Rows(0)("Bk_Active").ToString.Trim = "1"
            ' Changing the trigger rebuilds cmbFreq through its event handler, so the frequency
            ' index must be set after this line.
            cmbTrigger.SelectedIndex = t.Rows(0)("Bk_Backup_Trigger") - 1
            cmbFreq.SelectedIndex = t.Rows(0)("Bk_Backup_Trigger_Day")

            ' MaxLength is raised to 200 while the saved values are loaded and set back to 20
            ' here, so later typing is limited to 20 characters.
            txtDBPassword.MaxLength = 20

            Dim Mezan_Factor As Object = t.Rows(0)("BK_Mezan_Factor")
            chkMezanFactor.Checked = Mezan_Factor = 1
            ' The Mezan factor option stays hidden unless the saved task has it set. Otherwise it
            ' appears only after a double-click on labCleck.
            chkMezanFactor.Visible = chkMezanFactor.Checked

            txtSQL.Text = t.Rows(0)("Bk_TSQL_Before").ToString.Trim
            chk_UseMDB.Checked = t.Rows(0)("Bk_UseMDB").ToString.Trim = "1"
        End If
    End Sub

    Private Sub cmbTrigger_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTrigger.SelectedIndexChanged

        ' Every trigger choice resets the label and re-enables cmbFreq. The list is then rebuilt
        ' and the first entry selected, so the previous frequency is discarded.
        labFreq.Text = "At Day:"
        cmbFreq.Enabled = True

        Select Case cmbTrigger.SelectedIndex
            Case 0
                cmbFreq.Items.Clear()
                cmbFreq.Items.Add("Every Day")
                cmbFreq.Items.Add("Every day except Friday")
                cmbFreq.Items.Add("Every day except Friday and Saturday")
                cmbFreq.SelectedIndex = 0
            Case 1
                cmbFreq.Items.Clear()
                cmbFreq.Items.Add("sun")
                cmbFreq.Items.Add("mon")
                cmbFreq.Items.Add("tue")
                cmbFreq.Items.Add("wed")
                cmbFreq.Items.Add("thu")
                cmbFreq.Items.Add("fri")
                cmbFreq.Items.Add("sat")
                cmbFreq.SelectedIndex = 0
            Case 2
                cmbFreq.Items.Clear()
                ' Days 1 to 28 occur in every month, and the extra "Last day" entry stands for the
                ' month's end.
                For i As Integer = 1 To 28
                    cmbFreq.Items.Add(i.ToString.Trim)
                Next
                cmbFreq.Items.Add("Last day")
                cmbFreq.SelectedIndex = 0
        End Select
    End Sub

    Private Sub labCleck_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles labCleck.DoubleClick
        chkMezanFactor.Visible = True
    End Sub

    Private Sub butBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowse.Click

        OpenFileDialog1.Title = "Please select a file"
        OpenFileDialog1.Filter = "All Files|*.*"
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Forward slashes are converted to backslashes so the stored path uses Windows
            ' separators.
            txtFilePath.Text = OpenFileDialog1.FileName.Replace("/", "\")
        End If
    End Sub

    Private Sub labCleck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labCleck.Click

    End Sub

    Private Sub cmbDatabase_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDatabase.SelectedIndexChanged
        ' Re-querying the tables of the chosen database keeps cmb_Tables in step with cmbDatabase.
        fillTables(cmbDatabase.Text)
    End Sub

    Private Sub botBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botBrowse.Click
        On Error Resume Next
        ' The folder dialog opens at Work_Path. The chosen folder replaces the text of the path
        ' combo.
        FolderBrowserDialog1.SelectedPath = Work_Path
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtBackup_Path.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Sub Fill_BackupPath()
        txtBackup_Path.Items.Clear()
        ' GROUP BY gives one entry per backup path already used by saved tasks. Form load then
        ' selects the first one.
        Dim sql As String = "SELECT Bk_Backup_Path FROM Tasks GROUP BY Bk_Backup_Path"
        Dim t As DataTable = fillTable(sql, mdb_SettingCnn)
        For i As Integer = 0 To t.Rows.Count - 1
            txtBackup_Path.Items.Add(t.Rows(i)("Bk_Backup_Path").ToString.Trim)
        Next
    End Sub

    Private Sub botUseDefPassword1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botUseDefPassword1.Click
        ' Fills the password box with the shared Def_Password value. The second button does the
        ' same for the zip password.
        txtDBPassword.Text = Def_Password
    End Sub

    Private Sub botUseDefPassword2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botUseDefPassword2.Click
        txtZipPassword.Text = Def_Password
    End Sub

End Class
