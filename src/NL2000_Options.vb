''' <summary>
''' Two public string settings, both Nothing until a caller assigns them.
''' </summary>
Public Class NL2000_Options
    Public WinterWonderlandActive As String

    Public XmasActive As String
End Class
