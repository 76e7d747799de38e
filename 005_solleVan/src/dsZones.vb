''' <summary>
''' Keeps the zones in memory as dsZone objects keyed by zone name, and runs the database calls that
''' load, count and delete them. It owns a clsMyConnection whose user, password and server are
''' copied from the assigned dsSystem before every database call. Each zone added gets this object's
''' credentials, the system's shared cameras, digital points and serial inputs, and a back reference
''' to this collection. System_Renamed must therefore be set before Add, GetSummaryData or any
''' database method runs. A zone not yet saved sits under a fixed placeholder key until it is saved
''' or cancelled.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsZones_NET.dsZones")> Public Class dsZones
    Implements System.Collections.IEnumerable
    Private mobjMyConnection As clsMyConnection
    Private mobjSystem As dsSystem
    Private mCol As Collection
    ''' <summary>
    ''' A name that is not a key raises error 122 with the name in the message. Errors from the
    ''' zone's own count are raised again unchanged. Err.Raise inside a handler leaves the function,
    ''' so the Resume lines are not reached.
    ''' </summary>
    Public Function NumberOfEvents(ByVal ZoneName As String) As Integer
        Dim objZone As dsZone
        On Error GoTo ErrorHandler
        objZone = mCol.Item(ZoneName)
        On Error GoTo EventsErrorHandler
        NumberOfEvents = objZone.NumberOfEvents
CleanUp:
        objZone = Nothing
        Exit Function
ErrorHandler:
        Call Err.Raise(122, "NumberOfEvents", ZoneName & " is not a valid zone name.")
        Resume CleanUp
EventsErrorHandler:
        Call Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume CleanUp
    End Function
    ''' <summary>
    ''' The argument is passed ByRef but only read, to switch the owned connection's trusted-login
    ''' mode.
    ''' </summary>
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub
    ''' <summary>
    ''' An unknown name returns False without touching the database. Otherwise the result is True
    ''' only when ExecCommand returns 0, and the zone is removed from the collection after the
    ''' command in both cases.
    ''' </summary>
    Public Function DeleteZone(ByVal ZoneName As String) As Boolean
        Dim cmdTemp As ADODB.Command
        Dim LastErr As Integer
        Dim lID As Integer
        On Error GoTo ErrorHandler
        ' Runs under the first handler, so only a failed key lookup gives a quiet False; later
        ' errors are raised again.
        lID = mCol.Item(ZoneName).ZoneID
        On Error GoTo CommandErrorHandler
        If ConnectionInfoValid() Then
            cmdTemp = New ADODB.Command
            With cmdTemp
                .CommandText = "sp_Zone_delete_ForZoneID"
                .CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                With mobjMyConnection
                    .AddParamToCommand(cmdTemp, "ZoneId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lID)
                    ' Adds the return-value parameter for the stored procedure.
                    .AddParamToCommand(cmdTemp, "RETURN_VALUE", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamReturnValue, 0, Nothing)
                    LastErr = .ExecCommand(cmdTemp, False)
                End With
                DeleteZone = LastErr = 0
                Remove(ZoneName)
            End With
        Else
            DeleteZone = False
        End If
CleanUp:
        If Not cmdTemp Is Nothing Then
            cmdTemp = Nothing
        End If
        Exit Function
ErrorHandler:
        DeleteZone = False
        Exit Function
CommandErrorHandler:
        DeleteZone = False
        Call Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume CleanUp
    End Function
    Public Function ZoneExistsInDB(ByVal ZoneName As String) As Boolean
        Dim rsTemp As ADODB.Recordset
        Dim iTemp As Integer
        Dim sBuff As String
        On Error GoTo ErrorHandler
        If ConnectionInfoValid() Then
            ' The name is placed inline in the SQL text as a Unicode literal after passing through
            ' FixQuotes.
            sBuff = "sp_ZoneNameCount N'" & FixQuotes(ZoneName) & "'"
            rsTemp = mobjMyConnection.GetRecordsetFromSQL(sBuff, False)
            If Not rsTemp Is Nothing Then
                With rsTemp
                    ' Every returned row is read, and the last row's Num decides the result.
                    Do While Not .EOF
                        If IsDBNull(.Fields("Num").Value) Then
                            ZoneExistsInDB = False
                        Else
                            If IsNumeric(.Fields("Num").Value) Then
                                iTemp = .Fields("Num").Value
                                ' For example, Num = 2 gives True and Num = 0 gives False. A null
                                ' or non-numeric Num gives False.
                                ZoneExistsInDB = iTemp > 0
                            Else
                                ZoneExistsInDB = False
                            End If
                        End If
                        .MoveNext()
                    Loop
                End With
            Else
                ZoneExistsInDB = False
            End If
        Else
            ZoneExistsInDB = False
        End If
CleanUp:
        If Not rsTemp Is Nothing Then
            rsTemp = Nothing
        End If
        Exit Function
ErrorHandler:
        ZoneExistsInDB = False
        Call Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume CleanUp
    End Function
    ''' <summary>
    ''' Lookup is by collection key only, and Visual Basic Collection keys ignore case. A zone added
    ''' without a key is never found here.
    ''' </summary>
    Public Function ZoneExists(ByVal ZoneName As String) As Boolean
        Dim objZone As dsZone
        On Error GoTo ErrorHandler
        objZone = mCol.Item(ZoneName)
        objZone = Nothing
        ZoneExists = True
CleanUp:
        Exit Function
ErrorHandler:
        ZoneExists = False
        Exit Function
    End Function
    ''' <summary>
    ''' A linear scan that returns the first zone with a matching ID. fFound is needed because after
    ''' a For Each that completes without Exit For, the loop variable still holds the last zone,
    ''' which would otherwise be returned.
    ''' </summary>
    Private Function GetZoneByID(ByVal ZoneID As Integer) As dsZone
        Dim fFound As Boolean
        Dim objZone As dsZone
        fFound = False
        For Each objZone In mCol
            If objZone.ZoneID = ZoneID Then
                fFound = True
                Exit For
            End If
        Next objZone
        If fFound Then
            GetZoneByID = objZone
        Else
            GetZoneByID = Nothing
        End If

        If Not objZone Is Nothing Then
            objZone = Nothing
        End If
    End Function
    Public Function ZoneExistsID(ByVal ZoneID As Integer) As Boolean
        Dim objZone As dsZone
        objZone = GetZoneByID(ZoneID)
        If objZone Is Nothing Then
            ZoneExistsID = False
        Else
            ZoneExistsID = True
            objZone = Nothing
        End If
    End Function
    ''' <summary>
    ''' Removes any placeholder zone left from an earlier attempt, so adding under the same fixed
    ''' key does not raise. It then adds an unnamed zone with ID 0, which makes Add load default
    ''' data, and returns the first zone whose ID is 0.
    ''' </summary>
    Public Function CreateNewZone() As dsZone
        Dim lKey As Object
        If Me.ZoneExistsID(0) AndAlso Me.ZoneExists("3.RAY141592654") Then
            lKey = "3.RAY141592654"
            Me.Remove(lKey)
        End If
        If Me.ZoneExists("3.RAY141592654") Then
            lKey = "3.RAY141592654"
            Me.Remove(lKey)
        End If

        Add("", 0, "3.RAY141592654")
        CreateNewZone = GetZoneByID(0)
    End Function
    ''' <summary>
    ''' Drops the placeholder zone created by CreateNewZone, if present; zones keyed by real names
    ''' are untouched.
    ''' </summary>
    Public Sub CancelAdd()
            If Me.ZoneExists("3.RAY141592654") Then
                Dim lKey As Object = "3.RAY141592654"
                Me.Remove(lKey)
            End If
    End Sub
    ''' <summary>
    ''' Replaces the whole collection with the rows from sp_GetZoneSummary, each keyed by its
    ''' trimmed name. If the connection check fails, the existing collection is kept. A null ZoneId
    ''' becomes 0, which makes Add load default data. A null name gives an empty key, so that zone
    ''' is added without a key. Two rows with the same name make Collection.Add raise.
    ''' </summary>
    Friend Sub GetSummaryData()
        Dim rsTemp As ADODB.Recordset
        Dim sTemp As String
        Dim ZoneID As Integer
        Dim ZoneName As String
        If ConnectionInfoValid() Then
            sTemp = "sp_GetZoneSummary"
            rsTemp = mobjMyConnection.GetRecordsetFromSQL(sTemp, False)
            mCol = New Collection
            With rsTemp
                Do While Not .EOF
                    If IsDBNull(.Fields("ZoneName").Value) Then
                        ZoneName = Trim("")
                    Else
                        ZoneName = Trim(.Fields("ZoneName").Value)
                    End If
                    If IsDBNull(.Fields("ZoneId").Value) Then
                        ZoneID = 0
                    Else
                        ZoneID = .Fields("ZoneId").Value
                    End If
                    Add(ZoneName, ZoneID, ZoneName)
                    .MoveNext()
                Loop
            End With
        End If
        If Not rsTemp Is Nothing Then
            rsTemp = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Re-keys a zone by removing it and adding it back. The new key comes from the zone's own
    ''' ZoneName, not from NewName, so the zone must already carry the new name.
    ''' </summary>
    Friend Sub ChangeZoneName(ByVal OldName As String, ByVal NewName As String)
        Dim objZone As dsZone
        If OldName <> NewName Then
            If Me.ZoneExists(OldName) Then
                objZone = mCol.Item(OldName)
                Remove(OldName)
                AddByObject(objZone)
                objZone = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' The key is the zone's current name. A name already present raises from Collection.Add.
    ''' </summary>
    Friend Sub AddByObject(ByRef obj As dsZone)
        mCol.Add(obj, obj.ZoneName)
    End Sub
    ''' <summary>
    ''' Wires the new zone to this object's credentials and to the shared system objects before it
    ''' is stored. An empty sKey stores the zone without a key, so it can be reached only by
    ''' position or enumeration. The key can differ from ZoneName, as it does for the placeholder.
    ''' </summary>
    Friend Sub Add(ByVal ZoneName As String, ByVal ZoneID As Integer, Optional ByVal sKey As String = "")

        Dim objNewMember As dsZone
        objNewMember = New dsZone
        With objNewMember
            .ZoneName = ZoneName
            .ZoneID = ZoneID
            ' Copies values from this collection's connection into the zone's own connection
            ' object rather than sharing it.
            With .ConnectionInfo
                .UserName = ConnectionInfo.UserName
                .Password = ConnectionInfo.Password
                .ServerIP = ConnectionInfo.ServerIP
            End With
            .ActiveCameras = mobjSystem.ActiveCameras
            .DigitalInputPoints = mobjSystem.DigitalInputPoints
            .SerialInputs = mobjSystem.SerialInputs
            .System_Renamed = mobjSystem
            ' ID 0 marks a zone not yet saved, so its defaults are loaded here.
            If ZoneID = 0 Then
                .GetDefaultData()
            End If
            .Zones = Me
        End With
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If
        objNewMember = Nothing
    End Sub
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsZone
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
    ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count()
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function
    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property
    ''' <summary>
    ''' Stores the system object and pushes its shared cameras, serial inputs and digital points to
    ''' each zone already loaded, so old and new zones refer to the same objects.
    ''' </summary>
    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            mobjSystem = Value
            If mCol.Count > 0 Then
                Dim objZone As dsZone
                For Each objZone In mCol
                    objZone.ActiveCameras = mobjSystem.ActiveCameras
                    objZone.SerialInputs = mobjSystem.SerialInputs
                    objZone.DigitalInputPoints = mobjSystem.DigitalInputPoints
                    objZone.System_Renamed = mobjSystem
                Next objZone
            End If

        End Set
    End Property
    Friend Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
    ''' <summary>
    ''' Has a side effect: each call copies the user, password and server address from mobjSystem
    ''' into the connection first. It therefore needs mobjSystem to be set whenever the connection
    ''' exists.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean
        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
        Else
            With mobjMyConnection
                .UserName = mobjSystem.UserID
                .Password = mobjSystem.Password
                .ServerIP = mobjSystem.TCPIPAddress
            End With
            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid
        End If
    End Function

    Private Sub Class_Initialize_Renamed()
        mobjMyConnection = New clsMyConnection
        mCol = New Collection
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Lets each zone release its own references first, then drops this object's. Afterwards mCol
    ''' is Nothing, so Count, Item and enumeration fail until a new collection is created.
    ''' </summary>
    Friend Sub PrepareDestroy()
        Dim objZone As dsZone
        If Not mCol Is Nothing Then
            For Each objZone In mCol
                objZone.PrepareDestroy()
            Next
        End If
        objZone = Nothing
        If Not mobjSystem Is Nothing Then
            mobjSystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
        mCol = Nothing
    End Sub
    Private Sub Class_Terminate_Renamed()
        If Not mobjSystem Is Nothing Then
            mobjSystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
        mCol = Nothing
    End Sub

    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
