''' <summary>
''' Loads the catalogue of video input device types from the stored procedure
''' sp_GetVideoInputDeviceTypes and keeps one record per type. dsVideoInputDeviceTypes owns a
''' connection object. Before each load it copies the user name, password and server address from
''' its dsSystem into that connection. GetData then turns each complete result row into a
''' dsVideoInputDeviceType keyed by its id. Each record holds a reference to the same dsSystem, so
''' that CompressionType can resolve its compression id through that system's CompressionTypes list.
''' The collection must be given a system before GetData is called, and PrepareDestroy walks the
''' items to drop those shared references before the collection drops its own.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsVideoInputDeviceType_NET.dsVideoInputDeviceType")> Public Class dsVideoInputDeviceType
    ''' <summary>
    ''' Shared owning system, set by the collection's Add; CompressionType needs it to resolve the
    ''' id, and PrepareDestroy or the finalizer clears it.
    ''' </summary>
    Private mobjSystem As dsSystem

    ''' <summary>
    ''' Filled from the compressiontypeid column or, when that is absent, derived from the device
    ''' name in GetData; IPEG and Wavelet test it against 2 and 1.
    ''' </summary>
    Private mlCompressionTypeId As Integer
    Private mvarVideoInputDeviceTypeId As Short 'local copy
    Private mvarDeviceName As String 'local copy
    Private mvarNumCameras As Short 'local copy
    Private mvarNumAlarmInputs As Short 'local copy
    Private mvarNumRelayOuputs As Short 'local copy
    Private mvarMaxFrameRate As Short
    Private mvarOSD As Short

    Public Property System_Renamed() As dsSystem
        Get
            System_Renamed = mobjSystem
        End Get
        Set(ByVal value As dsSystem)
            mobjSystem = value
        End Set
    End Property

    Public Property CompressionTypeId() As Integer
        Get
            CompressionTypeId = mlCompressionTypeId
        End Get
        Set(ByVal Value As Integer)
            mlCompressionTypeId = Value
        End Set
    End Property

    Public ReadOnly Property CompressionType() As dsCompressionType
        Get
            ' Returns Nothing when no system is attached; otherwise the lookup is handed to the
            ' system's CompressionTypes with the stored id.
            If Not mobjSystem Is Nothing Then _
              CompressionType = mobjSystem.CompressionTypes.GetByTypeId(mlCompressionTypeId)
        End Get
    End Property

    Public ReadOnly Property CompressionTypeDescription() As String
        Get
            ' The result stays Nothing when CompressionType finds no match or no system is set,
            ' because the return value is only assigned inside the If.
            Dim lobjCompressionType As dsCompressionType
            lobjCompressionType = CompressionType()
            If Not lobjCompressionType Is Nothing Then
                CompressionTypeDescription = lobjCompressionType.Description
                lobjCompressionType = Nothing
            End If
        End Get
    End Property

    Public Property OSD() As Short
        Get
            OSD = mvarOSD
        End Get
        Set(ByVal value As Short)
            mvarOSD = value
        End Set
    End Property
    Public Property MaxFrameRate() As Short
        Get
            MaxFrameRate = mvarMaxFrameRate
        End Get
        Set(ByVal value As Short)
            mvarMaxFrameRate = value
        End Set
    End Property
    Public Property NumRelayOuputs() As Short
        Get
            NumRelayOuputs = mvarNumRelayOuputs
        End Get
        Set(ByVal value As Short)
            mvarNumRelayOuputs = value
        End Set
    End Property
    Public Property NumAlarmInputs() As Short
        Get
            NumAlarmInputs = mvarNumAlarmInputs
        End Get
        Set(ByVal value As Short)
            mvarNumAlarmInputs = value
        End Set
    End Property
    Public Property NumCameras() As Short
        Get
            NumCameras = mvarNumCameras
        End Get
        Set(ByVal value As Short)
            mvarNumCameras = value
        End Set
    End Property
    Public Property DeviceName() As String
        Get
            DeviceName = mvarDeviceName
        End Get
        Set(ByVal value As String)
            mvarDeviceName = value
        End Set
    End Property
    Public Property VideoInputDeviceTypeId() As Short
        Get
            VideoInputDeviceTypeId = mvarVideoInputDeviceTypeId
        End Get
        Set(ByVal value As Short)
            mvarVideoInputDeviceTypeId = value
        End Set
    End Property


    ' Jpeg
    Public ReadOnly Property IPEG() As Boolean
        Get
            ' True only for compression id 2, the id GetData also assigns to names containing
            ' xpresstx.
            IPEG = (mlCompressionTypeId = 2)
        End Get
    End Property

    Public ReadOnly Property Wavelet() As Boolean
        Get
            ' True only for id 1, the fallback GetData uses when neither the column nor the name
            ' decides.
            Wavelet = (mlCompressionTypeId = 1)
        End Get
    End Property

    ''' <summary>
    ''' Called by the owning collection's PrepareDestroy to release the shared system reference
    ''' before the collection itself is dropped.
    ''' </summary>
    Friend Sub PrepareDestroy()
        mobjSystem = Nothing
    End Sub

    Private Sub Class_Terminate_Renamed()
        mobjSystem = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class

<System.Runtime.InteropServices.ProgId("dsVideoInputDeviceTypes_NET.dsVideoInputDeviceTypes")> Public Class dsVideoInputDeviceTypes
    Implements System.Collections.IEnumerable
    Private mobjMySystem As dsSystem
    Private mobjMyConnection As clsMyConnection
    ''' <summary>
    ''' Items keyed by their id as a string; each GetData replaces the whole collection.
    ''' </summary>
    Private mCol As Collection

    ''' <summary>
    ''' Scans every item and returns the largest NumCameras; for items with 4, 16 and 8 cameras the
    ''' result is 16, and an empty collection gives 0.
    ''' </summary>
    Friend Function MaxNumPossibleCams() As Short
        Dim MyMaxPotentialNumberCameras As Short = 0
        Dim lobjDeviceType As dsVideoInputDeviceType
        For Each lobjDeviceType In mCol
            If lobjDeviceType.NumCameras > MyMaxPotentialNumberCameras Then MyMaxPotentialNumberCameras = lobjDeviceType.NumCameras
        Next
        If Not lobjDeviceType Is Nothing Then lobjDeviceType = Nothing
        MaxNumPossibleCams = MyMaxPotentialNumberCameras
    End Function

    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            mobjMySystem = Value
        End Set
    End Property
    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property

    ''' <summary>
    ''' Passes the argument straight to the Collection: a string such as "5" looks up the type whose
    ''' id is 5, while the integer 5 takes the fifth item by 1-based position.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsVideoInputDeviceType
        Get
            Item = mCol(vntIndexKey)
        End Get
    End Property


    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    ''' <summary>
    ''' Returns the MaxFrameRate of the first item whose DeviceName equals the argument, or 0 when
    ''' no item matches.
    ''' </summary>
    Friend Function GetMaxFramesPerSec(ByVal DeviceName As String) As Short
        Dim MaxFramesPerSec As Short = 0
        Dim lobjDeviceType As dsVideoInputDeviceType
        For Each lobjDeviceType In mCol
            If lobjDeviceType.DeviceName = DeviceName Then
                MaxFramesPerSec = lobjDeviceType.MaxFrameRate
                Exit For
            End If
        Next
        If Not lobjDeviceType Is Nothing Then lobjDeviceType = Nothing
        GetMaxFramesPerSec = MaxFramesPerSec
    End Function

    ''' <summary>
    ''' Rebuilds the collection from sp_GetVideoInputDeviceTypes; when the connection check fails
    ''' nothing is queried and the existing items stay as they are.
    ''' </summary>
    Friend Sub GetData()
        Dim lsCommand As String
        Dim lobjRS As DataSet
        Dim lobjRow As DataRow

        Dim lsName As String
        Dim liId As Short
        Dim liNumCameras As Short
        Dim liNumAlarmInputs As Short
        Dim liNumRelayOutputs As Short
        Dim liMaxFrameRate As Short
        Dim liOSD As Short
        Dim liCompressionTypeId As Integer

        If ConnectionInfoValid() Then
            lsCommand = "sp_GetVideoInputDeviceTypes"
            ' The old items are discarded before the query, so a repeated call does not meet keys
            ' left over from the previous load.
            mCol = New Collection
            With mobjMyConnection
                lobjRS = .GetDataSetFromSQL(lsCommand, False)
            End With
            Try
                If lobjRS.Tables.Count > 0 Then
                    For Each lobjRow In lobjRS.Tables(0).Rows
                        ' CShort raises an overflow exception for ids outside the Short range,
                        ' which aborts the load after the Finally block disposes the data set.
                        liId = CShort(Convert.ToInt32(lobjRow.Item("VideoInputDeviceTypeId").ToString))
                        If IsDBNull(lobjRow.Item("DeviceName")) Then
                            lsName = ""
                        Else
                            lsName = lobjRow.Item("DeviceName").ToString
                        End If
                        ' A NULL in any of these five columns is marked with -1 so the row can be
                        ' rejected below.
                        If IsDBNull(lobjRow.Item("NumCameras")) Then liNumCameras = -1 Else liNumCameras = CShort(Convert.ToInt32(lobjRow.Item("NumCameras")))
                        If IsDBNull(lobjRow.Item("NumAlarmInputs")) Then liNumAlarmInputs = -1 Else liNumAlarmInputs = CShort(Convert.ToInt32(lobjRow.Item("NumAlarmInputs")))
                        If IsDBNull(lobjRow.Item("NumRelayOuputs")) Then liNumRelayOutputs = -1 Else liNumRelayOutputs = CShort(Convert.ToInt32(lobjRow.Item("NumRelayOuputs")))
                        If IsDBNull(lobjRow.Item("MaxFrameRate")) Then liMaxFrameRate = -1 Else liMaxFrameRate = CShort(Convert.ToInt32(lobjRow.Item("MaxFrameRate")))
                        If IsDBNull(lobjRow.Item("OSD")) Then liOSD = -1 Else liOSD = CShort(Convert.ToInt32(lobjRow.Item("OSD")))

                        liCompressionTypeId = -1
                        ' The compressiontypeid column is optional in the result set; when it is
                        ' missing or NULL the id stays -1 and is derived from the name instead.
                        If lobjRow.Table.Columns.Contains("compressiontypeid") AndAlso Not IsDBNull(lobjRow.Item("compressiontypeid")) Then
                            liCompressionTypeId = Convert.ToInt32(lobjRow.Item("compressiontypeid"))
                        End If
                        If liCompressionTypeId = -1 Then
                            ' Example: the name "XpressTX 8" lowercases to text containing
                            ' "xpresstx" and gets id 2; any other name, including the empty one
                            ' from a NULL DeviceName, gets 1.
                            If InStr(LCase(lsName), "xpresstx") > 0 Then
                                liCompressionTypeId = 2
                            Else
                                liCompressionTypeId = 1
                            End If
                        End If

                        ' Rows carrying any -1 marker are skipped, so a column whose stored value
                        ' is itself -1 excludes the row just as NULL does.
                        If Not liNumCameras = -1 And Not liNumAlarmInputs = -1 And Not liNumRelayOutputs = -1 And Not liMaxFrameRate = -1 And Not liOSD = -1 Then
                            Me.Add(liId, liOSD, liNumRelayOutputs, liNumCameras, liNumAlarmInputs, liMaxFrameRate, lsName, liCompressionTypeId)
                        End If

                    Next lobjRow
                End If
            Finally
                ' Disposes the data set whether or not a row conversion throws.
                If Not lobjRS Is Nothing Then lobjRS.Dispose()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Copies the user name, password and server address from the system into the connection on
    ''' each call, so mobjMySystem must be set through System_Renamed before GetData; the final
    ''' answer comes from the connection's own check.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean
        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
        Else
            With mobjMyConnection
                .UserName = mobjMySystem.UserID
                .Password = mobjMySystem.Password
                .ServerIP = mobjMySystem.TCPIPAddress
            End With
            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid()
        End If
    End Function
    ''' <summary>
    ''' Builds a record from one row, attaches the shared system and stores it under CStr(ID); a
    ''' second row with the same id makes Collection.Add throw.
    ''' </summary>
    Private Sub Add(ByVal ID As Short, ByVal OSD As Short, ByVal RelayOutputs As Short, ByVal NumCameras As Short, ByVal AlarmInputs As Short, ByVal MaxFrameRate As Short, ByVal DeviceName As String, ByVal CompressionTypeId As Integer)
        Dim lobjNew As dsVideoInputDeviceType
        lobjNew = New dsVideoInputDeviceType
        With lobjNew
            .DeviceName = DeviceName
            .MaxFrameRate = MaxFrameRate
            .NumAlarmInputs = AlarmInputs
            .NumCameras = NumCameras
            .NumRelayOuputs = RelayOutputs
            .OSD = OSD
            .CompressionTypeId = CompressionTypeId
            .VideoInputDeviceTypeId = ID
            .System_Renamed = mobjMySystem
        End With
        mCol.Add(lobjNew, CStr(ID))

        lobjNew = Nothing
    End Sub

    ''' <summary>
    ''' Accepts a key string or a 1-based position, as Item does.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub

    ''' <summary>
    ''' Runs from New, so every instance starts with an empty collection and its own connection
    ''' object.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mCol = New Collection
        mobjMyConnection = New clsMyConnection
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        ' Forwards the flag to the owned connection object; the parameter is ByRef but is only
        ' read.
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub

    ''' <summary>
    ''' Clears each item's system reference first, then drops the collection, the system and the
    ''' connection.
    ''' </summary>
    Friend Sub PrepareDestroy()
        Dim lobjDeviceType As dsVideoInputDeviceType
        If Not mCol Is Nothing Then
            For Each lobjDeviceType In mCol
                lobjDeviceType.PrepareDestroy()
            Next
        End If
        lobjDeviceType = Nothing
        mCol = Nothing

        If Not mobjMySystem Is Nothing Then mobjMySystem = Nothing
        If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing
    End Sub

    Private Sub Class_Terminate_Renamed()
        mCol = Nothing
        If Not mobjMySystem Is Nothing Then mobjMySystem = Nothing
        If Not mobjMyConnection Is Nothing Then mobjMyConnection = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        ' The finalizer releases the same references as PrepareDestroy, apart from the per-item
        ' ones.
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
