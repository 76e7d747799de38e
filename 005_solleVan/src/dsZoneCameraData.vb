''' <summary>
''' Holds the settings of one camera tied to a numbered input on a named computer: camera ID, port
''' name, name, description, IP and PTZ flags, and a cached pre-alarm time. The input number is
''' stored once, one-based, and exposed through two properties with different numbering, so both
''' always agree.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsZoneCameraData_NET.dsZoneCameraData")> Public Class dsZoneCameraData
	Private msComputerName As String
    ''' <summary>
    ''' Kept one-based; it starts at 0, so InputNumberZeroBased reads -1 until a number is assigned.
    ''' </summary>
    Private miInputNumber As Integer
	Private mlCameraId As Integer
    Private msCameraPortName As String
	Private msCameraName As String
    Private msCameraDescription As String

    Private mbIPCamera As Boolean
    Private mbPTZCamera As Boolean
    Private mlCachedPreAlarmTime As Integer
    Public Property InputNumberOneBased As Integer
        Get
            Return miInputNumber
        End Get
        Set(value As Integer)
            miInputNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Shifts by one in both directions. For example, setting 0 stores 1, and InputNumberOneBased
    ''' then returns 1; setting InputNumberOneBased to 4 makes this read 3.
    ''' </summary>
    Public Property InputNumberZeroBased As Integer
        Get
            Return miInputNumber - 1
        End Get
        Set(value As Integer)
            miInputNumber = value + 1
        End Set
    End Property

    Public Property ComputerName() As String
        Get
            Return msComputerName
        End Get
        Set(value As String)
            msComputerName = value
        End Set
    End Property

    Public Property CachedPreAlarmTime As Integer
        Get
            Return mlCachedPreAlarmTime
        End Get
        Set(value As Integer)
            mlCachedPreAlarmTime = value
        End Set
    End Property

    Public Property PTZCamera As Boolean
        Get
            Return mbPTZCamera
        End Get
        Set(value As Boolean)
            mbPTZCamera = value
        End Set
    End Property

    Public Property IsIPCamera As Boolean
        Get
            Return mbIPCamera
        End Get
        Set(value As Boolean)
            mbIPCamera = value
        End Set
    End Property

    ''' <summary>
    ''' The value is trimmed when stored and trimmed again when read, so surrounding spaces never
    ''' come back. For example, " Gate " is read back as "Gate".
    ''' </summary>
    Public Property Description() As String
        Get
            Description = Trim(msCameraDescription)
        End Get
        Set(ByVal Value As String)
            msCameraDescription = Trim(Value)
        End Set
    End Property

	
	Public Property CameraName() As String
        Get
            Return msCameraName
        End Get
        Set(ByVal Value As String)
            msCameraName = Value
        End Set
    End Property

	Public Property CameraPortName() As String
        Get
            Return msCameraPortName
        End Get
        Set(ByVal Value As String)
            msCameraPortName = Value
        End Set
    End Property

	Public Property CameraID() As Integer
        Get
            Return mlCameraId
        End Get
        Set(ByVal Value As Integer)
            mlCameraId = Value
        End Set
    End Property

End Class
