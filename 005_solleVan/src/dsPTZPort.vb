''' <summary>
''' Plain holder for one PTZ serial port row: the computer name, the COM port name and the serial
''' id. The port collection creates these and keys them by serial id, and no validation happens
''' here.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsPTZPort_NET.dsPTZPort")> Public Class dsPTZPort
    Private mvarComputerName As String 'local copy
    Private mvarCOMPort As String 'local copy
    Private mvarSerialId As Integer 'local copy


  Public Property SerialId() As Integer
    Get
      SerialId = mvarSerialId
    End Get
    Set(ByVal Value As Integer)
      mvarSerialId = Value
    End Set
  End Property

  Public Property COMPort() As String
    Get
      COMPort = mvarCOMPort
    End Get
    Set(ByVal Value As String)
      mvarCOMPort = Value
    End Set
  End Property

  Public Property ComputerName() As String
    Get
      ComputerName = mvarComputerName
    End Get
    Set(ByVal Value As String)
      mvarComputerName = Value
    End Set
  End Property

  Public Sub New()
    MyBase.New()
  End Sub

End Class
