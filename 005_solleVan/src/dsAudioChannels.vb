''' <summary>
''' Holds the audio channels of one audio server, together with its address, its login and the
''' camera-to-channel associations read for it. Channels live in mCol and associations in
''' mcolAudioCameraAssociation, and both are created in the constructor. Lookups scan mCol in order
''' by index, number or name and return Nothing when nothing matches. Changing the address, user
''' name or password to a new value clears both the connected and the processed flags. Changed,
''' UndoChanges and MakeCopy pass through to each channel's own snapshot.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsAudioChannels_NET.dsAudioChannels")> Public Class dsAudioChannels
    Implements System.Collections.IEnumerable
    Private msAudioServerIP As String
    Private msUserName As String
    Private msPassword As String
    Private miNumTX400 As Short
    Private miNumAudioBoards As Short
    Private mbProcessingAudioData As Boolean
    Private mbSuccessInConnecting As Boolean
    ''' <summary>
    ''' Read back as ProcessedAudioChannels; it is False from the constructor and again after any
    ''' change to the address, user name or password.
    ''' </summary>
    Private mbValid As Boolean
    Public Event AudioChannelDataStart()
    Public Event AudioChannelData(ByVal CountNum As Integer)
    Public Event AudioChannelDataDone()
    ''' <summary>
    ''' Holds dsAudioChannelInGroup items, which GetCameraAudioAssociation filters by camera input.
    ''' </summary>
    Private mcolAudioCameraAssociation As Collection
    Friend Property NumAudioBoards() As Short
        Get
            NumAudioBoards = miNumAudioBoards
        End Get
        Set(ByVal Value As Short)
            miNumAudioBoards = Value
        End Set
    End Property
    Friend Property NumTXBoards() As Short
        Get
            NumTXBoards = miNumTX400
        End Get
        Set(ByVal Value As Short)
            miNumTX400 = Value
        End Set
    End Property
    Public ReadOnly Property SucessInConnecting() As Boolean
        Get
            SucessInConnecting = mbSuccessInConnecting
        End Get
    End Property
    Public ReadOnly Property ProcessingAudioData() As Boolean
        Get
            ProcessingAudioData = mbProcessingAudioData
        End Get
    End Property
    Public ReadOnly Property ProcessedAudioChannels() As Boolean
        Get
            ProcessedAudioChannels = mbValid
        End Get
    End Property
    Public Property TCPIPAddress() As String
        Get
            TCPIPAddress = msAudioServerIP
        End Get
        Set(ByVal Value As String)
            ' Only a real change resets the flags, so assigning the same address keeps an earlier
            ' processed state.
            If msAudioServerIP <> Value Then
                mbValid = False
                mbSuccessInConnecting = False
                msAudioServerIP = Value
            End If
        End Set
    End Property
    Public Property UserName() As String
        Get
            UserName = msUserName
        End Get
        Set(ByVal Value As String)
            If msUserName <> Value Then
                mbValid = False
                mbSuccessInConnecting = False
                msUserName = Value
            End If
        End Set
    End Property
    Public Property Password() As String
        Get
            Password = msPassword
        End Get
        Set(ByVal Value As String)
            If msPassword <> Value Then
                mbValid = False
                mbSuccessInConnecting = False
                msPassword = Value
            End If
        End Set
    End Property

    'local variable to hold collection
    Private mCol As Collection
    ''' <summary>
    ''' A numeric argument is read as a 1-based position. Add stores channels without keys, so a
    ''' string key matches no entry here.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsAudioChannel
        Get
            Item = mCol(vntIndexKey)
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
    ''' Builds a new Collection on each call, holding the associations whose CameraInputNumberONVAU
    ''' equals the argument, in stored order. With no matches the result is empty rather than
    ''' Nothing, so callers can read Count directly. For example, with associations for inputs 0, 2
    ''' and 0, asking for 0 returns the first and the third.
    ''' </summary>
    Public Function GetCameraAudioAssociation(ByVal CameraNumONVAU_ZeorBased As Short) As Collection
        Dim colAAssociation As New Collection
        If mcolAudioCameraAssociation.Count > 0 Then
            For Each CAC As dsAudioChannelInGroup In mcolAudioCameraAssociation
                If CAC.CameraInputNumberONVAU = CameraNumONVAU_ZeorBased Then
                    colAAssociation.Add(CAC)
                End If
            Next
        End If
        GetCameraAudioAssociation = colAAssociation
        colAAssociation = Nothing
    End Function
    ''' <summary>
    ''' Delegates to GetChannelByIndex and reports only whether a channel came back.
    ''' </summary>
    Public Function IndexExists(ByVal Index As Short) As Boolean
        Dim ACH As dsAudioChannel
        ACH = GetChannelByIndex(Index)
        If ACH Is Nothing Then
            IndexExists = False
        Else
            ACH = Nothing
            IndexExists = True
        End If
    End Function
    ''' <summary>
    ''' Returns the Index of the first channel with the given number, or -1 when none matches.
    ''' </summary>
    Public Function GetIndexByChannel(ByVal ChannelNumber As Short) As Short
        Dim ACH As dsAudioChannel = Nothing
        Dim ChannelExists As Boolean = False

        For Each ACH In mCol
            If ACH.ChannelNumber = ChannelNumber Then
                ChannelExists = True
                Exit For
            End If
        Next

        If ChannelExists Then
            GetIndexByChannel = ACH.Index
        Else
            GetIndexByChannel = -1
        End If
        ACH = Nothing
    End Function
    ''' <summary>
    ''' Scans for the first channel whose Index equals the argument. The flag decides the result
    ''' rather than ACH, because a loop that runs to its end leaves ACH on the last channel scanned.
    ''' </summary>
    Public Function GetChannelByIndex(ByVal Index As Short) As dsAudioChannel

        Dim objToReturn As dsAudioChannel = Nothing
        Dim IndexExists As Boolean = False
        Dim ACH As dsAudioChannel

        For Each ACH In mCol
            If ACH.Index = Index Then
                IndexExists = True
                Exit For
            End If
        Next

        If IndexExists Then
            objToReturn = ACH
        End If
        ACH = Nothing
        GetChannelByIndex = objToReturn

    End Function
    Public Sub SaveAudioChannels()
    End Sub
    ''' <summary>
    ''' Stops at the first channel that differs from its snapshot; an empty list gives False.
    ''' </summary>
    Public Function Changed() As Boolean
        Dim AC As dsAudioChannel
        Dim ChangedInd As Boolean = False
        For Each AC In mCol
            If AC.Changed() Then
                ChangedInd = True
                Exit For
            End If
        Next
        'UPGRADE_NOTE: Object AC may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AC = Nothing
        Changed = ChangedInd
    End Function
    ''' <summary>
    ''' Restores every channel to its last snapshot; the list's membership and the Index values are
    ''' not touched.
    ''' </summary>
    Public Sub UndoChanges()
        Dim AC As dsAudioChannel
        For Each AC In mCol
            AC.UndoChanges()
        Next
    End Sub
    ''' <summary>
    ''' Call this once the channel values are filled in, so that Changed starts out False.
    ''' </summary>
    Friend Sub MakeCopy()
        Dim AC As dsAudioChannel
        For Each AC In mCol
            AC.MakeCopy()
        Next
    End Sub
    Public Sub GetAllAudioChannels()
    End Sub
    Public Sub GetAudioCameraAssociations()
    End Sub
    Public Sub SetCameraAudioAssociation(ByVal InputNumber_ZeroBased As Short, ByVal AudioServerIP As String, ByVal ChannelNumber As Short)
    End Sub
    ''' <summary>
    ''' Stored names are trimmed and limited to 32 characters. A name passed with surrounding
    ''' spaces, or one longer than 32 characters, is therefore not found.
    ''' </summary>
    Public Function AudioChannelNameExists(ByVal ChannelName As String) As Boolean
        Dim AC As dsAudioChannel = AudioChannelByName(ChannelName)
        If AC Is Nothing Then
            AudioChannelNameExists = False
        Else
            AC = Nothing
            AudioChannelNameExists = True
        End If
    End Function
    Public Function AudioChannelByName(ByVal ChannelName As String) As dsAudioChannel
        Dim objToReturn As dsAudioChannel = Nothing
        Dim NameExists = False
        Dim AC As dsAudioChannel
        For Each AC In mCol
            If AC.ChannelName = ChannelName Then
                NameExists = True
                Exit For
            End If
        Next
        If NameExists Then
            objToReturn = AC
        End If
        'UPGRADE_NOTE: Object AC may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AC = Nothing
        AudioChannelByName = objToReturn
    End Function
    Public Function AudioChannelNumberExists(ByVal ChannelNumber As Short) As Boolean
        Dim AC As dsAudioChannel = GetAudioChannelByNumber(ChannelNumber)
        If AC Is Nothing Then
            AudioChannelNumberExists = False
        Else
            AC = Nothing
            AudioChannelNumberExists = True
        End If
    End Function
    ''' <summary>
    ''' When channel numbers repeat, only the first match in list order is ever returned.
    ''' </summary>
    Public Function GetAudioChannelByNumber(ByVal ChannelNumber As Short) As dsAudioChannel
        Dim objToReturn As dsAudioChannel = Nothing
        Dim Num = False
        Dim AC As dsAudioChannel
        For Each AC In mCol
            If AC.ChannelNumber = ChannelNumber Then
                Num = True
                Exit For
            End If
        Next
        If Num Then
            objToReturn = AC
        End If
        'UPGRADE_NOTE: Object AC may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        AC = Nothing
        GetAudioChannelByNumber = objToReturn
    End Function
    ''' <summary>
    ''' Sets the values through the channel's setters, so the name is trimmed and limited, and
    ''' appends the channel without a key. Its Index stays -1. The snapshot was taken before these
    ''' values were set, so Changed reports the new channel as modified until MakeCopy runs.
    ''' </summary>
    Friend Sub Add(ByVal ChannelRecording As Boolean, ByVal ChannelName As String, ByVal ChannelNumber As Short)
        Dim objNewMember As New dsAudioChannel
        objNewMember.ChannelRecording = ChannelRecording
        objNewMember.ChannelName = ChannelName
        objNewMember.ChannelNumber = ChannelNumber
        mCol.Add(objNewMember)
        'UPGRADE_NOTE: Object objNewMember may not be destroyed until it is garbage collected. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objNewMember = Nothing
    End Sub
    ''' <summary>
    ''' The key or position goes straight to the Collection; because Add uses no keys, removal here
    ''' works by position.
    ''' </summary>
    Friend Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
    ''' <summary>
    ''' Both collections must exist before any lookup, Count read or association query runs.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mbValid = False
        miNumTX400 = 0
        mcolAudioCameraAssociation = New Collection
        mbProcessingAudioData = False
        mbSuccessInConnecting = False
        mCol = New Collection
    End Sub
    Public Sub New()
        miNumAudioBoards = 0
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        mcolAudioCameraAssociation = Nothing
        mCol = Nothing
    End Sub
End Class
