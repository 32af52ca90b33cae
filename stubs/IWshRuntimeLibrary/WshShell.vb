' Stand-in for the Windows Script Host object model (COM library IWshRuntimeLibrary), which does
' not exist off Windows. It holds only what NL2000_shortcut calls: WshShell.CreateShortcut and the
' shortcut's Description, WorkingDirectory, TargetPath and Save. Save writes a plain text file at
' the shortcut's path, not a Windows .lnk.

Public Interface IWshShortcut
    Property Description As String
    Property WorkingDirectory As String
    Property TargetPath As String
    Sub Save()
End Interface

Public Class WshShell
    Public Function CreateShortcut(pathLink As String) As Object
        Return New WshShortcut(pathLink)
    End Function
End Class

Friend Class WshShortcut
    Implements IWshShortcut

    Private ReadOnly myFullName As String

    Public Sub New(pathLink As String)
        myFullName = pathLink
    End Sub

    Public Property Description As String Implements IWshShortcut.Description
    Public Property WorkingDirectory As String Implements IWshShortcut.WorkingDirectory
    Public Property TargetPath As String Implements IWshShortcut.TargetPath

    Public Sub Save() Implements IWshShortcut.Save
        System.IO.File.WriteAllLines(myFullName, {"[Shortcut]", "TargetPath=" & TargetPath, "WorkingDirectory=" & WorkingDirectory, "Description=" & Description})
    End Sub
End Class
