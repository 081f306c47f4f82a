' Main window of a backup scheduler whose tasks live in a Tasks table in a local settings
' database. Tasks are of three types: SQL Server database, file or table. Load decides between
' "Service" mode (command line /S) and "Setting" mode. Service mode hides the form and runs
' StartCopy on a timer. Setting mode asks for the application password, lists tasks in the grid
' and shows the selected task in a browser pane built from an HTML template. TestConn reads the
' SQL Server fields from the form into shared globals, and most add, edit and close paths go
' through it.
Imports System.Data.OleDb
Imports System.Math
Imports System.Data.SqlClient
Imports Ionic.Zip
Imports System.Threading

Public Class frmMain
    ''' <summary>
    ''' Set before a deliberate close or exit so that FormClosing skips its connection check and
    ''' does not prompt again.
    ''' </summary>
    Private flgForceExit As Boolean = False
    ''' <summary>
    ''' Set in service mode; the Paint handler then hides the form every time it paints.
    ''' </summary>
    Private flgHide_Form As Boolean = False
    ''' <summary>
    ''' Counts Timer1 ticks between scheduled StartCopy runs.
    ''' </summary>
    Private timr As Long
    ''' <summary>
    ''' HTML template with placeholders {0} to {11}, read from resources in Setting mode only and
    ''' filled by Fill_Task_Details.
    ''' </summary>
    Private htmlProp As String = ""
    ''' <summary>
    ''' Stays 0 until Load finishes, so row-enter events raised while the grid is first bound do not
    ''' load task details.
    ''' </summary>
    Private flgRun As Int32 = 0

    Public Sub New()
        InitializeComponent()
        Application.EnableVisualStyles()
    End Sub

    ''' <summary>
    ''' Before closing in Setting mode, if any active SQL Server task (type 1) exists, the
    ''' connection is tested. On success the flag is set and the application exits. On failure the
    ''' user confirms a forced exit, and answering No cancels the close. With no such tasks, the
    ''' close goes ahead.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        If flgForceExit Then
            Exit Sub
        End If
        If Flag_RunType = "Setting" Then
            Dim S As String = "SELECT count(*) FROM Tasks Where BK_Type=1 and Bk_Active=1"
            Dim dt As DataTable = FillTable(S, mdb_SettingCnn)
            If dt.Rows(0)(0) > 0 Then
                Dim msg As String = ""
                If TestConn(msg) = True Then
                    flgForceExit = True
                    ' Application.Exit raises FormClosing again; the flag set just above makes
                    ' that second pass return at once.
                    Application.Exit()
                Else
                    If MsgBox(msg & vbCrLf & vbCrLf & "Do you want to exit forced?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
                        e.Cancel = True
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        ' The panel appears only when the uppercased machine name contains the fixed text.
        Panel_Torroto.Visible = (InStr(Environ("ComputerName").ToUpper, "TORROTO") <> 0)
        MezanPassword = Decrypt("#/#cT54Uj4I3LwsCWfiz/mZRVT+icd60CWqbELPZHXTUdM=")
        Me.Text = Application.ProductName & " " & Application.ProductVersion.Split(".")(0) & "." & Application.ProductVersion.Split(".")(1) & "." & Application.ProductVersion.Split(".")(2)

        ' Spaces are removed and case folded, so "/s" or " / S " both count as the service switch;
        ' anything else, including no arguments, runs in Setting mode.
        Dim S As String = Command.ToUpper.Trim.Replace(" ", "")

        If S = "/S" Then
            Flag_RunType = "Service"
        Else
            Flag_RunType = "Setting"
        End If
        ' init and Fix_Setting_DB run before any GetSysValue call, because every later setting
        ' read depends on the settings database.
        init()
        Fix_Setting_DB()
        ' Returns True only when no password existed and one was just created, in which case the
        ' login prompt below is skipped.
        Dim app_pass As Boolean = Chek_App_Password()
        labConnect.Visible = False
        labConnect.Text = ""
        Me.Show()
        Application.DoEvents()

        Work_Path = GetSysValue("Work_Path").ToString.Trim
        If Work_Path = "" Then
            Work_Path = FixPath(MDB_Path)
            SetSysValue("Work_Path", Work_Path)
        End If
        ' Under On Error Resume Next, an error from creating a folder that already exists is
        ' ignored.
        MkDir(Work_Path)
        App_Compress_Method = Val(GetSysValue("APP_Compress_Method"))

        If Flag_RunType = "Setting" And app_pass = False Then
            Dim i As Int32
            Dim R As Int32
            ' Up to five attempts. A result of 1 is success, -1 (the user backed out) closes at
            ' once, and five failures leave R at 0 and also close.
            For i = 1 To 5
                R = ChekLogin()
                If R = 1 Then Exit For
                If R = -1 Then
                    flgForceExit = True
                    Me.Close()
                    Exit Sub
                End If
            Next
            If R = 0 Then
                flgForceExit = True
                Me.Close()
                Exit Sub
            End If
        End If

        p_Server = GetSysValue("SQL_Server").ToString.Trim
        p_Login = GetSysValue("SQL_Login").ToString.Trim
        p_Password = GetSysValue("SQL_Password").ToString.Trim
        Dim Ts As String = GetSysValue("SQL_ConnType").ToString.Trim
        ' When no connection type is stored, it defaults to 1; the value is used directly as the
        ' combo box index.
        If Ts = "" Then
            p_Type = 1
        Else
            p_Type = Val(Ts)
        End If
        ' The text boxes must be filled before TestConn, because TestConn reads p_Server, p_Login,
        ' p_Password and p_Type back from these controls.
        Me.txtServer.Text = p_Server
        Me.txtLogin.Text = p_Login
        Me.txtPassword.Text = p_Password
        Me.cmbAuthurnt.SelectedIndex = p_Type
        Dim Msg As String = ""
        ' The result is ignored here; the call colours labConnect and, in service mode, writes a
        ' startup or login entry to the event log.
        TestConn(Msg)
        If Flag_RunType = "Service" Then
            Timer1.Enabled = True
            ' Interval is 60 000 ms, so each tick is one minute. The form is moved off screen and
            ' hidden, and one copy pass runs right away.
            Timer1.Interval = 60000
            Me.Left = -600
            Me.Top = -600
            flgHide_Form = True
            StartCopy(0)
        Else
            Using reader As System.IO.TextReader = New System.IO.StringReader(My.Resources.Prop)
                htmlProp = reader.ReadToEnd()
            End Using
            Timer1.Enabled = False
            FillGrid()
        End If
        labConnect.Visible = True
        flgRun = 1
    End Sub
    ''' <summary>
    ''' Binds the task list to the grid, then replaces the 'M' and 'T' placeholder columns with
    ''' display text looked up from the method (column 6) and start time (column 7) codes. Rows
    ''' whose Bk_Active is not 1 are greyed.
    ''' </summary>
    Sub FillGrid()
        On Error Resume Next

        Dim S As String = "SELECT Bk_id,Bk_Active,BK_Type,'' as St,Bk_Desc as [Descreption],Bk_Database as [Database],Bk_Backup_Method,Bk_Start_Time,'M' As Method ,'T' As [Time],Bk_LastRun as [Last Run Time],Bk_ConterOK,Bk_ConterError FROM Tasks ORDER BY Bk_id"
        Dim dt As DataTable = FillTable(S, mdb_SettingCnn)
        DataGridView1.DataSource = dt
        Call ResizeGrid()
        For i As Int32 = 0 To DataGridView1.RowCount - 1
            ' Column order follows the SELECT: 0 Bk_id, 1 Bk_Active, 2 BK_Type, 3 icon
            ' placeholder, 6 method code, 7 time code, 8 and 9 the text filled here.
            Dim id As Int32 = DataGridView1(0, i).Value 'Where->Bk_id
            If id > 0 Then
                Dim Method As Int32 = DataGridView1(6, i).Value
                DataGridView1(8, i).Value = MethodsArray(Method, 1)
                Dim t As Int32 = DataGridView1(7, i).Value
                DataGridView1(9, i).Value = TimeArray(t)
                Dim b As Boolean = DataGridView1(1, i).Value = 1
                Call setActRow(i, b)
                DataGridView1.Rows(i).Height = 20
            End If
        Next
        ' With an empty table this line fails and the error is ignored under On Error Resume Next.
        DataGridView1.Rows(0).Selected = True
        DataGridView1.Columns(3).HeaderText = ""
        dt.Dispose()

    End Sub

    Private Sub DataGridView1_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDoubleClick
        Dim r As Int32 = e.RowIndex
        If r >= 0 Then
            If IsDBNull(DataGridView1(0, r).Value) = False Then
                Dim id As Object = DataGridView1(0, r).Value
                Edit(id)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the task dialog for the task in p_CurTask (callers adding a task pass 0). It returns
    ''' True only when the dialog closes with DialogResult.Ignore, and callers refresh the grid only
    ''' then.
    ''' </summary>
    Function Show_Prop(ByVal id As Long) As Boolean
        p_CurTask = id
        Dim frm As New frm_Backup_Task
        frm.ShowDialog()
        Dim R As Boolean = (frm.DialogResult = Windows.Forms.DialogResult.Ignore)
        frm.Dispose()
        Return R

    End Function

    ''' <summary>
    ''' Active rows are drawn in black and inactive ones in gray across every column.
    ''' </summary>
    Sub setActRow(ByVal r As Int32, Optional ByVal State As Boolean = True)
        For i As Int32 = 0 To DataGridView1.Columns.Count - 1
            If State = True Then
                DataGridView1(i, r).Style.ForeColor = Color.Black
            Else
                DataGridView1(i, r).Style.ForeColor = Color.Gray
            End If
        Next
    End Sub
    ''' <summary>
    ''' Draws the status icon in column 3 after painting everything except its content. Bk_Type
    ''' selects the icon set (1 sql, 2 folder, 3 table). A Bk_Active of 1 picks the first image of
    ''' the set, any other value the second. Handled stops the default drawing of the empty text.
    ''' </summary>
    Private Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridView1.CellPainting
        On Error Resume Next
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        If e.ColumnIndex = 3 Then
            Dim Act As Object = DataGridView1(1, e.RowIndex).Value 'Bk_Active
            Dim ss As Object = DataGridView1(2, e.RowIndex).Value ' Bk_Type
            e.Paint(e.CellBounds, Windows.Forms.DataGridViewPaintParts.All And Not Windows.Forms.DataGridViewPaintParts.ContentForeground)
            Dim bimg As Image = Nothing
            Dim bimg1 As Image = Nothing

            If Not (IsDBNull(ss)) Then

                If ss = 1 Then
                    bimg = My.Resources.sql_1
                    bimg1 = My.Resources.sql_2
                ElseIf ss = 2 Then
                    bimg = My.Resources.Folder_1
                    bimg1 = My.Resources.Folder_2
                ElseIf ss = 3 Then
                    bimg = My.Resources.table_1
                    bimg1 = My.Resources.table_2


                End If
            End If
            If Act = 1 Then
                e.Graphics.DrawImage(bimg, e.CellBounds)
            Else
                e.Graphics.DrawImage(bimg1, e.CellBounds)
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

    Private Sub butRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butRemove.Click
        Remove_Task()
    End Sub

    Private Sub DataGridView1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.Resize
        Call ResizeGrid()
    End Sub
    ''' <summary>
    ''' Hides the id, flag and code columns and sizes the visible ones as shares of the grid width.
    ''' For example, width 1000 gives 230, 220, 320, 50 and 170 pixels, plus a fixed 20 for the icon
    ''' column.
    ''' </summary>
    Public Sub ResizeGrid()
        On Error Resume Next
        Dim w As Int64 = DataGridView1.Width
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToResizeRows = False

        DataGridView1.Columns(0).Visible = False
        DataGridView1.Columns(1).Visible = False
        DataGridView1.Columns(2).Visible = False
        DataGridView1.Columns(3).Width = 20
        DataGridView1.Columns(4).Width = w * 0.23
        DataGridView1.Columns(5).Width = w * 0.22
        DataGridView1.Columns(6).Visible = False
        DataGridView1.Columns(7).Visible = False
        DataGridView1.Columns(8).Width = w * 0.32
        DataGridView1.Columns(9).Width = w * 0.05
        DataGridView1.Columns(10).Width = w * 0.17
        DataGridView1.Columns(11).Width = w * 0.05
        DataGridView1.Columns(12).Width = w * 0.05
        DataGridView1.Columns(11).Visible = False
        DataGridView1.Columns(12).Visible = False

    End Sub

    Private Sub butEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butEdit.Click
        Edit_Task()
    End Sub

    ''' <summary>
    ''' Every edit, whatever the task type, first needs a working SQL Server connection. Task_Type
    ''' is loaded from the stored row before the dialog opens, and the grid is reloaded and its
    ''' first row selected only if the dialog saved.
    ''' </summary>
    Sub Edit(ByVal id As Int32)
        On Error Resume Next
        Dim msg As String = ""
        If TestConn(msg) = True Then
            p_CurTask = id
            Dim dtx As DataTable = FillTable("Select BK_Type from Tasks where BK_id=" & id, mdb_SettingCnn)
            Task_Type = dtx.Rows(0)(0)
            If (Show_Prop(p_CurTask) = True) Then
                FillGrid()
                DataGridView1.ClearSelection()
                DataGridView1.Rows(0).Selected = True
            End If
        Else
            MsgBox(msg, MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If flgHide_Form Then Me.Hide()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' With one-minute ticks, timr reaches 16 on the sixteenth tick, so StartCopy(0) runs about
        ' every 16 minutes after the first run made in Load.
        timr = timr + 1
        If timr > 15 Then
            StartCopy(0)
            timr = 0
        End If
    End Sub

    Private Sub butTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butTest.Click
        Dim msg As String = ""
        If TestConn(msg) = True Then
            MsgBox("Connection Successful", MsgBoxStyle.Information)
        Else
            MsgBox(msg, MsgBoxStyle.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Copies the form fields into the shared p_ variables and reopens SQL_Server_Cnn with a 15
    ''' argument to Get_SQL_Server_Connection. Settings are saved, with the password encrypted, only
    ''' when Open succeeds and the server name is not blank. labConnect shows the outcome, and ms
    ''' receives the error text when the test fails.
    ''' </summary>
    Public Function TestConn(Optional ByRef ms As String = "") As Boolean
        Dim R As Boolean = False
        On Error Resume Next
        p_Type = cmbAuthurnt.SelectedIndex
        p_Server = txtServer.Text.Trim
        p_Login = txtLogin.Text.Trim
        p_Password = txtPassword.Text.Trim
        modMain.SQL_Server_Cnn.Close()
        modMain.SQL_Server_Cnn.ConnectionString = Get_SQL_Server_Connection(15)
        ' Err is cleared just before Open, so Err.Number reflects only the Open call, not the
        ' earlier Close.
        Err.Clear()
        modMain.SQL_Server_Cnn.Open()
        R = (Err.Number = 0)
        ' If Open succeeds with a blank server name, R stays True while the failure branch below
        ' runs.
        If R = True And p_Server <> "" Then
            modMain.SQL_Server_Cnn.ConnectionString = Get_SQL_Server_Connection(15)
            SetSysValue("SQL_Server", p_Server)
            SetSysValue("SQL_Login", p_Login)
            SetSysValue("SQL_Password", Encrypt(p_Password))
            SetSysValue("SQL_ConnType", p_Type)
            If Flag_RunType = "Service" Then
                WriteIn_to_Event_Log("Startup Ok", EventLogEntryType.Information, 0)
            End If
            labConnect.BackColor = Color.LightGreen
            labConnect.ForeColor = Color.Black
            labConnect.Text = " Connection Successful "
        Else
            ms = Err.Description
            If Flag_RunType = "Service" Then
                WriteIn_to_Event_Log("Login Error", EventLogEntryType.Error, 0)
            End If
            labConnect.BackColor = Color.Red
            labConnect.ForeColor = Color.White
            labConnect.Text = " Connection Failure "
        End If
        Return R
    End Function

    ''' <summary>
    ''' Disables the form while Login runs. It returns -1 when Login gives Chr(8), 1 when the text
    ''' equals the stored App_password value, and 0 otherwise.
    ''' </summary>
    Public Function ChekLogin() As Int32
        On Error Resume Next
        ChekLogin = 0
        Dim appPassword As String = GetSysValue("App_password").ToString.Trim
        Me.Enabled = False
        Dim x As String = Login()
        If x = (Chr(8)) Then
            ChekLogin = -1
        ElseIf x = appPassword Then
            ChekLogin = 1
        End If
        Me.Enabled = True
    End Function
    ''' <summary>
    ''' Prompts for a new password only when none is stored. If ChangePassword returns Chr(8), the
    ''' form is disposed and End stops the whole process.
    ''' </summary>
    Public Function Chek_App_Password() As Boolean
        Chek_App_Password = False
        If GetSysValue("App_password").ToString.Trim = "" Then
            Dim x As String = ChangePassword()
            If x <> (Chr(8)) Then
                Call SetSysValue("App_password", Encrypt(x))
                Chek_App_Password = True
            Else
                Dispose()
                End
            End If
        End If
    End Function

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ChangePasswordToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePasswordToolStripMenuItem.Click
        ' Changing the password requires the current one first; a Chr(8) result from
        ' ChangePassword leaves the stored value unchanged.
        If ChekLogin() = 1 Then
            Dim x As String = ChangePassword()
            If x <> (Chr(8)) Then
                SetSysValue("App_password", Encrypt(x))
            End If
        End If
    End Sub
    Private Sub SettingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingToolStripMenuItem.Click
        Dim frm As New frmSetting
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub butAdd_Backup_Table_Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAdd_Backup_Table_Task.Click
        ' File and table tasks open the dialog without a connection test; only the SQL Server add
        ' below calls TestConn first.
        Task_Type = 3
        p_CurTask = 0
        If Show_Prop(p_CurTask) = True Then
            FillGrid()
        End If
    End Sub

    Private Sub butAdd_Backup_File_Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAdd_Backup_File_Task.Click
        Task_Type = 2
        p_CurTask = 0
        If Show_Prop(p_CurTask) = True Then
            FillGrid()
        End If
    End Sub

    Private Sub butAdd_Backup_SQLServer_Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAdd_Backup_SQLServer_Task.Click

        Dim msg As String = ""
        Task_Type = 1
        If TestConn(msg) = True Then
            p_CurTask = 0
            If Show_Prop(p_CurTask) = True Then
                FillGrid()
            End If
        Else
            MsgBox(msg, MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub DataGridView1_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowEnter
        On Error Resume Next
        Dim r As Int32 = e.RowIndex
        Dim id As Object = DataGridView1(0, r).Value 'Where->Bk_id
        ' Rows with a non-positive or empty id are skipped; a comparison error on an empty value
        ' is ignored.
        If id > 0 Then
            Call Fill_Task_Details(id)
        End If
    End Sub

    ''' <summary>
    ''' Reads the task row and fills the twelve template slots in order: type caption, description,
    ''' target label, target, trigger, days, method, time, path, last run, and the Mezan label and
    ''' value.
    ''' </summary>
    Sub Fill_Task_Details(ByVal idx As Int32)
        If flgRun <> 1 Then Exit Sub
        On Error Resume Next
        Dim Sql As String = _
        "SELECT * FROM Tasks Where Bk_id= " & idx
        Dim dt As DataTable = FillTable(Sql, mdb_SettingCnn)
        Dim BKType As Object = dt.Rows(0).Item("Bk_Type")
        Dim BKdesc As Object = dt.Rows(0).Item("Bk_Desc")
        Dim BKdb As Object = dt.Rows(0).Item("Bk_Database")
        Dim BKtg As Object = dt.Rows(0).Item("Bk_Backup_Trigger")
        Dim BKtgd As Object = dt.Rows(0).Item("Bk_Backup_Trigger_Day")
        Dim BKmtd As Object = dt.Rows(0).Item("Bk_Backup_Method")
        Dim BKPath As Object = dt.Rows(0).Item("Bk_Backup_Path")
        Dim BKLastRun As Object = dt.Rows(0).Item("Bk_LastRun")
        Dim bktb As Object = dt.Rows(0).Item("Bk_Table")
        Dim bk_Mezan_Factor As Object = dt.Rows(0).Item("BK_Mezan_Factor")
        Dim Bk_Start_Time As Object = dt.Rows(0).Item("Bk_Start_Time")
        Dim BKtp As String = "SQL Database Bacup"
        Dim Q As String = "Database:"
        If BKType = 2 Then
            Q = "Fiie:"
            BKtp = "File Bacup"
        End If
        If BKType = 3 Then
            Q = "Table:"
            ' For table tasks the target shows database and table together, e.g. "Sales" and
            ' "Orders" become "Sales-Orders".
            BKdb = BKdb & "-" & bktb
            BKtp = "Table Bacup"
        End If

        Dim BKtg1 As String = TriggerArray(BKtg)
        ' Removes the "Copy Everyday and" phrase from the method text so only the rest of the
        ' description is shown.
        Dim BKmtd1 As String = (MethodsArray(BKmtd, 1)).Replace("Copy Everyday and", "").Trim

        Dim Dys As String = ""
        ' Trigger 1 maps day codes 0 to 2 to daily variants, trigger 2 maps 0 to 6 to Sun to Sat,
        ' and trigger 3 shows the stored code plus one (0 shows "1").
        If BKtg = 1 Then
            If BKtgd = 0 Then Dys = "Every Day"
            If BKtgd = 1 Then Dys = "Except Friday"
            If BKtgd = 2 Then Dys = "Except Friday and Saturday"
        ElseIf BKtg = 2 Then
            If BKtgd = 0 Then Dys = "Sun"
            If BKtgd = 1 Then Dys = "Mon"
            If BKtgd = 2 Then Dys = "Tue"
            If BKtgd = 3 Then Dys = "Wed"
            If BKtgd = 4 Then Dys = "Thu"
            If BKtgd = 5 Then Dys = "Fri"
            If BKtgd = 6 Then Dys = "Sat"
        ElseIf BKtg = 3 Then
            Dys = BKtgd + 1
        End If

        Dim Tim As String = TimeArray(Bk_Start_Time)
        Dim LastRunVal As String = ""
        If IsDate(BKLastRun) = True Then LastRunVal = Format(BKLastRun, "yyyy/MM/dd HH:mm:ss")

        Dim MezanLabel As String = ""
        Dim MezanValue As String = ""
        ' The Mezan row appears only when the factor is 1; otherwise both slots stay empty
        ' strings.
        If bk_Mezan_Factor = 1 Then
            MezanLabel = "Mezan Factor"
            MezanValue = "Yes"
        End If

        Dim HtmlText As String = _
        String.Format(htmlProp, New Object() {BKtp, BKdesc, Q, BKdb, BKtg1, Dys, BKmtd1, Tim, BKPath, LastRunVal, MezanLabel, MezanValue})

        WebBrowser1.DocumentText = HtmlText

    End Sub
    ''' <summary>
    ''' If there is no current row, reading its Index fails under On Error Resume Next, so idx keeps
    ''' -1 and the method returns.
    ''' </summary>
    Sub Edit_Task()
        On Error Resume Next
        Err.Clear()
        Dim idx As Int32 = -1
        idx = DataGridView1.CurrentRow.Index
        If idx < 0 Then Exit Sub
        Dim id As Object = DataGridView1(0, idx).Value
        If id > 0 Then
            Edit(id)
        End If
    End Sub
    Private Sub mnuEdit_Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Task.Click
        Edit_Task()
    End Sub
    Sub Remove_Task()
        On Error Resume Next
        Err.Clear()
        Dim idx As Int32 = -1
        idx = DataGridView1.CurrentRow.Index
        If idx < 0 Then Exit Sub

        Dim id As Object = DataGridView1(0, idx).Value
        If id > 0 Then
            ' Asks for confirmation using the description in column 4, then deletes by Bk_id and
            ' reloads the grid.
            Dim desc As Object = DataGridView1(4, DataGridView1.CurrentRow.Index).Value
            Dim Q As Object = MsgBox("Are you sure to remove (" & desc & ") task?", MsgBoxStyle.YesNo)
            If Q = MsgBoxResult.Yes Then
                ExecuteNonQuery("DELETE FROM Tasks WHERE Bk_id=" & id, mdb_SettingCnn)
                Call FillGrid()
            End If
        End If
    End Sub
    Private Sub mnuRemove_Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemove_Task.Click
        Remove_Task()
    End Sub

    Private Sub mnuRun_Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRun_Task.Click
        On Error Resume Next
        Err.Clear()
        Dim idx As Int32 = -1
        idx = DataGridView1.CurrentRow.Index
        If idx < 0 Then Exit Sub

        Dim id As Object = DataGridView1(0, idx).Value
        If id > 0 Then
            ' Runs a copy for only the selected task id, unlike the timer, which passes 0.
            StartCopy(id)
        End If


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Calls Create_MDB with fixed table names and the D:\ folder.
        Create_MDB("MT004_SG", "DORDANOR_Signature", "D:\", "", "")
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        ' Calls Restore_MDB_Table with a fixed file path and table names.
        Restore_MDB_Table("d:\t.mdb", "MT004_SG", "DORDANOR_Signature", True)
    End Sub

    ''' <summary>
    ''' Writes each row's SG_Image1 bytes to a file in the folder, named after the trimmed SG_AcNum
    ''' plus "tmp.jpg".
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        On Error Resume Next

        Dim c1 As New OleDbConnection
        Dim dbfile As String = "d:\t.mdb"
        Dim fp As Object = FixPath("D:\gh")
        MkDir(fp)
        c1.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & dbfile
        Dim Sql As String = "SELECT * FROM DORDANOR_Signature"
        Dim dt As DataTable = FillTable(Sql, c1)
        For i As Int32 = 0 To dt.Rows.Count - 1
            Dim sg_Acc_no As String = dt.Rows(i)("SG_AcNum").ToString.Trim

            Dim sg_file_last As Object
            sg_file_last = fp & sg_Acc_no & "tmp.jpg"

            ' WriteAllBytes below appends (True), so any existing file is deleted first. When no
            ' file exists, the Kill error is ignored.
            Kill(sg_file_last)
            Application.DoEvents()
            My.Computer.FileSystem.WriteAllBytes(sg_file_last, dt.Rows(i)("SG_Image1"), True)
        Next
    End Sub

    Private Sub MenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub
End Class
