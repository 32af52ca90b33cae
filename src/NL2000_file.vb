''' <summary>
''' Plain holder for one file's name, its length and a cab file number, each kept in a private field
''' behind a read-write property with no checks.
''' </summary>
Public Class NL2000_file
    Private myFileName As String
    ''' <summary>
    ''' Int64, so lengths past the Integer range fit.
    ''' </summary>
    Private myFileLength As Int64
    Private myCabFileNumber As Integer

    Public Property FileName As String
        Get
            Return myFileName
        End Get
        Set(value As String)
            myFileName = value
        End Set
    End Property

    Public Property FileLength As Int64
        Get
            Return myFileLength
        End Get
        Set(value As Int64)
            myFileLength = value
        End Set
    End Property

    Public Property CabFileNumber As Integer
        Get
            Return myCabFileNumber
        End Get
        Set(value As Integer)
            myCabFileNumber = value
        End Set
    End Property
End Class
