''' <summary>The rules that the runs rest on: the schedule, the filter placeholders, the stored passwords, the socket messages.</summary>
Public Class RulesTests
    ''' <summary>
    ''' Runs NeedBackup for a source in C:\data, with a backup folder that does not exist, so no
    ''' earlier archive is found and only the date rules decide. dy is the day offset checked, and
    ''' trigger picks daily (1), weekly (2) or monthly (3). The file and delete arguments receive
    ''' the archive base name and the cutoff name.
    ''' </summary>
    Private Shared Function Due(ByVal dy As Integer, ByVal trigger As Integer, ByVal day As Integer, ByVal startHour As Integer, ByRef file As String, Optional ByRef delete As String = "", Optional ByVal keep As Integer = 0, Optional ByVal force As Boolean = False) As Boolean
        init()
        Return NeedBackup(dy, 2, "C:\data\data.txt", "", trigger, day, keep, startHour, "/tmp/none\bk", file, delete, force)
    End Function

    ''' <summary>
    ''' The expected base name has no extension: the folder, the source file name, "~Backup-" and
    ''' the date as yyyy-MM-dd.
    ''' </summary>
    Private Shared Function Dated(ByVal d As Date) As String
        Return "/tmp/none\bk\data.txt~Backup-" & Format(d, "yyyy-MM-dd")
    End Function

    <Fact>
    Public Sub NeedBackup_DailySkipsFridayOrFridayAndSaturdayByTheDayCode()
        Dim file As String = ""
        ' Weekday counts from Sunday as 1, so 6 is Friday and 7 is Saturday. If yesterday was a
        ' Friday, day codes 1 and 2 both make it not due; if it was a Saturday, only code 2 does.
        Dim yesterday As Integer = Weekday(Now.AddDays(-1))
        Assert.True(Due(-1, 1, 0, 0, file))
        Assert.Equal(Dated(Today.AddDays(-1)), file)
        Assert.Equal(yesterday <> 6, Due(-1, 1, 1, 0, file))
        Assert.Equal(yesterday <> 6 And yesterday <> 7, Due(-1, 1, 2, 0, file))
    End Sub

    <Fact>
    Public Sub NeedBackup_WeeklyAndMonthlyTakeTheLastMatchingDay()
        Dim file As String = ""
        ' The weekly day is zero-based, so Weekday(Today) - 1 names today's weekday, and checking
        ' from yesterday the last such day is seven days back. Monthly also takes a zero-based day
        ' of the month: if three days ago was the 12th, day 11 points there.
        Assert.True(Due(-1, 2, Weekday(Today) - 1, 0, file))
        Assert.Equal(Dated(Today.AddDays(-7)), file)
        Assert.True(Due(-1, 3, Today.AddDays(-3).Day - 1, 0, file))
        Assert.Equal(Dated(Today.AddDays(-3)), file)
    End Sub

    <Fact>
    Public Sub NeedBackup_TodayWaitsForTheStartHourUnlessForced()
        Dim file As String = ""
        ' A start hour of 24 is never reached, so today is not due and file stays empty. Passing
        ' force skips the hour check.
        Assert.False(Due(0, 1, 0, 24, file))
        Assert.Equal("", file)
        Assert.True(Due(0, 1, 0, 24, file, force:=True))
        Assert.True(Due(0, 1, 0, 0, file))
        Assert.Equal(Dated(Today), file)
    End Sub

    <Fact>
    Public Sub NeedBackup_AnExistingArchiveIsNotMadeAgainAndTheCutoffFollowsTheKeepMethod()
        Dim root As String = NewSettings()
        Dim file As String = "", delete As String = ""
        ' With trigger 2 and a keep value of 4, the cutoff is the archive dated 42 days before
        ' today.
        Assert.True(NeedBackup(0, 2, "data.txt", "", 2, 0, 4, 0, root & "\bk", file, delete))
        Assert.Equal(root & "\bk\data.txt~Backup-" & Format(Today.AddDays(-42), "yyyy-MM-dd"), delete)
        MkDir(root & "\bk")
        ' An empty file with the .zip extension counts as an existing archive, so the same call
        ' then answers False.
        IO.File.WriteAllText(file & ".zip", "")
        Assert.False(NeedBackup(0, 2, "data.txt", "", 2, 0, 4, 0, root & "\bk", file, delete))
    End Sub

    <Fact>
    Public Sub FixWhere_ReplacesThePlaceholdersWithSqlServerDatesAndDropsWhere()
        ' Placeholders match regardless of case, and the leading WHERE is dropped. Each
        ' placeholder becomes a CONVERT with style 102: StartYear gives January 1 and EndYear
        ' December 31 of this year, StartPrevYear gives January 1 of last year, and Now gives
        ' today's date (its time part is not checked).
        Dim w As String = FixWhere("WHERE a>=%startyear% and b<=%EndYear% and c>=%StartPrevYear% and d<%Now%")
        Dim y As Integer = Today.Year
        Assert.StartsWith("a>= CONVERT(DATETIME, '" & y & "-01-01 00:00:00', 102)", w)
        Assert.Contains("b<= CONVERT(DATETIME, '" & y & "-12-31 00:00:00', 102)", w)
        Assert.Contains("c>= CONVERT(DATETIME, '" & (y - 1) & "-01-01 00:00:00', 102)", w)
        Assert.Contains("d< CONVERT(DATETIME, '" & Format(Today, "yyyy-MM-dd"), w)
    End Sub

    <Fact>
    Public Sub DataArrival_HandsOnEveryWholeMessageOfOneReceive()
        ' Port 0 lets the system pick a free port, which the client then reads from the listener's
        ' endpoint.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Using client As New Net.Sockets.TcpClient("127.0.0.1", CType(listener.LocalEndpoint, Net.IPEndPoint).Port)
            ConnectionRequest(lisSock, listener.AcceptSocket())
            listener.Stop()
            ' The accepted connection is taken to be the newest entry in nWinsock.
            Dim sock As Winsock = nWinsock(nWinsock.Count - 1)
            ' Two whole messages, each ended by EOM, are followed by a tail with no EOM.
            Dim sent() As Byte = Text.Encoding.UTF8.GetBytes("one" & EOM & "two" & EOM & "thr")
            client.GetStream().Write(sent, 0, sent.Length)
            Dim waited As Integer = 0
            Do Until sock.Data.EndsWith("thr") Or waited > 5000
                Threading.Thread.Sleep(50) : waited += 50
            Loop
            ' The extra wait lets any handling of that receive finish before Data is checked; only
            ' the unended tail should remain.
            Threading.Thread.Sleep(200)
            Assert.Equal("thr", sock.Data)
        End Using
    End Sub

    <Fact>
    Public Sub Encrypt_StoresAMarkedCipherThatDecryptReads()
        Dim stored As String = Encrypt("pässword 1")
        Assert.StartsWith("#/#", stored)
        Assert.NotEqual("#/#pässword 1", stored)
        Assert.Equal("pässword 1", Decrypt(stored))
        ' Encrypting an already marked value returns it unchanged, a blank value becomes empty,
        ' and Decrypt returns an unmarked value trimmed.
        Assert.Equal(stored, Encrypt(stored))
        Assert.Equal("", Encrypt("  "))
        Assert.Equal("plain", Decrypt(" plain "))
    End Sub
End Class
