Imports Ionic.Zip

''' <summary>The archive of every backup: CompressFile under each compression setting.</summary>
Public Class CompressTests
    ''' <summary>
    ''' Each row pairs an App_Compress_Method value with a password and the extension that
    ''' CompressFile is expected to produce. Methods 0 and 3 both give .7z, method 1 keeps the
    ''' source extension and adds .gz, and method 2 gives .zip. The gz rows have no password.
    ''' </summary>
    <Theory>
    <InlineData(0, "", ".7z")>
    <InlineData(0, "pw1", ".7z")>
    <InlineData(1, "", ".txt.gz")>
    <InlineData(2, "", ".zip")>
    <InlineData(2, "pw2", ".zip")>
    <InlineData(3, "", ".7z")>
    <InlineData(3, "pw3", ".7z")>
    Public Sub CompressFile_WritesAnArchiveThatHoldsTheSource(ByVal method As Integer, ByVal pw As String, ByVal ext As String)
        Dim dir As String = NewSettings() & "\"
        Dim source As String = dir & "data.txt"
        ' Two thousand repeated characters after a line break give the compressor something to
        ' shrink, and the final comparison checks that the line ending survives the round trip.
        File.WriteAllText(source, "line one" & vbCrLf & StrDup(2000, "x"))
        App_Compress_Method = method

        MkDir(dir & "out")
        ' The target path still carries the .txt name. Method 2 is expected to return
        ' out\data.zip, while method 1 returns out\data.txt.gz.
        Dim archive As String = CompressFile(source, dir & "out\data.txt", pw)

        Assert.Equal(dir & "out\data" & ext, archive)
        Dim back As String = dir & "back\"
        MkDir(back)
        If ext = ".7z" Then
            Using fs As New FileStream(archive, FileMode.Open)
                If pw <> "" Then Assert.ThrowsAny(Of Exception)(Sub() Call New SevenZip.SevenZipExtractor(fs, "wrong").ExtractArchive(back))
                ' The failed wrong-password attempt has already read from the stream, so the
                ' stream is rewound before the real extraction.
                fs.Position = 0
                Call New SevenZip.SevenZipExtractor(fs, pw).ExtractArchive(back)
            End Using
        ElseIf ext = ".zip" Then
            Using zip As ZipFile = ZipFile.Read(archive)
                If pw <> "" Then Assert.ThrowsAny(Of Exception)(Sub() zip("data.txt").ExtractWithPassword(New MemoryStream(), "wrong"))
                zip("data.txt").ExtractWithPassword(back.Replace("\", "/"), pw)
            End Using
        Else
            GZ_DecompressFile(archive, back & "data.txt")
        End If
        Assert.Equal(File.ReadAllText(source), File.ReadAllText(back & "data.txt"))
    End Sub

    <Fact>
    Public Sub BackupFile_A7zFailureIsAnErrorUnlessAutoFallsBackToZip()
        Dim dir As String = NewSettings() & "\"
        File.WriteAllText(dir & "data.txt", "the data")
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        ' the 7z program is not found, as when the 7-Zip library is missing
        Environment.SetEnvironmentVariable("PATH", "")
        Try
            App_Compress_Method = 3
            ' With the program not found, method 3 returns an "ERR|" result that names the .7z
            ' target. Method 0 instead falls back to a zip and returns "OK_|" with the .zip path.
            Assert.StartsWith("ERR|" & dir & "out\data.7z|Zip Error", Backup_General_File(dir & "data.txt", dir & "out", "data"))
            App_Compress_Method = 0
            Assert.Equal("OK_|" & dir & "out\data.zip", Backup_General_File(dir & "data.txt", dir & "out", "data"))
        Finally
            ' PATH is put back even when an assertion fails, so later tests in the run can still
            ' find the program.
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub
End Class
