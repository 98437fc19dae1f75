' Stand-ins for the members of Mono's Visual Basic runtime that fail here, compiled into the program
' (the runtime keeps open files by calling assembly). ChDrive takes the first
' character of a Unix path for a drive letter; Unix has no drives, so there is none to change to.
' Dir and FileOpen are handed a Windows path whose case need not match the disk (the program
' upper-cases the names it sends): they find the file as Windows would and hand on to the runtime.
Public Module VBRuntime
    Public Sub ChDrive(ByVal Drive As String)
    End Sub

    Public Function Dir(ByVal PathName As String) As String
        Return FileSystem.Dir(OnDisk(PathName))
    End Function

    Public Sub FileOpen(ByVal FileNumber As Integer, ByVal FileName As String, ByVal Mode As OpenMode, ByVal Access As OpenAccess)
        FileSystem.FileOpen(FileNumber, OnDisk(FileName), Mode, Access)
    End Sub

    ''' <summary>The path as the disk spells it, each part matched without regard to case.</summary>
    Private Function OnDisk(ByVal path As String) As String
        Dim result As String = If(path.StartsWith("\") Or path.StartsWith("/"), "/", "")
        For Each part As String In path.Split("\"c, "/"c)
            If part = "" Then Continue For
            Dim folder As String = If(result = "", ".", result)
            Dim candidate As String = IO.Path.Combine(result, part)
            If Not IO.File.Exists(candidate) And Not IO.Directory.Exists(candidate) And IO.Directory.Exists(folder) Then
                For Each entry As String In IO.Directory.GetFileSystemEntries(folder)
                    If String.Compare(IO.Path.GetFileName(entry), part, True) = 0 Then candidate = IO.Path.Combine(result, IO.Path.GetFileName(entry))
                Next
            End If
            result = candidate
        Next
        Return result
    End Function
End Module
