Imports System.IO
Imports SevenZip
Imports Ionic.Zip

Module modCompress
    Public ZipDLL As String = ".\Ionic.Zip.dll"
    Public SevenZipDLL As String = ".\7z.dll"
    Public SevenLibZipDLL As String = ".\SevenZipSharp.dll"

    ''' <summary>
    ''' Picks the format from App_Compress_Method (0 = 7-Zip with Zip and GZip fallbacks, 1 = GZip,
    ''' 2 = Zip, any other value = 7-Zip) and returns the intended path. Errors are swallowed, so
    ''' the file may not exist.
    ''' </summary>
    Public Function CompressFile(ByVal sourceFile As String, ByVal destFile As String, Optional ByVal Password As String = "") As String
        On Error Resume Next
        Dim strResult As String = ""
        Dim Ext As String = modFileFunctions.GetFileExtention(sourceFile)

        ' The source's extension length is cut from destFile, so destFile should end in that
        ' extension: source "db.bak" with destFile "E:\Bk\db.bak" gives "E:\Bk\db.7z",
        ' "E:\Bk\db.zip" or "E:\Bk\db.bak.gz".
        destFile = destFile.Substring(0, destFile.Length - (Ext.Length))
        If App_Compress_Method = 0 Then
            strResult = destFile & ".7z"
            Seven_Zip(sourceFile, strResult, Password)
            ' A missing or zero-length 7z file counts as failure, which also covers GetFileSize
            ' returning 0 for an unreadable file.
            If Dir(strResult) = "" Or modFileFunctions.GetFileSize(strResult) = 0 Then
                ' The Zip archive stands in for the failed 7-Zip one, so that failure is no error.
                Err.Clear()
                strResult = destFile & ".zip"
                Zip_CompressFile(sourceFile, strResult, Password)
            End If
            ' This is the last fallback, after neither 7-Zip nor Zip left a non-empty file. GZip
            ' takes no password, so this archive is unencrypted.
            If Dir(strResult) = "" Or modFileFunctions.GetFileSize(strResult) = 0 Then
                strResult = destFile & Ext & ".gz"
                GZ_CompressFile(sourceFile, strResult)
            End If
        ElseIf App_Compress_Method = 1 Then
            strResult = destFile & Ext & ".gz"
            GZ_CompressFile(sourceFile, strResult)
        ElseIf App_Compress_Method = 2 Then
            strResult = destFile & ".zip"
            Zip_CompressFile(sourceFile, strResult, Password)
        Else
            'Default -  7Zip
            strResult = destFile & ".7z"
            Seven_Zip(sourceFile, strResult, Password)
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Streams the source through a GZipStream in chunks. The array bound 10000 gives a 10001-byte
    ''' buffer.
    ''' </summary>
    Public Sub GZ_CompressFile(ByVal sourceFile As String, ByVal destFile As String)
        Dim output As FileStream = New FileStream(destFile, FileMode.Create, FileAccess.Write, FileShare.Read)
        Dim input As FileStream = New FileStream(sourceFile, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim compressStream As System.IO.Compression.GZipStream = New System.IO.Compression.GZipStream(output, System.IO.Compression.CompressionMode.Compress)

        Dim bytesRead As Integer
        Dim bytes(10000) As Byte

        bytesRead = input.Read(bytes, 0, bytes.Length)
        While Not bytesRead = 0
            compressStream.Write(bytes, 0, bytesRead)
            bytesRead = input.Read(bytes, 0, bytes.Length)
        End While

        ' The GZip stream must close before the file so that its final block and trailer reach
        ' output.
        compressStream.Close()
        output.Close()
        input.Close()
    End Sub

    ''' <summary>
    ''' Reverses GZ_CompressFile, reading until Read returns 0 at the end of the gzip data.
    ''' </summary>
    Public Sub GZ_DecompressFile(ByVal sourceFile As String, ByVal destFile As String)
        Dim output As FileStream = New FileStream(destFile, FileMode.Create, FileAccess.Write, FileShare.Read)
        Dim input As FileStream = New FileStream(sourceFile, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim decompressStream As System.IO.Compression.GZipStream = New System.IO.Compression.GZipStream(input, System.IO.Compression.CompressionMode.Decompress)

        Dim bytesRead As Integer
        Dim bytes(10000) As Byte

        bytesRead = decompressStream.Read(bytes, 0, bytes.Length)
        While Not bytesRead = 0
            output.Write(bytes, 0, bytesRead)
            bytesRead = decompressStream.Read(bytes, 0, bytes.Length)
        End While


        decompressStream.Close()
        output.Close()
        input.Close()
    End Sub

    Public Sub Zip_CompressFile(ByVal sourceFile As String, ByVal destFile As String, Optional ByVal Password As String = "")
        On Error Resume Next
        Dim zip As New ZipFile
        ' UTF-8 entry names keep non-ASCII file names intact.
        zip.ProvisionalAlternateEncoding = System.Text.Encoding.GetEncoding("utf-8")
        If Password <> "" Then zip.Password = Password
        ' The empty directory path stores the file at the archive root, without its folders.
        zip.AddFile(sourceFile, "")
        zip.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression
        ' Errors are swallowed, so a failed save just leaves no archive, and CompressFile detects
        ' that.
        zip.Save(destFile)
    End Sub

    Public Sub Seven_UnZip(ByVal ZipFile As String, ByVal ExtractTo As String, Optional ByVal password As String = "")
        ' The native library path must be set before any extractor or compressor is created.
        SevenZipBase.SetLibraryPath(SevenZipDLL)
        Dim fs As New FileStream(ZipFile, FileMode.Open)
        Try
            Dim RunFolder As String = fs.Name.Substring(0, fs.Name.LastIndexOf("\"))
            ' The extractor reads from fs, so fs must stay open until extraction ends, which the
            ' Finally ensures.
            Dim e As SevenZipExtractor = New SevenZipExtractor(fs, password)
            e.ExtractArchive(ExtractTo)
        Finally
            fs.Close()
        End Try
    End Sub

    Public Sub Seven_Zip(ByVal Source As String, ByVal ZipFile As String, Optional ByVal Password As String = "")
        SevenZipBase.SetLibraryPath(SevenZipDLL)
        Dim CompressTo As New SevenZipCompressor()
        CompressTo.CompressionLevel = SevenZip.CompressionLevel.Ultra

        Dim inFile As New FileStream(Source, FileMode.Open)
        ' Takes the text after the last backslash, so "C:\Data\db.bak" gives "db.bak". Stream
        ' compression carries no file name, so this becomes the item name.
        Dim s As String = inFile.Name.Remove(0, inFile.Name.LastIndexOf("\") + 1)
        Dim outFile As New FileStream(ZipFile, FileMode.Create)
        Try
            CompressTo.DirectoryStructure = True
            ' With a password, the headers are encrypted too, so item names can't be listed
            ' without it.
            CompressTo.EncryptHeaders = True
            CompressTo.DefaultItemName = s

            CompressTo.CompressStream(inFile, outFile, Password)
        Finally
            inFile.Close()
            outFile.Close()
        End Try
    End Sub


End Module
