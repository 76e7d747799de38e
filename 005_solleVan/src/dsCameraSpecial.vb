' Holds per-camera details: whether it is an IP camera, a port name, a PTZ preset, the camera ID
' and its order. CameraOrder is kept in an Object field and converted with CShort when read, so
' reading it before any set returns 0.
Imports ZalnoLin


Class dsCameraSpecial
    Private mbIPCamera As Boolean

    Private msCameraPortName As String
    Private miPTZPreset As Short

    Private miCameraID As Short
    Private miCameraOrder As Object

    Public Property IsIPCamera() As Boolean
        Get
            IsIPCamera = mbIPCamera
        End Get
        Set(ByVal Value As Boolean)
            mbIPCamera = Value
        End Set
    End Property


    Public Property CameraOrder() As Short
        Get
            CameraOrder = CShort(miCameraOrder)
        End Get
        Set(ByVal Value As Short)
            miCameraOrder = Value
        End Set
    End Property

    Public Property PTZPreset() As Short
        Get
            PTZPreset = miPTZPreset
        End Get
        Set(ByVal Value As Short)
            miPTZPreset = Value
        End Set
    End Property

    Public Property CameraID() As Short
        Get
            CameraID = miCameraID
        End Get
        Set(ByVal Value As Short)
            miCameraID = Value
        End Set
    End Property

    Public Property CameraPortName() As String
        Get
            CameraPortName = msCameraPortName
        End Get
        Set(ByVal Value As String)
            ' Trims on set, so " C1 " is stored and read back as "C1".
            msCameraPortName = Trim(Value)
        End Set
    End Property

    ''' <summary>
    ''' Sets the IP flag to False explicitly, matching the Boolean default.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mbIPCamera = False
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
