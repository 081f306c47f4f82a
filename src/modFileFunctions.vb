Imports System.IO
Module modFileFunctions
    ''' <summary>
    ''' Ensures a trailing backslash so that a file name can be appended directly.
    ''' </summary>
    Public Function FixPath(ByVal pth As String)
        On Error Resume Next
        Dim result As String = pth.Trim
        If result.Substring(result.Length - 1, 1) <> "\" Then
            result = result & "\"
        End If
        Return result
    End Function

    ''' <summary>
    ''' Builds "&lt;folder&gt;\&lt;trimmed lowercase name&gt;~Backup-yyyy-MM-dd". An unset Dat is
    ''' replaced by the current date, so "Sales" in "D:\Bk" becomes "D:\Bk\sales~Backup-" followed
    ''' by that date.
    ''' </summary>
    Public Function Get_Backup_File_Name(ByVal database As String, ByVal dPath As String, Optional ByVal Dat As Date = Nothing) As String
        On Error Resume Next
        If Dat = Nothing Then Dat = Now
        Dim s As String = ""
        Dim d As String
        Dim drive As String = dPath.Trim.Substring(0, 1).ToUpper()
        Dim fs As System.IO.DriveInfo() = System.IO.DriveInfo.GetDrives
        For i As Integer = 0 To fs.Length - 1
            If drive = fs(i).ToString.ToUpper.Substring(0, 1) Then
                If fs(i).DriveType = System.IO.DriveType.Removable Or fs(i).DriveType = System.IO.DriveType.Fixed Then
                    Exit For
                End If
            End If
        Next

        d = database.ToLower.Trim()
        d = d & "~Backup-" & Format(Dat, "yyyy-MM-dd")
        s = FixPath(dPath) & d
        Return s
    End Function

    Public Function Get_Backup_Net_File_Name(ByVal fileName As String) As String
        On Error Resume Next
        ' The added backslash guarantees that InStrRev finds one. Its 1-based position equals the
        ' 0-based index of the next character, so "C:\a\b.bak" gives "b.bak".
        Dim fn As String = "\" & fileName.Trim
        Return fn.Substring(InStrRev(fn, "\"))
    End Function

    Public Function Get_Backup_Path(ByVal fileName As String) As String
        On Error Resume Next
        Dim fn As String = "\" & fileName.Trim
        ' Skips the added backslash and stops before the last one: "C:\a\b.bak" gives "C:\a", and
        ' a bare "b.bak" gives an empty string.
        Return fn.Substring(1, InStrRev(fn, "\") - 1)
    End Function

    Public Function Get_Backup_File_Date(ByVal fileName As String) As Date
        On Error Resume Next
        Dim d As Date = CDate("2000/01/01")
        Dim fn As String = Get_Backup_Net_File_Name(fileName)
        ' InStr's 1-based position plus 7 is the 0-based index just after the 8-character
        ' "~Backup-" marker, where the 10-character date is read. If the name is too short, the
        ' error leaves Test empty.
        Dim Test As String = fn.Substring(InStr(fn, "~Backup-", vbTextCompare) + 7, 10)

        ' With no valid date in the name, the file's timestamp is used, and failing that the
        ' initial default.
        If IsDate(Test) Then
            d = CDate(Test)
        Else
            If Dir(fileName) <> "" Then
                d = FileDateTime(fileName)
            End If
        End If
        ' Formatting and converting back drops the time of day.
        Return CDate(Format(d, "yyyy/MM/dd"))
    End Function

    Public Function Get_Backup_Net_File_Name_WithouExt(ByVal fileName As String) As String
        On Error Resume Next
        Dim fi As System.IO.FileInfo = New System.IO.FileInfo(fileName)
        Dim Ext As String = fi.Extension
        Dim fn As String = "\" & fileName.Trim
        Dim result As String = fn.Substring(InStrRev(fn, "\"))
        ' Extension includes the dot, so "C:\a\b.bak" gives "b".
        Return result.Substring(0, result.Length - (Ext.Length))
    End Function

    Public Function Get_Backup_Ext(ByVal fileName As String) As String
        On Error Resume Next
        Dim fi As System.IO.FileInfo = New System.IO.FileInfo(fileName)
        Dim Ext As String = fi.Extension
        Return Ext
    End Function

    ''' <summary>
    ''' For a missing file, Length throws and the function returns 0, which CompressFile relies on.
    ''' </summary>
    Public Function GetFileSize( _
        ByVal fil As String) As Long
        On Error Resume Next
        ' pass in the full path and filename
        Dim info As New System.IO.FileInfo(fil)
        ' return the file size
        Return info.Length
    End Function

    ''' <summary>
    ''' Returns the extension with its leading dot, or an empty string when there is none.
    ''' </summary>
    Public Function GetFileExtention( _
        ByVal fil As String) As String
        On Error Resume Next
        ' pass in the full path and filename
        Dim info As New System.IO.FileInfo(fil)
        ' return the file extension
        Return info.Extension
    End Function
End Module
