' Plain data holder for one kind of digital input device: an id, a name, and how many alarm inputs
' and relay outputs it offers. The devices collection builds one per valid database row, and its
' MaxAlarmInputs takes the largest NumAlarmInputs among them.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("dsDigitalInputDeviceType_NET.dsDigitalInputDeviceType")> Public Class dsDigitalInputDeviceType
    'local variable(s) to hold property value(s)
    Private mvarDigitalInputDeviceTypeId As Short
    Private mvarDeviceName As String
    ''' <summary>
    ''' Sizes point lists: dsDigitalInputDevice.MaxInputs reads it for one device's type.
    ''' </summary>
    Private mvarNumAlarmInputs As Short
    Private mvarNumRelayOuputs As Short

    Public Property NumRelayOuputs() As Short
        Get
            NumRelayOuputs = mvarNumRelayOuputs
        End Get
        Set(ByVal Value As Short)
            mvarNumRelayOuputs = Value
        End Set
    End Property

    Public Property NumAlarmInputs() As Short
        Get
            NumAlarmInputs = mvarNumAlarmInputs
        End Get
        Set(ByVal Value As Short)
            mvarNumAlarmInputs = Value
        End Set
    End Property

    Public Property DeviceName() As String
        Get
            DeviceName = mvarDeviceName
        End Get
        Set(ByVal Value As String)
            mvarDeviceName = Value
        End Set
    End Property

    Public Property DigitalInputDeviceTypeId() As Short
        Get
            DigitalInputDeviceTypeId = mvarDigitalInputDeviceTypeId
        End Get
        Set(ByVal Value As Short)
            mvarDigitalInputDeviceTypeId = Value
        End Set
    End Property

    Private Sub Class_Initialize_Renamed()

    End Sub
    ''' <summary>
    ''' Class_Initialize_Renamed is empty, so a new instance has all counts at 0 and a Nothing name.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
    End Sub
End Class
