''' <summary>
''' Links a camera input number to one channel on an audio server named by its IP address. The
''' constructor sets the channel number to -1 as the unset value. Valid returns False while the
''' number is still -1, when the address is empty, or when IPAddressIsValid rejects it. The camera
''' input number is never checked.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsAudioChannelInGroup_NET.dsAudioChannelInGroup")> Public Class dsAudioChannelInGroup
    Private miCameraInputNumber As Short
    Private miChannelNumber As Short
    Private msAudioIP As String
    Public Property CameraInputNumberONVAU() As Short
        Get
            CameraInputNumberONVAU = miCameraInputNumber
        End Get
        Set(ByVal Value As Short)
            miCameraInputNumber = Value
        End Set
    End Property
    Public Property AudioServerIP() As String
        Get
            AudioServerIP = msAudioIP
        End Get
        Set(ByVal Value As String)
            msAudioIP = Value
        End Set
    End Property
    Public Property ChannelNumber() As Short
        Get
            ChannelNumber = miChannelNumber
        End Get
        Set(ByVal Value As Short)
            miChannelNumber = Value
        End Set
    End Property
    Public Function Valid() As Boolean
        Valid = True
        If msAudioIP = "" Then
            Valid = False
        ElseIf Not IPAddressIsValid(msAudioIP) Then
            Valid = False
        End If
        If miChannelNumber = -1 Then Valid = False
    End Function
    Private Sub Class_Initialize_Renamed()
        miChannelNumber = -1
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
End Class
