''' <summary>
''' Pairs a folder path with a Collection of its files; Files starts empty, but its setter can
''' replace it with any Collection or Nothing.
''' </summary>
Public Class NL2000_folder
    Private myPath As String
    Private myFiles As New Collection
    Public Property Path As String
        Get
            Return myPath
        End Get
        Set(value As String)
            myPath = value
        End Set
    End Property

    Public Property Files As Collection
        Get
            Return myFiles
        End Get
        Set(value As Collection)
            myFiles = value
        End Set
    End Property
End Class
