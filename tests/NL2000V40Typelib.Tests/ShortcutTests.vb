''' <summary>
''' Checks that NL2000_shortcut.CreateShortcut puts a .lnk named after the executable, without its
''' extension, on the desktop and that the link's text holds the executable path, and that
''' RemoveShortcut deletes it. The executable itself is never created.
''' </summary>
Public Class ShortcutTests
    <Fact>
    Public Sub CreateShortcutMakesLnkOnDesktopAndRemoveShortcutDeletesIt()
        Dim desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Directory.CreateDirectory(desktop)
        Dim executable As String = Path.Combine(Path.GetTempPath(), "nl2000_shortcut_test", "something.exe")
        Dim lnk As String = Path.Combine(desktop, "something.lnk")

        NL2000_shortcut.CreateShortcut(executable)
        Assert.True(File.Exists(lnk))
        Assert.Contains(executable, File.ReadAllText(lnk))

        NL2000_shortcut.RemoveShortcut(executable)
        Assert.False(File.Exists(lnk))
    End Sub
End Class
