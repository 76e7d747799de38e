' Plain data holder for one digital input point of a device. dsDigitalInputDevice creates two
' identical instances per point, a working one and a snapshot, and compares their NormallyOpen
' flags to detect edits. Valid starts False and is set to True only when a matching database row
' is found. Only valid points are counted, saved or returned by ValidDigitalInputPoints.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("dsDigitalInputPoint_NET.dsDigitalInputPoint")> Public Class dsDigitalInputPoint
    'local variable(s) to hold property value(s)
    Private mvarPointID As Integer 'local copy
    ''' <summary>
    ''' Held as a string even though callers pass numbers; collections key points by it, so lookups
    ''' using this value are key lookups, e.g. 5 stored as "5".
    ''' </summary>
    Private mvarPointNumber As String 'local copy
    Private mvarDeviceID As Integer 'local copy
    Private mvarPointName As String 'local copy
    Private mvarNormallyOpen As Boolean 'local copy
    ''' <summary>
    ''' False until the device matches this point to a database row; placeholders that stay False
    ''' are skipped by Count, Changed and saving.
    ''' </summary>
    Private mbValid As Boolean

    Public Property Valid() As Boolean
        Get
            Valid = mbValid
        End Get
        Set(ByVal Value As Boolean)
            mbValid = Value
        End Set
    End Property

    Public Property NormallyOpen() As Boolean
        Get
            NormallyOpen = mvarNormallyOpen
        End Get
        Set(ByVal Value As Boolean)
            mvarNormallyOpen = Value
        End Set
    End Property

    Public Property PointName() As String
        Get
            PointName = mvarPointName
        End Get
        Set(ByVal Value As String)
            mvarPointName = Value
        End Set
    End Property

    Public Property DeviceID() As Integer
        Get
            DeviceID = mvarDeviceID
        End Get
        Set(ByVal Value As Integer)
            mvarDeviceID = Value
        End Set
    End Property

    Public Property PointNumber() As String
        Get
            PointNumber = mvarPointNumber
        End Get
        Set(ByVal Value As String)
            mvarPointNumber = Value
        End Set
    End Property

    Public Property PointID() As Integer
        Get
            PointID = mvarPointID
        End Get
        Set(ByVal Value As Integer)
            mvarPointID = Value
        End Set
    End Property

    Private Sub Class_Initialize_Renamed()
        mbValid = False

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
    End Sub
End Class
