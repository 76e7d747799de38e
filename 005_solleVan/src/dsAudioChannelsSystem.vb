''' <summary>
''' All audio servers, keyed by TCPIPAddress. Each bulk operation raises ProcessServer and
''' ProcessServerDone around every server it handles and ProcessingDone once at the end. Processing
''' is True in between.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsAudioChannelsSystem_NET.dsAudioChannelsSystem")> Public Class dsAudioChannelsSystem
    Implements System.Collections.IEnumerable
    Public Event ProcessServer(ByVal ServerIP As String)
    Public Event ProcessServerDone(ByVal ServerIP As String)
    Public Event ProcessingDone()

    Private mbProcessing As Boolean
    ''' <summary>
    ''' Returns the first matching association across all servers, in the order the servers were
    ''' added, or Nothing when there is none.
    ''' </summary>
    Public Function GetCameraAudioAssociation(ByVal CameraNumberOnVAU_ZeroBased As Short) As dsAudioChannelInGroup
        Dim colAAssociations As Collection
        colAAssociations = GetAllCameraAudioAssociation(CameraNumberOnVAU_ZeroBased)
        If Not colAAssociations Is Nothing Then
            If colAAssociations.Count > 0 Then
                GetCameraAudioAssociation = colAAssociations.Item(1)
            End If
            'UPGRADE_NOTE: Object colAAssociations may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            colAAssociations = Nothing
        End If
    End Function
    ''' <summary>
    ''' Same as GetCameraAudioAssociation, but it only looks at the server keyed by CameraVAUIP.
    ''' </summary>
    Public Function GetCameraAudioAssociation2(ByVal CameraNumberOnVAU_ZeroBased As Short, ByVal CameraVAUIP As String) As dsAudioChannelInGroup
        Dim colAAssociations As Collection
        colAAssociations = GetAllCameraAudioAssociation2(CameraNumberOnVAU_ZeroBased, CameraVAUIP)
        If Not colAAssociations Is Nothing Then
            If colAAssociations.Count > 0 Then
                GetCameraAudioAssociation2 = colAAssociations.Item(1)
            End If
            'UPGRADE_NOTE: Object colAAssociations may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            colAAssociations = Nothing
        End If
    End Function
    ''' <summary>
    ''' Collects the matches from every server in insertion order. The result is never Nothing, only
    ''' empty. Clearing the local afterwards leaves the returned reference intact.
    ''' </summary>
    Public Function GetAllCameraAudioAssociation(ByVal CameraNumOnVAU_ZeroBased As Short) As Collection
        Dim colAudioCameraAssociations As New Collection
        Dim AudioDataOfBoard As dsAudioChannelInGroup
        Dim AudioChannels As dsAudioChannels
        Dim AAC As Collection 'audio and camera association
        For Each AudioChannels In mCol
            AAC = AudioChannels.GetCameraAudioAssociation(CameraNumOnVAU_ZeroBased)
            If AAC.Count > 0 Then
                For Each AudioDataOfBoard In AAC
                    colAudioCameraAssociations.Add(AudioDataOfBoard)
                Next
            End If
            'UPGRADE_NOTE: Object AAC may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            AAC = Nothing
        Next
        GetAllCameraAudioAssociation = colAudioCameraAssociations
        'UPGRADE_NOTE: Object AudioChannels may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AudioChannels = Nothing
        'UPGRADE_NOTE: Object AAC may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AAC = Nothing
        'UPGRADE_NOTE: Object colAudioCameraAssociations may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        colAudioCameraAssociations = Nothing
        'UPGRADE_NOTE: Object AudioDataOfBoard may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AudioDataOfBoard = Nothing
    End Function
    ''' <summary>
    ''' An unknown CameraVAUIP gives an empty collection, not Nothing.
    ''' </summary>
    Public Function GetAllCameraAudioAssociation2(ByVal CameraNumOnVAU_ZeroBased As Short, ByVal CameraVAUIP As String) As Collection
        Dim colAudioCameraAssociations As New Collection
        Dim AudioDataOfBoard As dsAudioChannelInGroup
        Dim ADBs As dsAudioChannels
        Dim AAC As Collection 'audio and camera association

        ADBs = GetByTCPIPAddress(CameraVAUIP)
        If Not ADBs Is Nothing Then
            AAC = ADBs.GetCameraAudioAssociation(CameraNumOnVAU_ZeroBased)
            If AAC.Count > 0 Then
                For Each AudioDataOfBoard In AAC
                    colAudioCameraAssociations.Add(AudioDataOfBoard)
                Next
            End If
            'UPGRADE_NOTE: Object AAC may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            AAC = Nothing
        End If
        GetAllCameraAudioAssociation2 = colAudioCameraAssociations
        'UPGRADE_NOTE: Object ADBs may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        ADBs = Nothing
        'UPGRADE_NOTE: Object AAC may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AAC = Nothing
        'UPGRADE_NOTE: Object colAudioCameraAssociations may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        colAudioCameraAssociations = Nothing
        'UPGRADE_NOTE: Object AudioDataOfBoard may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AudioDataOfBoard = Nothing
    End Function
    ''' <summary>
    ''' True only when every server has finished loading. With no servers it is True.
    ''' </summary>
    Public Function AllAudioServersProcessed() As Boolean
        Dim allprocessed As Boolean = True
        Dim AudioChannels As dsAudioChannels
        For Each AudioChannels In mCol
            If Not AudioChannels.ProcessedAudioChannels Then allprocessed = False : Exit For
        Next
        'UPGRADE_NOTE: Object AudioChannels may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AudioChannels = Nothing
        AllAudioServersProcessed = allprocessed
    End Function
    Public Function IndexExists(ByVal Index As Short) As Boolean
        Dim AudioChannels As dsAudioChannels
        AudioChannels = GetAudioServerByIndex(Index)
        If AudioChannels Is Nothing Then
            IndexExists = False
        Else
            AudioChannels = Nothing
            IndexExists = True
        End If
    End Function
    ''' <summary>
    ''' The same Index value is used twice: first to pick the server that has a channel with it,
    ''' then to pick that channel.
    ''' </summary>
    Public Function GetChannelByIndex(ByVal Index As Short) As dsAudioChannel
        Dim AbjToReturn As dsAudioChannel = Nothing
        Dim AudioChannels As dsAudioChannels = GetAudioServerByIndex(Index)
        If Not AudioChannels Is Nothing Then
            Dim ACK As dsAudioChannel = AudioChannels.GetChannelByIndex(Index)
            AudioChannels = Nothing
            AbjToReturn = ACK
            'UPGRADE_NOTE: Object ACK may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            ACK = Nothing
        End If
        GetChannelByIndex = AbjToReturn
    End Function
    ''' <summary>
    ''' Returns the first server, in insertion order, that holds a channel with this Index.
    ''' </summary>
    Public Function GetAudioServerByIndex(ByVal Index As Short) As dsAudioChannels
        Dim objToReturn As dsAudioChannels = Nothing
        Dim NumExists = False
        Dim AS_Renamed As dsAudioChannels
        For Each AS_Renamed In mCol
            If AS_Renamed.IndexExists(Index) Then
                NumExists = True
                Exit For
            End If
        Next
        If NumExists Then
            objToReturn = AS_Renamed
        End If
        'UPGRADE_NOTE: Object AS_Renamed may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AS_Renamed = Nothing
        GetAudioServerByIndex = objToReturn
    End Function
    ''' <summary>
    ''' The total is a Short, so it can hold at most 32767 channels.
    ''' </summary>
    Public Function TotalAudioChannels() As Short
        Dim iTotalCount As Short = 0
        Dim AudioChannels As dsAudioChannels
        For Each AudioChannels In mCol
            iTotalCount = iTotalCount + AudioChannels.Count
        Next
        TotalAudioChannels = iTotalCount
    End Function
    Public ReadOnly Property Processing() As Boolean
        Get
            Processing = mbProcessing
        End Get
    End Property
    'local variable to hold collection
    Private mCol As Collection
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsAudioChannels
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator 'NEWENUM.
        GetEnumerator = mCol.GetEnumerator
    End Function
    ''' <summary>
    ''' Only servers not yet processed are loaded. DoEvents keeps the form responsive while a server
    ''' reports ProcessingAudioData. User input and event handlers can run during this wait, and
    ''' Processing lets them see that a pass is underway.
    ''' </summary>
    Public Sub GetAudioChannelsNotProcessed()
        mbProcessing = True
        Dim AudioChannels As dsAudioChannels
        For Each AudioChannels In mCol
            If Not AudioChannels.ProcessedAudioChannels Then
                RaiseEvent ProcessServer(AudioChannels.TCPIPAddress)
                AudioChannels.GetAllAudioChannels()
                While AudioChannels.ProcessingAudioData
                    System.Windows.Forms.Application.DoEvents()
                End While
                RaiseEvent ProcessServerDone(AudioChannels.TCPIPAddress)
            End If
        Next
        RaiseEvent ProcessingDone()
        mbProcessing = False
    End Sub
    ''' <summary>
    ''' An unknown TCPIPAddress raises no ProcessServer events, but ProcessingDone is still raised
    ''' and Processing is reset.
    ''' </summary>
    Public Sub SetAudioCameraAssociation(ByVal TCPIPAddress As String, ByVal InputNumber_ZeroBased As Short, ByVal AudioServerIP As String, ByVal ChannelNumber As Short)
        Dim AudioChannels As dsAudioChannels
        mbProcessing = True
        AudioChannels = GetByTCPIPAddress(TCPIPAddress)
        If Not AudioChannels Is Nothing Then
            RaiseEvent ProcessServer(TCPIPAddress)
            AudioChannels.SetCameraAudioAssociation(InputNumber_ZeroBased, AudioServerIP, ChannelNumber)
            While AudioChannels.ProcessingAudioData
                System.Windows.Forms.Application.DoEvents()
            End While
            RaiseEvent ProcessServerDone(TCPIPAddress)
        End If
        RaiseEvent ProcessingDone()
        mbProcessing = False
    End Sub
    ''' <summary>
    ''' Runs on every server, whatever its processed flag.
    ''' </summary>
    Public Sub GetCameraAssociations()
        Dim AudioChannels As dsAudioChannels
        mbProcessing = True
        For Each AudioChannels In mCol
            RaiseEvent ProcessServer(AudioChannels.TCPIPAddress)
            AudioChannels.GetAudioCameraAssociations()
            While AudioChannels.ProcessingAudioData
                System.Windows.Forms.Application.DoEvents()
            End While
            RaiseEvent ProcessServerDone(AudioChannels.TCPIPAddress)
        Next
        RaiseEvent ProcessingDone()
        mbProcessing = False
    End Sub
    ''' <summary>
    ''' Unlike GetAudioChannelsNotProcessed, this reloads every server, including those already
    ''' processed.
    ''' </summary>
    Public Sub GetAudioChannels()
        Dim AudioChannels As dsAudioChannels
        mbProcessing = True
        For Each AudioChannels In mCol
            RaiseEvent ProcessServer(AudioChannels.TCPIPAddress)
            AudioChannels.GetAllAudioChannels()
            While AudioChannels.ProcessingAudioData
                System.Windows.Forms.Application.DoEvents()
            End While
            RaiseEvent ProcessServerDone(AudioChannels.TCPIPAddress)
        Next
        RaiseEvent ProcessingDone()
        mbProcessing = False
    End Sub
    ''' <summary>
    ''' Returns Nothing when the address is unknown or that server has no channel with this number.
    ''' </summary>
    Public Function GetChannelByIPChannel(ByVal TCPIPAddress As String, ByVal ChannelNumber As Short) As dsAudioChannel
        Dim AC As dsAudioChannel
        Dim AudioChannels As dsAudioChannels = GetByTCPIPAddress(TCPIPAddress)
        If Not AudioChannels Is Nothing Then
            AC = AudioChannels.GetAudioChannelByNumber(ChannelNumber)
        End If
        'UPGRADE_NOTE: Object AudioChannels may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AudioChannels = Nothing
        GetChannelByIPChannel = AC
        'UPGRADE_NOTE: Object AC may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AC = Nothing
    End Function
    Public Function TCPIPAddressExists(ByVal TCPIPAddress As String) As Boolean
        Dim objTemp As dsAudioChannels = GetByTCPIPAddress(TCPIPAddress)
        If objTemp Is Nothing Then
            TCPIPAddressExists = False
        Else
            objTemp = Nothing
            TCPIPAddressExists = True
        End If
    End Function
    ''' <summary>
    ''' Collection.Item raises an error for a missing key. The handler jumps to the label, so an
    ''' unknown address yields Nothing. Collection keys compare without regard to case.
    ''' </summary>
    Public Function GetByTCPIPAddress(ByVal TCPIPAddress As String) As dsAudioChannels
On Error GoTo 1
        GetByTCPIPAddress = mCol.Item(TCPIPAddress)
1:
    End Function
    ''' <summary>
    ''' The address becomes the collection key, so adding the same address twice raises an error
    ''' from Collection.Add. The values go through the property setters of the new object.
    ''' </summary>
    Friend Function Add(ByVal TCPIPAddress As String, ByVal UserName As String, ByVal Password As String, ByVal NumTXBoards As Short, ByVal NumAudioBoards As Short) As Object
        Dim objNewMember As dsAudioChannels
        'How to use this method
        '1. create a Microsoft.VisualBasic.Collection object to use.
        '2. declare a new object for any objects to be created with the NEW variable
        '3. Assign each property with your data
        '4. Call the .Add method, passing in your new object instance and a unique key.
        objNewMember = New dsAudioChannels
        With objNewMember
            .TCPIPAddress = TCPIPAddress
            .UserName = UserName
            .Password = Password
            .NumTXBoards = NumTXBoards
            .NumAudioBoards = NumAudioBoards
        End With

        mCol.Add(objNewMember, TCPIPAddress)

        'UPGRADE_NOTE: Object objNewMember may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objNewMember = Nothing
    End Function
    ''' <summary>
    ''' The key is the server's TCP/IP address or a 1-based position.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
    Private Sub Class_Initialize_Renamed()
        mbProcessing = False
        mCol = New Collection
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        mCol = Nothing
    End Sub
End Class
