' Creates and removes a desktop .lnk shortcut for an executable through the Windows Script Host
' COM library; both methods build the same shortcut path from the executable's file name, so
' RemoveShortcut deletes what CreateShortcut made, and both swallow every exception.
Imports IWshRuntimeLibrary


Public Class NL2000_shortcut

    Public Shared Sub CreateShortcut(executable As String)
        Try
            Dim desktopFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            ' The extension is swapped by string Replace, so C:\Apps\setup.exe gives setup.lnk.
            Dim shortcutFilename As String = System.IO.Path.GetFileName(executable).Replace(System.IO.Path.GetExtension(executable), ".lnk")
            Dim shortcutPath As String = System.IO.Path.Combine(desktopFolder, shortcutFilename)

            Dim wsh = New WshShell
            ' CreateShortcut only builds the object in memory; the .lnk file is written by Save.
            Dim shortcut = CType(wsh.CreateShortcut(shortcutPath), IWshShortcut)
            shortcut.Description = "NL2000"

            shortcut.WorkingDirectory = System.IO.Path.GetDirectoryName(executable)
            shortcut.TargetPath = executable
            shortcut.Save()
        Catch ex As Exception
            ' this function has the potential for improvement when testing on more systems, with different .net versions and win7 users with minimal privileges
        End Try
    End Sub

    Public Shared Sub RemoveShortcut(executable As String)

        Try
            Dim desktopFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            Dim shortcutFilename As String = System.IO.Path.GetFileName(executable).Replace(System.IO.Path.GetExtension(executable), ".lnk")
            Dim shortcutPath As String = System.IO.Path.Combine(desktopFolder, shortcutFilename)

            ' The Exists check makes removal do nothing when no shortcut is present.
            If System.IO.File.Exists(shortcutPath) Then
                System.IO.File.Delete(shortcutPath)
            End If
        Catch ex As Exception
        End Try

    End Sub
End Class
