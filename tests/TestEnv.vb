<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A settings folder of the test's own, and a user's answers to the program's dialogs.
''' </summary>
Friend Module TestEnv
    ''' <summary>Starts the settings database in a new folder as the program's start does (init, Fix_Setting_DB).</summary>
    Function NewSettings() As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "welnolin-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("public", root)
        mdb_SettingCnn.Close()
        init()
        Fix_Setting_DB()
        App_Compress_Method = 0
        Return root
    End Function

    Function Query(ByVal sql As String) As DataTable
        Return FillTable(sql, mdb_SettingCnn)
    End Function

    ''' <summary>
    ''' Answers the dialogs that the program opens next, one step each, in order, as a user would
    ''' (a message box is closed by its step). The timer it returns stops a step that no dialog came for.
    ''' </summary>
    Function Answer(ByVal ParamArray steps() As Action(Of Form)) As Timer
        Dim queue As New Queue(Of Action(Of Form))(steps)
        Dim t As New Timer With {.Interval = 150}
        Dim seen As Form = Nothing
        AddHandler t.Tick, Sub()
                               Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
                               If top Is Nothing OrElse top Is seen Then Exit Sub
                               seen = top
                               ' A step may open the next dialog, so it runs after this tick.
                               If queue.Count > 0 Then
                                   Dim [step] As Action(Of Form) = queue.Dequeue()
                                   top.BeginInvoke(Sub() [step](top))
                               End If
                               If queue.Count = 0 Then t.Stop()
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>A password dialog's answer: OK with the password and its confirmation, or Cancel for Nothing.</summary>
    Function Password(ByVal pw As String, Optional ByVal confirm As String = "") As Action(Of Form)
        Return Sub(f)
                   Dim p As frmPassword = f
                   If pw Is Nothing Then p.butCancel.PerformClick() : Exit Sub
                   p.txtPassword.Text = pw
                   p.txtConfirmPassword.Text = confirm
                   p.butOK.PerformClick()
               End Sub
    End Function

    ''' <summary>The entries written to the event log so far (MONO_EVENTLOG_TYPE=local:folder).</summary>
    Function EventLogFiles() As String()
        Dim folder As String = Environment.GetEnvironmentVariable("MONO_EVENTLOG_TYPE").Substring(6)
        If Not Directory.Exists(folder) Then Return {}
        Return Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
    End Function

    Function CloseIt() As Action(Of Form)
        Return Sub(f) f.Close()
    End Function
End Module

Friend Module MainWindow
    ''' <summary>
    ''' Shows the main window in setup mode as the program starts it, answering the login prompt.
    ''' The SQL Server field points at a closed local port, so the start's connection test fails at once.
    ''' </summary>
    Function StartMain(Optional ByVal pw As String = "abc") As frmMain
        SetSysValue("App_password", Encrypt(pw))
        If GetSysValue("SQL_Server") = "" Then SetSysValue("SQL_Server", "127.0.0.1,1")
        Answer(Password(pw))
        Dim f As frmMain = My.Forms.frmMain
        f.Show()
        Return f
    End Function

    ''' <summary>A file to back up and the folder for its archives.</summary>
    Function NewFile(ByVal root As String, ByRef backupPath As String) As String
        backupPath = root & "\bk"
        File.WriteAllText(root & "/data.txt", "the data")
        Return root & "\data.txt"
    End Function
End Module
