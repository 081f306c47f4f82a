' Stand-in for the SevenZipSharp library (NuGet does not serve it). Only the members that the program
' calls; the archives are written and read by the 7z program of Debian's p7zip-full package.
Imports System.Diagnostics

Namespace SevenZip

    Public Enum CompressionLevel
        None = 0
        Fast = 1
        Low = 3
        Normal = 5
        High = 7
        Ultra = 9
    End Enum

    Public MustInherit Class SevenZipBase
        Private Shared libraryPath As String = ""

        ''' <summary>The 7-Zip library's path; the 7z program finds its own, so it is only kept.</summary>
        Public Shared Sub SetLibraryPath(ByVal path As String)
            libraryPath = path
        End Sub

        ''' <summary>Runs 7z with the arguments in a work folder; raises with 7z's message when it fails.</summary>
        Protected Shared Sub Run7z(ByVal folder As String, ByVal ParamArray args() As String)
            Dim info As New ProcessStartInfo("7z") With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True,
                .WorkingDirectory = folder}
            info.Arguments = String.Join(" ", Array.ConvertAll(args, Function(a) """" & a.Replace("""", "\""") & """"))
            Using p As Process = Process.Start(info)
                Dim output As String = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
                p.WaitForExit()
                If p.ExitCode <> 0 Then Throw New IOException("7z: " & output.Trim())
            End Using
        End Sub

        Protected Shared Function NewWorkFolder() As String
            Dim folder As String = Path.Combine(Path.GetTempPath(), "sevenzip-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(folder)
            Return folder
        End Function
    End Class

    Public Class SevenZipCompressor
        Inherits SevenZipBase

        Public Property CompressionLevel As CompressionLevel = CompressionLevel.Normal
        Public Property DirectoryStructure As Boolean
        Public Property EncryptHeaders As Boolean
        Public Property DefaultItemName As String = "default"

        ''' <summary>Writes a .7z archive of inStream, as one item named DefaultItemName, to outStream.</summary>
        Public Sub CompressStream(ByVal inStream As Stream, ByVal outStream As Stream, ByVal password As String)
            Dim folder As String = NewWorkFolder()
            Try
                Dim itemName As String = Path.GetFileName(DefaultItemName.Replace("\"c, "/"c))
                Using item As FileStream = File.Create(Path.Combine(folder, itemName))
                    inStream.CopyTo(item)
                End Using
                Dim args As New List(Of String) From {"a", "-t7z", "-mx=" & CInt(CompressionLevel), "archive.7z", itemName}
                If Not String.IsNullOrEmpty(password) Then
                    args.Add("-p" & password)
                    If EncryptHeaders Then args.Add("-mhe=on")
                End If
                Run7z(folder, args.ToArray())
                Using archive As FileStream = File.OpenRead(Path.Combine(folder, "archive.7z"))
                    archive.CopyTo(outStream)
                End Using
            Finally
                Directory.Delete(folder, True)
            End Try
        End Sub
    End Class

    Public Class SevenZipExtractor
        Inherits SevenZipBase

        Private ReadOnly archiveStream As Stream
        Private ReadOnly password As String

        Public Sub New(ByVal archiveStream As Stream, ByVal password As String)
            Me.archiveStream = archiveStream
            Me.password = password
        End Sub

        ''' <summary>Extracts every item of the archive into the folder.</summary>
        Public Sub ExtractArchive(ByVal directory As String)
            Dim folder As String = NewWorkFolder()
            Try
                Using archive As FileStream = File.Create(Path.Combine(folder, "archive.7z"))
                    archiveStream.CopyTo(archive)
                End Using
                Run7z(folder, "x", "-y", "-o" & Path.GetFullPath(directory.Replace("\"c, "/"c)), "-p" & If(password, ""), "archive.7z")
            Finally
                IO.Directory.Delete(folder, True)
            End Try
        End Sub
    End Class
End Namespace
