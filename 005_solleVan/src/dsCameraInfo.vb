''' <summary>
''' What CameraName_CreateNew finds for a camera name in use: a suggested new name and the existing
''' camera's address, port, input and board.
''' </summary>
Public Class dsCameraInfo

    Private msNewCameraName As String = ""
    Private msTCPIPAddress As String = ""
    Private mlPortNumber As Integer
    Private miInputNumber As Short
    Private miBoardNumber As Short

    Public Property NewCameraName() As String
        Get
            NewCameraName = msNewCameraName
        End Get
        Set(ByVal Value As String)
            msNewCameraName = Value
        End Set
    End Property

    Public Property TCPIPAddress() As String
        Get
            TCPIPAddress = msTCPIPAddress
        End Get
        Set(ByVal Value As String)
            msTCPIPAddress = Value
        End Set
    End Property

    Public Property PortNumber() As Integer
        Get
            PortNumber = mlPortNumber
        End Get
        Set(ByVal Value As Integer)
            mlPortNumber = Value
        End Set
    End Property

    Public Property InputNumber() As Short
        Get
            InputNumber = miInputNumber
        End Get
        Set(ByVal Value As Short)
            miInputNumber = Value
        End Set
    End Property

    Public Property BoardNumber() As Short
        Get
            BoardNumber = miBoardNumber
        End Get
        Set(ByVal Value As Short)
            miBoardNumber = Value
        End Set
    End Property

End Class
