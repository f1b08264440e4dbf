''' <summary>
''' Deletes a file or a folder, to the trash when FOF_ALLOWUNDO is set, else permanently. Any
''' failure is thrown to the caller.
''' </summary>
Public Class FileOperationAPIWrapper

    Public Shared Sub Delete(ByVal path As String, ByVal flags As FileOperationFlags)
        Dim isFolder As Boolean = IO.Directory.Exists(path)
        If Not isFolder AndAlso Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException(path)

        If (flags And FileOperationFlags.FOF_ALLOWUNDO) = 0 Then
            If isFolder Then IO.Directory.Delete(path, True) Else IO.File.Delete(path)
        ElseIf Environment.OSVersion.Platform = PlatformID.Win32NT Then
            If isFolder Then
                Microsoft.VisualBasic.FileIO.FileSystem.DeleteDirectory(path, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            Else
                Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(path, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            End If
        Else
            MoveToTrash(path, isFolder)
        End If
    End Sub

    ''' <summary>
    ''' Moves the element into the user's freedesktop trash (Trash/files), after writing its
    ''' Trash/info/NAME.trashinfo record so the desktop can restore it.
    ''' </summary>
    Private Shared Sub MoveToTrash(ByVal path As String, ByVal isFolder As Boolean)
        Dim fullPath As String = IO.Path.GetFullPath(path).TrimEnd("/"c)
        Dim trash As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Trash")
        Dim filesPath As String = IO.Path.Combine(trash, "files")
        Dim infoPath As String = IO.Path.Combine(trash, "info")
        IO.Directory.CreateDirectory(filesPath)
        IO.Directory.CreateDirectory(infoPath)

        ' A name already in the trash gets a number: "a.map", then "a.2.map", "a.3.map"...
        Dim name As String = IO.Path.GetFileName(fullPath)
        Dim trashName As String = name
        Dim number As Integer = 1
        While IO.File.Exists(IO.Path.Combine(filesPath, trashName)) OrElse IO.Directory.Exists(IO.Path.Combine(filesPath, trashName)) OrElse IO.File.Exists(IO.Path.Combine(infoPath, trashName & ".trashinfo"))
            number += 1
            trashName = IO.Path.GetFileNameWithoutExtension(name) & "." & number & IO.Path.GetExtension(name)
        End While

        Dim infoFile As String = IO.Path.Combine(infoPath, trashName & ".trashinfo")
        Dim escapedPath As String = String.Join("/", fullPath.Split("/"c).Select(Function(part) Uri.EscapeDataString(part)))
        IO.File.WriteAllText(infoFile, "[Trash Info]" & vbLf & "Path=" & escapedPath & vbLf & "DeletionDate=" & DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss") & vbLf)
        Try
            If isFolder Then IO.Directory.Move(fullPath, IO.Path.Combine(filesPath, trashName)) Else IO.File.Move(fullPath, IO.Path.Combine(filesPath, trashName))
        Catch
            IO.File.Delete(infoFile)
            Throw
        End Try
    End Sub

End Class
