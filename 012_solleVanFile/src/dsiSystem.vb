''' <summary>
''' One system of the servers file: its name, address and connection settings. The address only
''' takes a valid dotted IPv4 value; any other value leaves the address as it was.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsiSystem_NET.dsiSystem")> _
Public Class dsiSystem

    Private miSystemID As Short
    Private msSystemName As String = ""
    Private mbAutoConnect As Boolean
    Private msNetworkName As String = ""
    Private miRefreshInterval As Short
    Private msTCPIPAddress As String = ""
    Private msUserId As String = ""
    Private msPassword As String = ""

    Public Property SystemID() As Short
        Get
            SystemID = miSystemID
        End Get
        Set(ByVal Value As Short)
            miSystemID = Value
        End Set
    End Property

    Public Property SystemName() As String
        Get
            SystemName = msSystemName
        End Get
        Set(ByVal Value As String)
            msSystemName = Value
        End Set
    End Property

    Public Property AutoConnect() As Boolean
        Get
            AutoConnect = mbAutoConnect
        End Get
        Set(ByVal Value As Boolean)
            mbAutoConnect = Value
        End Set
    End Property

    Public Property NetworkName() As String
        Get
            NetworkName = msNetworkName
        End Get
        Set(ByVal Value As String)
            msNetworkName = Value
        End Set
    End Property

    Public Property RefreshInterval() As Short
        Get
            RefreshInterval = miRefreshInterval
        End Get
        Set(ByVal Value As Short)
            miRefreshInterval = Value
        End Set
    End Property

    Public Property TCPIPAddress() As String
        Get
            TCPIPAddress = msTCPIPAddress
        End Get
        Set(ByVal Value As String)
            If IPAddressIsValid(Value) Then
                msTCPIPAddress = Value
            End If
        End Set
    End Property

    Public Property UserId() As String
        Get
            UserId = msUserId
        End Get
        Set(ByVal Value As String)
            msUserId = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Password = msPassword
        End Get
        Set(ByVal Value As String)
            msPassword = Value
        End Set
    End Property

End Class
