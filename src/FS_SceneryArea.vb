''' <summary>
''' Holds one scenery area's settings in seven private fields, each behind a read/write property
''' that stores and returns the value unchanged, with no validation or conversion.
''' </summary>
Public Class FS_SceneryArea


    Private myArea As Integer
    Private myTitle As String
    Private myTexture_ID As Integer
    Private myLocal As String
    Private myLayer As Integer
    Private myActive As Boolean
    Private myRequired As Boolean

    ''' <summary>
    ''' Leaves every field at its default: 0 for the Integer fields, Nothing for Title and Local,
    ''' and False for Active and Required.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property Area As Integer
        Get
            ' Assigning to the property name sets the getter's return value, the same as Return
            ' myArea; every other getter here uses the same form.
            Area = myArea
        End Get
        Set(ByVal Value As Integer)
            myArea = Value
        End Set
    End Property

    Public Property Title As String
        Get
            Title = myTitle
        End Get
        Set(ByVal Value As String)
            myTitle = Value
        End Set
    End Property
    Public Property Texture_ID As Integer
        Get
            Texture_ID = myTexture_ID
        End Get
        Set(ByVal Value As Integer)
            myTexture_ID = Value
        End Set
    End Property
    Public Property Local As String
        Get
            Local = myLocal
        End Get
        Set(ByVal Value As String)
            myLocal = Value
        End Set
    End Property
    Public Property Layer As Integer
        Get
            Layer = myLayer
        End Get
        Set(ByVal Value As Integer)
            myLayer = Value
        End Set
    End Property

    Public Property Active As Boolean
        Get
            Active = myActive
        End Get
        Set(ByVal Value As Boolean)
            myActive = Value
        End Set
    End Property

    Public Property Required As Boolean
        Get
            Required = myRequired
        End Get
        Set(ByVal Value As Boolean)
            myRequired = Value
        End Set
    End Property


End Class
